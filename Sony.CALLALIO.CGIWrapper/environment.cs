/*
 * Enumerations and structures for environment settings: mail and POP authentication, server and
 * port kinds, SSL and dot1x security, alarm-triggered sending and recording, serial link types,
 * system recall actions and preset position names.
 */
using System.Runtime.InteropServices;

namespace Sony.CALLALIO.CGIWrapper {
	/// <summary>
	/// Only one member, value 0, so a zero-initialized field always means smtp_auth.
	/// </summary>
	public enum USER_TYPE
	{
		USER_TYPE_smtp_auth = 0
	};

	public enum POP_MODE
	{
		POP_MODE_pop3 = 0,
		POP_MODE_apop = 1
	};

	/// <summary>
	/// Pairs a numeric id with a name stored inline as a fixed 256-character buffer; with ByValTStr
	/// a longer string is truncated to fit, and the terminating null counts toward the 256.
	/// </summary>
	public struct PresetPositionGroupName
	{
		public uint id;

		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
		public string name;
	}

	/// <summary>
	/// Same layout as PresetPositionGroupName, an id plus a fixed 256-character inline name.
	/// </summary>
	public struct PresetPositionName
	{
		public uint id;

		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
		public string name;
	}

	public enum SERVER_TYPE
	{
		SERVER_TYPE_smtp = 0,
		SERVER_TYPE_ntp_1 = 1,
		SERVER_TYPE_ntp_2 = 2,
		SERVER_TYPE_ntp_3 = 3,
		SERVER_TYPE_ftp_client = 4,
		SERVER_TYPE_image_memory = 5,
		SERVER_TYPE_smtp_auth_pop = 6,
		SERVER_TYPE_http_ip_notify_proxy = 7
	};

	public enum SMTP_AUTHENTICATION_METHOD
	{
		SMTP_AUTHENTICATION_METHOD_login = 0,
		SMTP_AUTHENTICATION_METHOD_md5 = 1
	};

	public enum SMTP_AUTHENTICATION_MODE
	{
		SMTP_AUTHENTICATION_MODE_none = 0,
		SMTP_AUTHENTICATION_MODE_smtp = 1,
		SMTP_AUTHENTICATION_MODE_pop = 2,
		SMTP_AUTHENTICATION_MODE_smtp_pop = 3
	};

	public enum SSL_PROTOCOL
	{
		SSL_PROTOCOL_ssl_v23 = 0,
		SSL_PROTOCOL_ssl_v3 = 1,
		SSL_PROTOCOL_tls_v1 = 2,
		SSL_PROTOCOL_tls_v10 = 3
	};

	public enum SSL_MODE
	{
		SSL_MODE_plain = 0,
		SSL_MODE_ssl = 1,
		SSL_MODE_plain_ssl = 2,
		SSL_MODE_ssl_plain = 3
	};

	public enum SECURITY_TYPE
	{
		SECURITY_TYPE_ssl = 0,
		SECURITY_TYPE_dot1x = 1
	};

	public enum STILL_IMAGE_SEND_TYPE
	{
		STILL_IMAGE_SEND_TYPE_ftp_client_alarm = 0,
		STILL_IMAGE_SEND_TYPE_ftp_client_period = 1,
		STILL_IMAGE_SEND_TYPE_smtp_alarm = 2,
		STILL_IMAGE_SEND_TYPE_smtp_period = 3
	};

	public enum RECORDING_MODE
	{
		RECORDING_MODE_always = 0,
		RECORDING_MODE_alarm = 1
	};

	/// <summary>
	/// Lists alarm actions numbered 0 to 9: ftp and smtp sending, four alarm outputs, image memory
	/// and three voice alerts; TAMPERING_TYPE repeats these ten in the same order.
	/// </summary>
	public enum VMF_TYPE
	{
		VMF_TYPE_ftp_client_alarm = 0,
		VMF_TYPE_smtp_alarm = 1,
		VMF_TYPE_alarm_out_1_alarm = 2,
		VMF_TYPE_alarm_out_2_alarm = 3,
		VMF_TYPE_alarm_out_3_alarm = 4,
		VMF_TYPE_alarm_out_4_alarm = 5,
		VMF_TYPE_image_memory_alarm = 6,	
		VMF_TYPE_voice_alert_1_alarm = 7,
		VMF_TYPE_voice_alert_2_alarm = 8,	
		VMF_TYPE_voice_alert_3_alarm = 9
	};

	public enum SERIAL_TYPE
	{
		SERIAL_TYPE_tcpip = 0,
		SERIAL_TYPE_visca = 1,
		SERIAL_TYPE_pelco_d = 2,
		SERIAL_TYPE_normal = 3
	};

	public enum SYSTEM_RECALL
	{
		/// <summary>
		/// No explicit values, so members take 0, 1 and 2 in declaration order; inserting a member
		/// shifts the values after it.
		/// </summary>
		SYSTEM_RECALL_reboot,
		SYSTEM_RECALL_initialize,
		SYSTEM_RECALL_versionup
	};

	/// <summary>
	/// Video ports appear as a general entry followed by entries 1 to 3, giving multicast values 1
	/// to 4 and unicast values 6 to 9.
	/// </summary>
	public enum PORT_TYPE
	{
		PORT_TYPE_http = 0,
		PORT_TYPE_multi_cast_video = 1,
		PORT_TYPE_multi_cast_video_1 = 2,
		PORT_TYPE_multi_cast_video_2 = 3,
		PORT_TYPE_multi_cast_video_3 = 4,
		PORT_TYPE_multi_cast_audio = 5,
		PORT_TYPE_uni_cast_video = 6,
		PORT_TYPE_uni_cast_video_1 = 7,
		PORT_TYPE_uni_cast_video_2 = 8,
		PORT_TYPE_uni_cast_video_3 = 9,
		PORT_TYPE_uni_cast_audio = 10,
		PORT_TYPE_smtp = 11,
		PORT_TYPE_pop = 12,
		PORT_TYPE_https = 13,
		PORT_TYPE_serial_tcp = 14,
		PORT_TYPE_http_ip_notify_proxy = 15
	};

	public enum PROTOCOL_TYPE
	{
		PROTOCOL_TYPE_udp = 0,
		PROTOCOL_TYPE_tcp = 1,
		PROTOCOL_TYPE_all = 2
	};

	public enum SSL_CERTIFICATE_MODE
	{
		SSL_CERTIFICATE_MODE_pki = 0,
		SSL_CERTIFICATE_MODE_normal = 1,
		SSL_CERTIFICATE_MODE_csr = 2,
		SSL_CERTIFICATE_MODE_auto = 3
	};

}
