/*
 * Settings for superimposed text: font size, word color, blink and effect, overlay mode, position
 * on a three-by-three grid, tag kinds, azimuth display and color patterns.
 */
using System.Runtime.InteropServices;

namespace Sony.CALLALIO.CGIWrapper {
	/// <summary>
	/// Values are not in size order: middle is 2, after large at 1.
	/// </summary>
	public enum SUPERIMPOSE_FONT_SIZE
	{
		SUPERIMPOSE_FONT_SIZE_small = 0,
		SUPERIMPOSE_FONT_SIZE_large = 1,
		SUPERIMPOSE_FONT_SIZE_middle = 2
	};

	/// <summary>
	/// Sequential layout of a color enum, a blink flag and an effect enum; the enums marshal as
	/// their underlying 32-bit int, and the flag as one byte.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Ansi)]
	public struct SuperimposeWordStyle
	{
		public SUPERIMPOSE_WORD_COLOR color;

		[MarshalAs(UnmanagedType.I1)]
		public bool blink;

		public SUPERIMPOSE_WORD_EFFECT effect;
	};

	public enum SUPERIMPOSE_WORD_COLOR
	{
		/// <summary>
		/// Values match a three-bit pattern where blue adds 1, red adds 2 and green adds 4, so
		/// magenta 3 is blue plus red, cyan 5 is green plus blue, and white 7 is all three.
		/// </summary>
		SUPERIMPOSE_WORD_COLOR_black = 0,
		SUPERIMPOSE_WORD_COLOR_blue = 1,
		SUPERIMPOSE_WORD_COLOR_red = 2,
		SUPERIMPOSE_WORD_COLOR_magenta = 3,
		SUPERIMPOSE_WORD_COLOR_green = 4,
		SUPERIMPOSE_WORD_COLOR_cyan = 5,
		SUPERIMPOSE_WORD_COLOR_yellow = 6,
		SUPERIMPOSE_WORD_COLOR_white = 7
	};

	public enum SUPERIMPOSE_WORD_EFFECT
	{
		SUPERIMPOSE_WORD_EFFECT_outline = 0,
		SUPERIMPOSE_WORD_EFFECT_transparent = 1,
		SUPERIMPOSE_WORD_EFFECT_half_transparent_white = 2,
		SUPERIMPOSE_WORD_EFFECT_half_transparent_black = 3,
		SUPERIMPOSE_WORD_EFFECT_white = 4,
		SUPERIMPOSE_WORD_EFFECT_black = 5
	};

	public enum SUPERIMPOSE_DIRECTION_MODE
	{
		SUPERIMPOSE_DIRECTION_MODE_azimuth = 0,
		SUPERIMPOSE_DIRECTION_MODE_areatitling = 1
	};

	/// <summary>
	/// Off is 4 rather than 0, so a default-initialized value means text.
	/// </summary>
	public enum SUPERIMPOSE_MODE
	{
		SUPERIMPOSE_MODE_text = 0,
		SUPERIMPOSE_MODE_time = 1,
		SUPERIMPOSE_MODE_text_and_time = 2,
		SUPERIMPOSE_MODE_custom = 3,
		SUPERIMPOSE_MODE_off = 4
	};

	/// <summary>
	/// Positions run row by row, left to right, with value equal to row times 3 plus column, so
	/// middle_center is 1 * 3 + 1 = 4.
	/// </summary>
	public enum SUPERIMPOSE_POSITION
	{
		SUPERIMPOSE_POSITION_left_top = 0,
		SUPERIMPOSE_POSITION_middle_top = 1,
		SUPERIMPOSE_POSITION_right_top = 2,
		SUPERIMPOSE_POSITION_left_center = 3,
		SUPERIMPOSE_POSITION_middle_center = 4,
		SUPERIMPOSE_POSITION_right_center = 5,
		SUPERIMPOSE_POSITION_left_bottom = 6,
		SUPERIMPOSE_POSITION_middle_bottom = 7,
		SUPERIMPOSE_POSITION_right_bottom = 8
	};

	public enum SUPERIMPOSE_TAG_TYPE
	{
		SUPERIMPOSE_TAG_TYPE_camera_id = 0,
		SUPERIMPOSE_TAG_TYPE_zoom_ratio = 1,
		SUPERIMPOSE_TAG_TYPE_codec_info = 2,
		SUPERIMPOSE_TAG_TYPE_event = 3,
		SUPERIMPOSE_TAG_TYPE_direction = 4,
		SUPERIMPOSE_TAG_TYPE_date = 5,
		SUPERIMPOSE_TAG_TYPE_string = 6
	};

	/// <summary>
	/// Off is 0, so a default-initialized value turns the azimuth display off.
	/// </summary>
	public enum SUPERIMPOSE_AZIMUTH_MODE
	{
		SUPERIMPOSE_AZIMUTH_MODE_off = 0,
		SUPERIMPOSE_AZIMUTH_MODE_four_direction = 1,
		SUPERIMPOSE_AZIMUTH_MODE_eight_direction = 2
	};

	public enum SUPERIMPOSE_COLOR_PATTERN
	{
		SUPERIMPOSE_COLOR_PATTERN_white = 0,
		SUPERIMPOSE_COLOR_PATTERN_black = 1,
		SUPERIMPOSE_COLOR_PATTERN_white_with_black_border = 2,
		SUPERIMPOSE_COLOR_PATTERN_black_with_white_border = 3,
		SUPERIMPOSE_COLOR_PATTERN_white_with_black_background = 4,
		SUPERIMPOSE_COLOR_PATTERN_black_with_white_background = 5,
		SUPERIMPOSE_COLOR_PATTERN_white_with_transparent_background = 6
	};
}
