/*
 * Five EAP methods, numbered tls 0, ttls 1, peap 2, leap 3, md5 4.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum DOT1X_EAP_METHOD
	{
		DOT1X_EAP_METHOD_tls,
		DOT1X_EAP_METHOD_ttls,
		DOT1X_EAP_METHOD_peap,
		DOT1X_EAP_METHOD_leap,
		DOT1X_EAP_METHOD_md5
	}
}
