/*
 * Seven interval settings: the three backup ftp client intervals send, record and retry (0–2).
 * They are followed by move_pan_tilt_zoom_ex 3, ssl_key_change 4, ntp 5 and smtp_emergency 6.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum INTERVAL_TYPE
	{
		INTERVAL_TYPE_backup_ftp_client_send,
		INTERVAL_TYPE_backup_ftp_client_record,
		INTERVAL_TYPE_backup_ftp_client_retry,
		INTERVAL_TYPE_move_pan_tilt_zoom_ex,
		INTERVAL_TYPE_ssl_key_change,
		INTERVAL_TYPE_ntp,
		INTERVAL_TYPE_smtp_emergency
	}
}
