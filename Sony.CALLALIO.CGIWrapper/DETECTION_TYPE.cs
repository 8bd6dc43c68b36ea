/*
 * Thirteen detection action targets, numbered 0 to 12 in declared order. The delivery targets
 * ftp_client, smtp and image_memory come first (0–2). They are followed by four alarm outputs
 * (3–6), three voice alerts (7–9) and three emergency SMTP triggers (10–12).
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum DETECTION_TYPE
	{
		DETECTION_TYPE_ftp_client,
		DETECTION_TYPE_smtp,
		DETECTION_TYPE_image_memory,
		DETECTION_TYPE_alarm_out_1,
		DETECTION_TYPE_alarm_out_2,
		DETECTION_TYPE_alarm_out_3,
		DETECTION_TYPE_alarm_out_4,
		DETECTION_TYPE_voice_alert_1,
		DETECTION_TYPE_voice_alert_2,
		DETECTION_TYPE_voice_alert_3,
		DETECTION_TYPE_smtp_emergency_fan_detect,
		DETECTION_TYPE_smtp_emergency_video_detect,
		DETECTION_TYPE_smtp_emergency_power_detect
	}
}
