/*
 * PTZF movement mode, normal or step, and zoom direction, tele or wide.
 */
namespace Sony.CALLALIO.CGIWrapper {
	public enum PTZF_MODE
	{
		PTZF_MODE_normal = 0,
		PTZF_MODE_step = 1
	};

	public enum ZOOM_DIRECTION
	{
		ZOOM_DIRECTION_tele = 0,
		ZOOM_DIRECTION_wide = 1
	};
}
