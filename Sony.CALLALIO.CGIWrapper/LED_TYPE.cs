/*
 * LED selection: power is 0 and the default, network is 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum LED_TYPE
	{
		LED_TYPE_power,
		LED_TYPE_network
	}
}
