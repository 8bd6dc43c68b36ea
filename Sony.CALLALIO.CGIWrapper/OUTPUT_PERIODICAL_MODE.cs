/*
 * Periodic output timing: period is 0 and the default, sync_tour is 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum OUTPUT_PERIODICAL_MODE
	{
		OUTPUT_PERIODICAL_MODE_period,
		OUTPUT_PERIODICAL_MODE_sync_tour
	}
}
