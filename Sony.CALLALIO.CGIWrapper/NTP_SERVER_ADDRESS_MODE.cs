/*
 * NTP server address source: manual_set 0, dhcp_through 1, multicast_address_use 2.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum NTP_SERVER_ADDRESS_MODE
	{
		NTP_SERVER_ADDRESS_MODE_manual_set,
		NTP_SERVER_ADDRESS_MODE_dhcp_through,
		NTP_SERVER_ADDRESS_MODE_multicast_address_use
	}
}
