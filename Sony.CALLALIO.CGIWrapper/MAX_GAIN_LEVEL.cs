/*
 * Maximum gain levels, ascending low 0, mid 1, high 2, the reverse of DIGITAL_GAIN's order.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum MAX_GAIN_LEVEL
	{
		MAX_GAIN_LEVEL_low,
		MAX_GAIN_LEVEL_mid,
		MAX_GAIN_LEVEL_high
	}
}
