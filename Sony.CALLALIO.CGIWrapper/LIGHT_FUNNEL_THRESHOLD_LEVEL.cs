/*
 * Light funnel threshold: low is 0 and the default, high is 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum LIGHT_FUNNEL_THRESHOLD_LEVEL
	{
		LIGHT_FUNNEL_THRESHOLD_LEVEL_low,
		LIGHT_FUNNEL_THRESHOLD_LEVEL_high
	}
}
