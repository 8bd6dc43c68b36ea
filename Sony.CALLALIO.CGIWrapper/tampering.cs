/*
 * Tampering detection levels and the actions tied to tampering; members take implicit values from
 * 0, so low is 0 and tampering is 10.
 */
namespace Sony.CALLALIO.CGIWrapper {
	public enum TAMPERING_LEVEL
	{
		TAMPERING_LEVEL_low,
		TAMPERING_LEVEL_mid,
		TAMPERING_LEVEL_high
	};

	public enum TAMPERING_TYPE
	{
		/// <summary>
		/// First ten members match VMF_TYPE in order and value.
		/// </summary>
		TAMPERING_TYPE_ftp_client_alarm,
		TAMPERING_TYPE_smtp_alarm,
		TAMPERING_TYPE_alarm_out_1_alarm,
		TAMPERING_TYPE_alarm_out_2_alarm,
		TAMPERING_TYPE_alarm_out_3_alarm,
		TAMPERING_TYPE_alarm_out_4_alarm,
		TAMPERING_TYPE_image_memory_alarm,
		TAMPERING_TYPE_voice_alert_1_alarm,
		TAMPERING_TYPE_voice_alert_2_alarm,
		TAMPERING_TYPE_voice_alert_3_alarm,
		TAMPERING_TYPE_tampering
	};
}
