/*
 * Three MDI settings, numbered mdi 0, mdi_x 1, mdi_auto 2.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum ETHERNET_MDI_MODE
	{
		ETHERNET_MDI_MODE_mdi,
		ETHERNET_MDI_MODE_mdi_x,
		ETHERNET_MDI_MODE_mdi_auto
	}
}
