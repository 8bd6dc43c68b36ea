/*
 * Title display modes and colors, and a rectangle given by two corner points (x1, y1) and (x2,
 * y2).
 */
namespace Sony.CALLALIO.CGIWrapper {
	public enum TITLE_DISPLAY_MODE
	{
		TITLE_DISPLAY_MODE_on = 0,
		TITLE_DISPLAY_MODE_off = 1,
		TITLE_DISPLAY_MODE_clear = 2
	};

	public enum TITLE_COLOR
	{
		TITLE_COLOR_white = 0,
		TITLE_COLOR_red = 1,
		TITLE_COLOR_yellow = 2,
		TITLE_COLOR_blue = 3,
		TITLE_COLOR_green = 4
	};

	public struct RectRegion
	{
		public int x1;
		public int y1;
		public int x2;
		public int y2;
	};
}
