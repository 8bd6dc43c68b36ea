/*
 * Two day/night threshold levels: low is 0 and the default, high is 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum DAY_NIGHT_THRESHOLD_LEVEL
	{
		DAY_NIGHT_THRESHOLD_LEVEL_low,
		DAY_NIGHT_THRESHOLD_LEVEL_high
	}
}
