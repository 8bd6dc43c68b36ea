/*
 * Solid pan-tilt-zoom mode choosing resolution or frame rate, serial protocols, parity bits and
 * line standards.
 */
namespace Sony.CALLALIO.CGIWrapper {
	public enum SOLID_PAN_TILT_ZOOM_MODE
	{
		SOLID_PAN_TILT_ZOOM_MODE_resolution = 0,
		SOLID_PAN_TILT_ZOOM_MODE_framerate = 1
	};

	public enum SERIAL_PROTOCOL
	{	
		/// <summary>
		/// Pelco_d is 0 here but 2 in SERIAL_TYPE, so values from the two enums are not
		/// interchangeable.
		/// </summary>
		SERIAL_PROTOCOL_pelco_d = 0,
		SERIAL_PROTOCOL_ad = 1,
		SERIAL_PROTOCOL_pelco_p = 2,
		SERIAL_PROTOCOL_bosch = 3,
		SERIAL_PROTOCOL_vicon = 4,
		SERIAL_PROTOCOL_panasonic = 5,
		SERIAL_PROTOCOL_ge = 6
	};

	public enum SERIAL_PARITY_BIT
	{
		SERIAL_PARITY_BIT_none = 0,
		SERIAL_PARITY_BIT_odd = 1,
		SERIAL_PARITY_BIT_even = 2
	};

	public enum SERIAL_STANDARD_TYPE
	{
		SERIAL_STANDARD_TYPE_rs232c = 0,
		SERIAL_STANDARD_TYPE_rs485 = 1,
		SERIAL_STANDARD_TYPE_rs422 = 2
	};
}
