/*
 * IP version choice: ipv4 is 0 and the default, ipv6 is 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum IP_VERSION_TYPE
	{
		IP_VERSION_TYPE_ipv4,
		IP_VERSION_TYPE_ipv6
	}
}
