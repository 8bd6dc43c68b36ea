/*
 * Output kinds, numbered ftp_client 0, smtp 1, image_memory 2, smtp_alarm_tampering 3.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum OUTPUT_TYPE
	{
		OUTPUT_TYPE_ftp_client,
		OUTPUT_TYPE_smtp,
		OUTPUT_TYPE_image_memory,
		OUTPUT_TYPE_smtp_alarm_tampering
	}
}
