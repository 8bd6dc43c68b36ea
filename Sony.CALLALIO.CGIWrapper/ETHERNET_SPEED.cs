/*
 * Link speed choice; ETHERNET_SPEED_10 has value 0 and ETHERNET_SPEED_100 value 1, not the speeds
 * themselves.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum ETHERNET_SPEED
	{
		ETHERNET_SPEED_10,
		ETHERNET_SPEED_100
	}
}
