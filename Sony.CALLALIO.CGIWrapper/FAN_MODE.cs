/*
 * Fan control choices, numbered auto 0, on 1, off 2.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum FAN_MODE
	{
		FAN_MODE_auto,
		FAN_MODE_on,
		FAN_MODE_off
	}
}
