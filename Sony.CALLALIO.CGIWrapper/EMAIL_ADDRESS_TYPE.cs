/*
 * Twelve e-mail address slots, numbered 0–11: smtp_ip_notify recpt and from (0, 1), backup ftp
 * client recpt and from (2, 3), and three smtp recipients (4–6). After those come smtp admin (7),
 * image memory recpt and from (8, 9), and smtp emergency recpt and admin (10, 11).
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum EMAIL_ADDRESS_TYPE
	{
		EMAIL_ADDRESS_TYPE_smtp_ip_notify_recpt,
		EMAIL_ADDRESS_TYPE_smtp_ip_notify_from,
		EMAIL_ADDRESS_TYPE_backup_ftp_client_recpt,
		EMAIL_ADDRESS_TYPE_backup_ftp_client_from,
		EMAIL_ADDRESS_TYPE_smtp_recpt_1,
		EMAIL_ADDRESS_TYPE_smtp_recpt_2,
		EMAIL_ADDRESS_TYPE_smtp_recpt_3,
		EMAIL_ADDRESS_TYPE_smtp_admin,
		EMAIL_ADDRESS_TYPE_image_memory_recpt,
		EMAIL_ADDRESS_TYPE_image_memory_from,
		EMAIL_ADDRESS_TYPE_smtp_emergency_recpt,
		EMAIL_ADDRESS_TYPE_smtp_emergency_admin
	}
}
