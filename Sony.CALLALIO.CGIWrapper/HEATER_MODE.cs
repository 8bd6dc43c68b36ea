/*
 * Heater control choices, numbered auto 0, on 1, off 2.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum HEATER_MODE
	{
		HEATER_MODE_auto,
		HEATER_MODE_on,
		HEATER_MODE_off
	}
}
