/*
 * Five day/night switching choices, numbered disable 0, auto 1, manual 2, timer 3, sensor 4.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum DAY_NIGHT_MODE
	{
		DAY_NIGHT_MODE_disable,
		DAY_NIGHT_MODE_auto,
		DAY_NIGHT_MODE_manual,
		DAY_NIGHT_MODE_timer,
		DAY_NIGHT_MODE_sensor
	}
}
