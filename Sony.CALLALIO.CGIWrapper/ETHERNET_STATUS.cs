/*
 * Combined speed and duplex status: 100full 0, 100half 1, 10full 2, 10half 3.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum ETHERNET_STATUS
	{
		ETHERNET_STATUS_100full,
		ETHERNET_STATUS_100half,
		ETHERNET_STATUS_10full,
		ETHERNET_STATUS_10half
	}
}
