/*
 * Wireless authentication modes, antenna selection and network type.
 */
namespace Sony.CALLALIO.CGIWrapper {
	public enum WIRELESS_AUTHENTICATION_MODE
	{
		/// <summary>
		/// Implicit values run from 0 to 7 in declaration order, so none is 0, wps is 7, and a
		/// default-initialized field means none.
		/// </summary>
		WIRELESS_AUTHENTICATION_MODE_none,
		WIRELESS_AUTHENTICATION_MODE_wep,
		WIRELESS_AUTHENTICATION_MODE_wep_dynamic,
		WIRELESS_AUTHENTICATION_MODE_wpa,
		WIRELESS_AUTHENTICATION_MODE_wpa2,
		WIRELESS_AUTHENTICATION_MODE_wpa_psk,
		WIRELESS_AUTHENTICATION_MODE_wpa2_psk,
		WIRELESS_AUTHENTICATION_MODE_wps
	};

	public enum WIRELESS_ANTENNA_MODE
	{
		WIRELESS_ANTENNA_MODE_internal = 0,
		WIRELESS_ANTENNA_MODE_external = 1,
		WIRELESS_ANTENNA_MODE_diversity = 2
	};

	public enum WIRELESS_NETWORK_TYPE
	{
		WIRELESS_NETWORK_TYPE_ad_hoc = 0,
		WIRELESS_NETWORK_TYPE_infra_structure = 1
	};
}
