/*
 * Reported MDI state has only two values: mdi (0) or mdi_x (1).
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum ETHERNET_MDI_STATUS
	{
		ETHERNET_MDI_STATUS_mdi,
		ETHERNET_MDI_STATUS_mdi_x
	}
}
