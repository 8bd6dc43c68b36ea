namespace Sony.CALLALIO.CGIWrapper {
	/// <summary>
	/// Values are fixed integers passed across to native code, so existing members must keep their
	/// numbers.
	/// </summary>
	public enum VIDEO_OUTPUT_MODE_TYPE
	{
		VIDEO_OUTPUT_MODE_TYPE_ip_only = 0,/* IP ONLY */
		VIDEO_OUTPUT_MODE_TYPE_ip_and_ntsc = 1,/* IP & NTSC */
		VIDEO_OUTPUT_MODE_TYPE_ip_and_pal = 2/* IP & PAL */
	};

	/// <summary>
	/// Numeric values must match the native enumeration; reordering or inserting members would
	/// shift every later mode.
	/// </summary>
	public enum WHITE_BALANCE_MODE_TYPE
	{
		WHITE_BALANCE_MODE_TYPE_atw = 0,/* ATW */
		WHITE_BALANCE_MODE_TYPE_atw_pro = 1,/* ATW PRO */
		WHITE_BALANCE_MODE_TYPE_auto = 2,/* AUTO */
		WHITE_BALANCE_MODE_TYPE_fluorescent_lamp = 3,/* FLUORESCENT */
		WHITE_BALANCE_MODE_TYPE_mercury_lamp = 4,/* MERCURY */
		WHITE_BALANCE_MODE_TYPE_sodium_lamp = 5,/* SODIUM */
		WHITE_BALANCE_MODE_TYPE_metal_halide_lamp = 6,/* METAL_HALIDE */
		WHITE_BALANCE_MODE_TYPE_white_led = 7,/* WHITE_LED */
		WHITE_BALANCE_MODE_TYPE_one_push_white_balance = 8,/* ONE_PUSH_WHITE_BALANCE */
		WHITE_BALANCE_MODE_TYPE_manual = 9,/* MANUAL */
		WHITE_BALANCE_MODE_TYPE_indoor = 10,/* INDOOR */
		WHITE_BALANCE_MODE_TYPE_outdoor = 11,/* OUTDOOR */
		WHITE_BALANCE_MODE_TYPE_dual_white_balance = 12/* DUAL_WHITE_BALANCE */
	};

	/// <summary>
	/// Zero selects full zoom, so a default-initialized value means full rather than optical only.
	/// </summary>
	public enum ZOOM_MODE_TYPE
	{
		ZOOM_MODE_TYPE_full = 0,/* FULL */
		ZOOM_MODE_TYPE_optical_only = 1/* OPTICAL_ONLY */
	};
}
