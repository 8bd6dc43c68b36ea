/*
 * Selects a white balance gain channel: red, green, blue, or high-resolution red or blue.
 */
namespace Sony.CALLALIO.CGIWrapper {
	public enum WHITE_BALANCE_GAIN_TYPE
	{
		WHITE_BALANCE_GAIN_TYPE_red = 0,
		WHITE_BALANCE_GAIN_TYPE_green = 1,
		WHITE_BALANCE_GAIN_TYPE_blue = 2,
		WHITE_BALANCE_GAIN_TYPE_high_resolution_red = 3,
		WHITE_BALANCE_GAIN_TYPE_high_resolution_blue = 4
	};
}
