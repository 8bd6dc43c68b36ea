/*
 * Period mode: always is 0 and the default, schedule is 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum PERIOD_MODE
	{
		PERIOD_MODE_always,
		PERIOD_MODE_schedule
	}
}
