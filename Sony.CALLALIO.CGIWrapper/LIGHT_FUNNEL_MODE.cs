/*
 * Four light funnel modes: sync_with_day_night 0, auto 1, manual 2, timer 3.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum LIGHT_FUNNEL_MODE
	{
		LIGHT_FUNNEL_MODE_sync_with_day_night,
		LIGHT_FUNNEL_MODE_auto,
		LIGHT_FUNNEL_MODE_manual,
		LIGHT_FUNNEL_MODE_timer
	}
}
