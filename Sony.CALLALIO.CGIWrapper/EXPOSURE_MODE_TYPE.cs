/*
 * Six exposure modes, full 0 through manual_iris_lens 5; the two lens modes come last (4, 5).
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum EXPOSURE_MODE_TYPE
	{
		EXPOSURE_MODE_TYPE_full,
		EXPOSURE_MODE_TYPE_shutter,
		EXPOSURE_MODE_TYPE_iris,
		EXPOSURE_MODE_TYPE_manual,
		EXPOSURE_MODE_TYPE_auto_iris_lens,
		EXPOSURE_MODE_TYPE_manual_iris_lens
	}
}
