/*
 * Ten movement directions. Eight compass steps run clockwise from left_up (0) through up, right,
 * down to left (7). Zoom_wide (8) and zoom_tele (9) follow.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum MOVE_DIRECTION
	{
		MOVE_DIRECTION_left_up,
		MOVE_DIRECTION_up,
		MOVE_DIRECTION_right_up,
		MOVE_DIRECTION_right,
		MOVE_DIRECTION_right_down,
		MOVE_DIRECTION_down,
		MOVE_DIRECTION_left_down,
		MOVE_DIRECTION_left,
		MOVE_DIRECTION_zoom_wide,
		MOVE_DIRECTION_zoom_tele
	}
}
