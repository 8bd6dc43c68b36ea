using Sony.CALLALIO.CommonDef;


namespace Sony.CALLALIO.Core
{
	public class Core
	{
		/// <summary>
		/// Value returned by OpenCameraHandle when no handle could be opened; check for it before
		/// passing a handle to any other call.
		/// </summary>
		public const int CALLALIO_INVALID_HANDLE_VALUE = -1;

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		/// 	<para>opens the camera handle.</para>
		///		<para>Use the camera handle , which is acquired by this function ,</para>
		///		<para>when calling the other functions of CALLALIO Library.</para>
		/// </description>
		/// <returns>
		///  	<para>If executed successfully, returns Camera Handle ;</para>
		///		<para>otherwise returns CALLALIO_INVALID_HANDLE_VALUE.</para>
		/// </returns>
		/// <seealso cref="CloseCameraHandle ( int )">CloseCameraHandle</seealso>
		/// <seealso cref="CloseAllCameraHandle ( void )">CloseAllCameraHandle</seealso>
		public static int OpenCameraHandle()
		{
			// The handle is a plain int owned by the native library; each one should be released
			// with CloseCameraHandle or CloseAllCameraHandle.
			return Proxy.callalioOpenCameraHandle();
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Closes the camera handle opened by <see cref="OpenCameraHandle ( void )">OpenCameraHandle ( )</see>.</para>
		/// </description>
		/// <seealso cref="OpenCameraHandle ( void )">OpenCameraHandle ( )</seealso>
		/// <seealso cref="CloseAllCameraHandle ( void )">CloseAllCameraHandle ( )</seealso>
		/// <param name="Handle">Camera handle to erase</param>
		public static void CloseCameraHandle(int Handle) 
		{
			Proxy.callalioCloseCameraHandle(Handle);
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Erases all camera handles in open status.</para>
		/// </description>
		/// <seealso cref="OpenCameraHandle ( void )">OpenCameraHandle()</seealso>
		/// <seealso cref="CloseCameraHandle ( int )">CloseCameraHandle</seealso>
		public static void CloseAllCameraHandle() 
		{
			// Closes every handle at once, so any int handle still held elsewhere becomes invalid
			// after this call.
			Proxy.callalioCloseAllCameraHandle();
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Obtains the library version information.</para>
		/// </description>
		/// <returns>in case of success, the CALLALIO_ERROR enum value<seealso cref = "Sony.CALLALIO.CommonDef.CALLALIO_ERROR">CALLALIO_ERROR</seealso>; otherwise error code.
		/// </returns>
		/// <param name="version">library version info<seealso cref="Sony.CALLALIO.CommonDef.LibraryVersion">LibraryVersion</seealso></param>
		public static CALLALIO_ERROR GetLibraryVersion(ref LibraryVersion version) 
		{
			// The caller's struct is always replaced, so on failure version holds a fresh default
			// value rather than what was passed in.
			version = new LibraryVersion();
			uint nativeVersion = 0;
			// Native calls return a raw int; MapErrCode turns it into CALLALIO_ERROR, and every wrapper
			// here passes its result through it.
			CALLALIO_ERROR status = helper.MapErrCode(Proxy.snccGetLibraryVersion(ref nativeVersion));
			// BuildLibraryVersion is only reached when the native call succeeded; otherwise
			// nativeVersion is still 0 and is not decoded.
			if (status != CALLALIO_ERROR.SNCERR_NOERROR) return status;
			return helper.BuildLibraryVersion(nativeVersion, ref version);
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Sets the network setting.</para>
		/// </description>
		/// <returns> the CALLALIO_ERROR enum value<seealso cref = "Sony.CALLALIO.CommonDef.CALLALIO_ERROR">CALLALIO_ERROR</seealso> .
		/// </returns>
		/// <param name="Handle">Camera handle self approval beforehand by function <see cref="OpenCameraHandle ( void )">OpenCameraHandle</see></param>
		/// <param name="NetInfo">Net info to set</param>
		
		public static CALLALIO_ERROR SetNetwork(int Handle, ref NETINFO NetInfo) 
		{
			return helper.MapErrCode(Proxy.snccSetNetwork(Handle, ref NetInfo));
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Acquires the the network setting configured by function <see cref = "SetNetwork(int,NETINFO&) ">SetNetwork</see></para>
		/// </description>
		/// <returns> the CALLALIO_ERROR enum value <seealso cref = "Sony.CALLALIO.CommonDef.CALLALIO_ERROR">CALLALIO_ERROR</seealso> .
		/// </returns>
		/// <param name="Handle">camera handle approved by_DefFunctionOpenCameraHandle beforehand</param>
		/// <param name="NetInfo">Value which is set by SetNetwork</param>

		public static CALLALIO_ERROR GetNetworkSetting(int Handle, ref NETINFO NetInfo) 
		{
			return helper.MapErrCode(Proxy.snccGetNetworkSetting(Handle, ref NetInfo));
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Sets the protocol of camera to be communicated</para>
		/// </description>
		/// <returns> the CALLALIO_ERROR enum value <seealso cref = "Sony.CALLALIO.CommonDef.CALLALIO_ERROR">CALLALIO_ERROR</seealso> .
		/// </returns>
		/// <param name="Handle">Camera handle self approval beforehand by function <see cref="OpenCameraHandle ( void )">OpenCameraHandle</see></param>
		/// <param name="CodecInfo">Protocol to be communicated</param>
		/// <param name="FrameRate">Priority frame rate of communication protocol specified by codecInfo. Besides, specify CODEC_FRAMERATE_UNKNOWN to use the lastly selected frame rate.<seealso cref = "Sony.CALLALIO.CommonDef.codec_framerate.CODEC_FRAMERATE_UNKNOWN"> CODEC_FRAMERATE_UNKNOWN </seealso></param>

		public static CALLALIO_ERROR SetMemory(int Handle, ref CODECINFO CodecInfo, uint FrameRate) 
		{
			return helper.MapErrCode(Proxy.snccSetMemory(Handle, ref CodecInfo, FrameRate));
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Acquires the protocol configured by function <see cref = "SetMemory(int,CODECINFO& , uint) ">SetMemory</see></para>
		/// </description>
		/// <returns> the CALLALIO_ERROR enum value <seealso cref = "Sony.CALLALIO.CommonDef.CALLALIO_ERROR">CALLALIO_ERROR</seealso> .
		/// </returns>
		/// <param name="Handle">camera handle approved by_DefFunctionOpenCameraHandle beforehand</param>
		/// <param name="CodecInfo">Value which is set by SetMemory</param>
		/// <param name="FrameRate">Value which is set by SetMemory<seealso cref = "Sony.CALLALIO.CommonDef.codec_framerate.CODEC_FRAMERATE_UNKNOWN"> CODEC_FRAMERATE_UNKNOWN </seealso></param>
		
		public static CALLALIO_ERROR GetMemorySetting(int Handle, ref CODECINFO CodecInfo, ref uint FrameRate)
		{
			return helper.MapErrCode(Proxy.snccGetMemorySetting(Handle, ref CodecInfo, ref FrameRate));
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Sets the SSL information.</para>
		/// </description>
		/// <returns> the CALLALIO_ERROR enum value<seealso cref = "Sony.CALLALIO.CommonDef.CALLALIO_ERROR">CALLALIO_ERROR</seealso> .
		/// </returns>
		/// <param name="Handle">Camera handle self approval beforehand by function <see cref="OpenCameraHandle ( void )">OpenCameraHandle</see></param>
		/// <param name="SSLInfo">Net info to set</param>
		
		public static CALLALIO_ERROR SetSSLInfo(int Handle, ref SSLINFO SSLInfo)
		{
			return helper.MapErrCode(Proxy.snccSetSSLInfo(Handle, ref SSLInfo));
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Acquires the the network setting configured by function <see cref="SetSSLInfo ( int , SSLINFO& )">SetSSLInfo</see></para>
		/// </description>
		/// <returns> the CALLALIO_ERROR enum value <seealso cref = "Sony.CALLALIO.CommonDef.CALLALIO_ERROR">CALLALIO_ERROR</seealso> .
		/// </returns>
		/// <param name="Handle">camera handle approved by OpenCameraHandle beforehand</param>
		/// <param name="SSLInfo">Value which is set by SetSSLInfo</param>
		
		public static CALLALIO_ERROR GetSSLInfoSetting(int Handle, ref SSLINFO SSLInfo)
		{
			return helper.MapErrCode(Proxy.snccGetSSLInfoSetting(Handle, ref SSLInfo));
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Sets the SSL mode : OFF or ON.</para>
		/// </description>
		/// <returns> the CALLALIO_ERROR enum value<seealso cref = "Sony.CALLALIO.CommonDef.CALLALIO_ERROR">CALLALIO_ERROR</seealso> .
		/// </returns>
		/// <param name="Handle">Camera handle self approval beforehand by function <see cref="OpenCameraHandle ( void )">OpenCameraHandle</see></param>
		/// <param name="SSLMode">Net info to set</param>
		
		public static CALLALIO_ERROR SetSSLMode(int Handle, bool SSLMode)
		{
			return helper.MapErrCode(Proxy.snccSetSSLMode(Handle, SSLMode));
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Acquires the the network setting configured by function <see cref="SetSSLMode ( int , bool )">SetSSLMode</see></para>
		/// </description>
		/// <returns> the CALLALIO_ERROR enum value <seealso cref = "Sony.CALLALIO.CommonDef.CALLALIO_ERROR">CALLALIO_ERROR</seealso> .
		/// </returns>
		/// <param name="Handle">camera handle approved by OpenCameraHandle beforehand</param>
		/// <param name="SSLMode">Value which is set by SetSSLMode</param>
		
		public static CALLALIO_ERROR GetSSLMode(int Handle, ref bool SSLMode)
		{
			return helper.MapErrCode(Proxy.snccGetSSLMode(Handle, ref SSLMode));
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Adds authentication error codes to ignore in ignored_auth_error.</para>
		/// </description>
		/// <returns> the CALLALIO_ERROR enum value <seealso cref = "Sony.CALLALIO.CommonDef.CALLALIO_ERROR">CALLALIO_ERROR</seealso></returns>
		/// <param name="ignore">SSL_IGNORE_AUTH_ERROR structure to which authentication error codes to ignore are added</param>
		/// <param name="error">Authentication error codes to ignore in authentication, which can be specified with a variable of SSL_AUTH_ERROR type [SSL_AUTH_ERROR]</param>
		
		public static CALLALIO_ERROR SSLAddIgnoreError(ref SSL_IGNORE_AUTH_ERROR ignore, SSL_AUTH_ERROR error)
		{
			// Only changes the mask in the caller's struct; it takes effect once that struct is
			// placed in ServerAuthProfile.IgnoreAuthError and passed to SetSSLInfo.
			return helper.MapErrCode(Proxy.snccSSLAddIgnoreError(ref ignore, error));
		}

		/// <summary>core module of CALLALIO library</summary>
		/// <description>
		///   <para>Acquires the redirect URI last sent by the server with the provided camera handle.</para>
		/// </description>
		/// <returns> the CALLALIO_ERROR enum value <seealso cref = "Sony.CALLALIO.CommonDef.CALLALIO_ERROR">CALLALIO_ERROR</seealso>  </returns>
		/// <param name="Handle">camera handle approved by OpenCameraHandle beforehand</param>
		/// <param name="code">redirect_code</param>
		/// <param name="orig_uri">orig_uri</param>
		/// <param name="new_uri">new_uri</param>
		
		public static CALLALIO_ERROR GetLastRedirect(int Handle, ref uint code, ref string orig_uri, ref string new_uri)
		{
			// Outputs are reset first so a caller sees code 0 and empty strings on every early
			// return.
			code = 0;
			orig_uri = "";
			new_uri = "";
			uint bufLen1 = 0;
			uint bufLen2 = 0;
			// First call passes null buffers of length zero to learn the sizes both strings need;
			// the library is expected to answer SNCERR_INSUFFICIENT_BUFFER and fill bufLen1 and
			// bufLen2.
			CALLALIO_ERROR status = helper.MapErrCode(Proxy.snccGetLastRedirect(Handle, ref code, null, 0, ref bufLen1, null, 0, ref bufLen2));
			// Any other status, including success on the sizing call, is returned as is, and both
			// strings stay empty with code as the sizing call left it.
			if (CALLALIO_ERROR.SNCERR_INSUFFICIENT_BUFFER != status) return status;
			// If either size is zero there is nothing to copy, so this returns success with both
			// strings empty even when the other size was not zero.
			if (bufLen1 == 0 || bufLen2 == 0) return CALLALIO_ERROR.SNCERR_NOERROR;
			char[] buf1 = new char[bufLen1];
			char[] buf2 = new char[bufLen2];
			uint outLen1 = 0, outLen2 = 0;
			// The second call reuses the sizes from the first; if the redirect changes between the
			// two calls the library may report a new error here, which is passed back unchanged.
			status = helper.MapErrCode(Proxy.snccGetLastRedirect(Handle, ref code, buf1, bufLen1, ref outLen1, buf2, bufLen2, ref outLen2));
			if (status != CALLALIO_ERROR.SNCERR_NOERROR) return status;
			// Each string ends at its first terminating zero, so any terminator or unused tail
			// characters the library counted in bufLen1 or bufLen2 are dropped.
			orig_uri = new string(buf1).Split('\0')[0];
			new_uri = new string(buf2).Split('\0')[0];
			return CALLALIO_ERROR.SNCERR_NOERROR;
		}
	}
}
