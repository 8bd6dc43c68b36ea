/*
 * What a move acts on: pan_tilt 0, zoom 1, focus 2, all 3.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum MOVE_TYPE
	{
		MOVE_TYPE_pan_tilt,
		MOVE_TYPE_zoom,
		MOVE_TYPE_focus,
		MOVE_TYPE_all
	}
}
