using System;
using System.Runtime.InteropServices;
using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.Core
{
	/// <summary>
	/// Field order and the fixed string sizes must match the native structure, since the struct is
	/// passed by reference to the library.
	/// </summary>
	public struct NETINFO
	{
		/// <summary>camera IP address</summary>
		/// <description>
		///   <para>Camera IP address</para>
		///   <para>Character string of numerical value periods ended of numerical value / domain name / IPv6 interconnection number form</para>
		/// 	<para>Examples: "192.168.1.123"</para>
		/// </description>
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
		public string CamIpAddr;

		/// <summary>IP address version</summary>
		/// <description>
		///  <para>IP address version</para>
		///  <para>Specify the following numerical value by either one</para>
		///  <para>CALLALIO_IPVER_IPV4:Camera IP address is IPv4 address or domain name</para>
		///  <para>CALLALIO_IPVER_IPV6:Camera IP address is IPv6 address</para>
		///  <para>CALLALIO_INVALID_VALUE:It adheres to automatic setting and acquires the highest address among those effective in the system</para>
		/// </description>
		public IPVERSION CamIpVersion;

		/// <summary>camera TCP port number</summary>
		/// <description>
		///  <para>Number of TCP port number used by camera</para>
		///  <para>Set it 80 when port number used by camera is normal http , and set it camera can receive the port number.</para>
		///  <para>Range : 1  65535</para>
		/// </description>
		public ushort CamPort;

		/// <summary>proxy use</summary>
		/// <description>
		/// <para>Channel which uses proxy by interconnection to camera</para>
		/// <para>true:Use proxy</para>
		/// <para>false:Do not use the proxy</para>
		/// </description>
		[MarshalAs(UnmanagedType.I1)]
		public bool ProxyFunc;
		
		/// <summary>proxy server IP address</summary>
		/// <description>
		///  <para>Proxy server IP address</para>
		///  <para>Character strings of numeric value periods stop of numerical value / domain name / IPv6 interconnection number form</para>
		///  <para>Examples: "192.168.1.123"</para>
		///  <para>Ignored when there is no proxy use.</para>
		/// </description>
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
		public string ProxyIpAddr;

		/// <summary>IP address version</summary>
		/// <description>
		///  <para>IP address version</para>
		///  <para>Specify the following numerical value by either one</para>
		///  <para>CALLALIO_IPVER_IPV4:Camera IP address is IPv4 address or domain name,</para>
		///  <para>CALLALIO_IPVER_IPV6:Camera IP address is IPv6 address</para>
		///  <para>CALLALIO_INVALID_VALUE:It adheres to automatic setting and acquires the highest address among those effective in the system</para>
		/// </description>
		public IPVERSION ProxyIpVersion;

		/// <summary>proxy server TCP port number</summary>
		/// <description>
		///  <para>Number of TCP port number used by proxy server</para>
		///  <para>Set it 80 when port number used by camera is normal http , and set it camera can receive the port number.</para>
		///  <para>Range : 1  65535</para>
		///  <para>Ignored when there is no proxy use.</para>
		/// </description>
		public ushort ProxyPort;

		/// <summary>Use authentication</summary>
		/// <description>
		///  <para>Authentication function use which is sent to camera or server</para>
		///  <para>true:Use authentication</para>
		///  <para>false:Do not use the authentication</para>
		/// </description>
		[MarshalAs(UnmanagedType.I1)]
		public bool AuthenticationFunc;

		/// <summary>Authentication ID</summary>
		/// <description>
		///  <para>Authentication ID which is sent to camera or server</para>
		///  <para>Ignored when there is no authentication use.</para>
		/// </description>
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 17)]
		public string User;

		/// <summary>password</summary>
		/// <description>
		///  <para>Password which is sent to camera or server</para>
		///  <para>Ignored when there is no authentication use.</para>
		/// </description>
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 17)]
		public string Password;
	}

	/// <summary>
	/// Passed by reference to SetSSLInfo and GetSSLInfoSetting; the nested profile structs hold
	/// delegates and fixed strings, so their layout must match the native side.
	/// </summary>
	public struct SSLINFO
	{
		public ushort SSLPort;
		public SSL_SERVER_AUTH ServerAuthProfile;
		public SSL_CLIENT_AUTH ClientAuthProfile;
	};
}
