/*
 * Two TLS modes: normal is 0 and the default, csr is 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum DOT1X_TLS_MODE
	{
		DOT1X_TLS_MODE_normal,
		DOT1X_TLS_MODE_csr
	}
}
