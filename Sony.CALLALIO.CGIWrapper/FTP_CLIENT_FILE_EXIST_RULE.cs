/*
 * Rule for an FTP client file that already exists: overwrite 0 or rename 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum FTP_CLIENT_FILE_EXIST_RULE
	{
		FTP_CLIENT_FILE_EXIST_RULE_overwrite,
		FTP_CLIENT_FILE_EXIST_RULE_rename
	}
}
