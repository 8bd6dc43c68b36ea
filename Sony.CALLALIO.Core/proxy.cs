/*
 * Declares the raw entry points of snccore.dll that Core wraps. The class is internal, so outside
 * callers reach these only through Core, which turns the int status returned by each sncc function
 * into CALLALIO_ERROR with helper.MapErrCode. The three callalio functions deal only in camera
 * handle ints, and Core passes their results through unchanged.
 */
using System;
using System.Runtime.InteropServices;

namespace Sony.CALLALIO.Core 
{
	internal class Proxy 
	{
		[DllImport("snccore.dll", EntryPoint="callalioOpenCameraHandle"     ) ] public static extern                 int  callalioOpenCameraHandle();
		[DllImport("snccore.dll", EntryPoint="callalioCloseCameraHandle"    ) ] public static extern                void  callalioCloseCameraHandle ( int Handle );
		[DllImport("snccore.dll", EntryPoint="callalioCloseAllCameraHandle" ) ] public static extern                void  callalioCloseAllCameraHandle();
		[DllImport("snccore.dll", EntryPoint="snccGetLibraryVersion"   ) ] public static extern                 int  snccGetLibraryVersion( ref uint Version );
		[DllImport("snccore.dll", EntryPoint="snccSetNetwork"          ) ] public static extern                 int  snccSetNetwork( int Handle, ref NETINFO NetInfo );
		[DllImport("snccore.dll", EntryPoint="snccGetNetworkSetting"   ) ] public static extern                 int  snccGetNetworkSetting( int Handle, ref NETINFO NetInfo );
		[DllImport("snccore.dll", EntryPoint="snccSetMemory"           ) ] public static extern                 int  snccSetMemory( int Handle, ref Sony.CALLALIO.CommonDef.CODECINFO CodecInfo, uint FrameRate );
		[DllImport("snccore.dll", EntryPoint="snccGetMemorySetting"    ) ] public static extern                 int  snccGetMemorySetting( int Handle, ref Sony.CALLALIO.CommonDef.CODECINFO CodecInfo, ref uint FrameRate );
		[DllImport("snccore.dll", EntryPoint="snccSetSSLInfo"          ) ] public static extern                 int  snccSetSSLInfo(int Handle, ref SSLINFO SSLInfo);
		[DllImport("snccore.dll", EntryPoint="snccGetSSLInfoSetting"   ) ] public static extern                 int  snccGetSSLInfoSetting(int Handle, ref SSLINFO SSLInfo);
		/// <summary>
		/// The bool here uses default marshaling as a 4-byte value, unlike the bool fields inside
		/// NETINFO, which are marked I1.
		/// </summary>
		[DllImport("snccore.dll", EntryPoint="snccSetSSLMode"          ) ] public static extern                 int  snccSetSSLMode(int Handle, bool SSLMode);
		[DllImport("snccore.dll", EntryPoint="snccGetSSLMode"          ) ] public static extern                 int  snccGetSSLMode(int Handle, ref bool SSLMode);
		[DllImport("snccore.dll", EntryPoint="snccSSLAddIgnoreError"   ) ] public static extern                 int  snccSSLAddIgnoreError(ref SSL_IGNORE_AUTH_ERROR ignore, SSL_AUTH_ERROR error);
		/// <summary>
		/// Core.GetLastRedirect calls this twice. The first call passes null buffers and zero
		/// lengths to read the needed sizes through outLen1 and outLen2, expecting
		/// SNCERR_INSUFFICIENT_BUFFER. The second call passes arrays of those sizes, and the Out
		/// attribute copies the filled characters back into buf1 and buf2.
		/// </summary>
		[DllImport("snccore.dll", EntryPoint="snccGetLastRedirect"     ) ] public static extern                 int  snccGetLastRedirect( int Handle, ref uint code, [System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray)] char[] buf1, uint bufLen1, ref uint outLen1, [System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray)] char[] buf2, uint bufLen2, ref uint outLen2 );
	}
}
