/*
 * Four network kinds, numbered wired 0, wireless 1, ipv6_wired 2, ipv6_wireless 3.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum NETWORK_TYPE
	{
		NETWORK_TYPE_wired,
		NETWORK_TYPE_wireless,
		NETWORK_TYPE_ipv6_wired,
		NETWORK_TYPE_ipv6_wireless
	}
}
