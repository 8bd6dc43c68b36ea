/*
 * Ethernet duplex setting: full is 0 and so the default, half is 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum ETHERNET_DUPLEX_MODE
	{
		ETHERNET_DUPLEX_MODE_full,
		ETHERNET_DUPLEX_MODE_half
	}
}
