/*
 * Network status is either wired (0, the default) or wireless (1).
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum DOT1X_NETWORK_STATUS
	{
		DOT1X_NETWORK_STATUS_wired,
		DOT1X_NETWORK_STATUS_wireless
	}
}
