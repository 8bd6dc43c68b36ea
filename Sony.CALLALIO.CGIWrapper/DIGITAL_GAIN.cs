/*
 * Four digital gain levels, descending from high (0) to off (3).
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum DIGITAL_GAIN
	{
		DIGITAL_GAIN_high,
		DIGITAL_GAIN_mid,
		DIGITAL_GAIN_low,
		DIGITAL_GAIN_off
	}
}
