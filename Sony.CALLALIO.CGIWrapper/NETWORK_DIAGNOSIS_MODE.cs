/*
 * Network diagnosis transport, numbered tcp 0, udp 1, multicast 2.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum NETWORK_DIAGNOSIS_MODE
	{
		NETWORK_DIAGNOSIS_MODE_tcp,
		NETWORK_DIAGNOSIS_MODE_udp,
		NETWORK_DIAGNOSIS_MODE_multicast
	}
}
