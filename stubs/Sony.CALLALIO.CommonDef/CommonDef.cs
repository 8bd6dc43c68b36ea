// Stand-in for the camera vendor's managed library Sony.CALLALIO.CommonDef, which is not served:
// only the types and members that Sony.CALLALIO.CGIWrapper, Sony.CALLALIO.Core, Sony.CALLALIO.StreamLib and Sony use. The error codes are the ones the
// native stand-ins (stubs/snccore, stubs/sncstrm) return.
using System;
using System.Net;
using System.Runtime.InteropServices;
using System.Text;

namespace Sony.CALLALIO.CommonDef
{
    /// <summary>Status of every library call. The files name success in eleven ways: all are 0.</summary>
    public enum CALLALIO_ERROR
    {
        CALLALIO_ERR_NONE = 0, NONE = 0, NO_ERROR = 0, CALLALIO_NO_ERROR = 0, SNCEC_NOERROR = 0, CALLALIO_SUCCESS = 0,
        CALLALIO_OK = 0, OK = 0, CALLALIO_ERR_OK = 0, CAMERA_SUCCESS = 0, SNCERR_NOERROR = 0,
        SNCERR_INVALID_HANDLE = 1,
        SNCERR_INVALID_PARAMETER = 2,
        SNCERR_INSUFFICIENT_BUFFER = 3,
        SNCERR_NOT_CONNECTED = 4
    }

    public enum IPVERSION { CALLALIO_INVALID_VALUE = -1, CALLALIO_IPVER_IPV4 = 0, CALLALIO_IPVER_IPV6 = 1 }

    public enum VIDEOCODEC { VIDEOCODEC_UNKNOWN = 0, VIDEOCODEC_JPEG, VIDEOCODEC_MPEG4, VIDEOCODEC_H264 }

    public enum AUDIOCODEC { AUDIOCODEC_UNKNOWN = 0, AUDIOCODEC_G711, AUDIOCODEC_G726 }

    public struct CODECINFO
    {
        public VIDEOCODEC Video;
        public AUDIOCODEC Audio;
    }

    /// <summary>Library version, most significant byte first.</summary>
    public class LibraryVersion
    {
        public byte[] raw_ = new byte[4];
    }

    /// <summary>An IPv4 or IPv6 address as the native library passes it (16 bytes, IPv4 in the first 4).</summary>
    public struct IpAddress
    {
        public IPVERSION version_;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 16)]
        public byte[] addr_;

        public void init()
        {
            version_ = IPVERSION.CALLALIO_IPVER_IPV4;
            addr_ = new byte[16];
        }

        public bool Parse(string text)
        {
            IPAddress ip;
            if (!IPAddress.TryParse(text, out ip)) return false;
            init();
            byte[] bytes = ip.GetAddressBytes();
            if (bytes.Length == 16) version_ = IPVERSION.CALLALIO_IPVER_IPV6;
            Array.Copy(bytes, addr_, bytes.Length);
            return true;
        }

        public override string ToString()
        {
            byte[] bytes = new byte[version_ == IPVERSION.CALLALIO_IPVER_IPV6 ? 16 : 4];
            if (addr_ != null) Array.Copy(addr_, bytes, bytes.Length);
            return new IPAddress(bytes).ToString();
        }
    }

    public struct MacAddress
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 6)]
        public byte[] addr_;

        public override string ToString()
        {
            return BitConverter.ToString(addr_ ?? new byte[6]).Replace('-', ':');
        }
    }

    public class helper
    {
        /// <summary>Native status codes are CALLALIO_ERROR values; an unknown code comes back unnamed.</summary>
        public static CALLALIO_ERROR MapErrCode(int code)
        {
            return (CALLALIO_ERROR)code;
        }

        /// <summary>Text of the first size bytes the library wrote, up to a terminating zero.</summary>
        public static string GetStringFromBuffer(byte[] buf, int size)
        {
            if (buf == null) return "";
            size = Math.Max(0, Math.Min(size, buf.Length));
            int end = Array.IndexOf(buf, (byte)0, 0, size);
            return Encoding.UTF8.GetString(buf, 0, end < 0 ? size : end);
        }

        /// <summary>Splits the packed native version (0xAABBCCDD) into raw_ {AA, BB, CC, DD}.</summary>
        public static CALLALIO_ERROR BuildLibraryVersion(uint version, ref LibraryVersion libraryVersion)
        {
            if (libraryVersion == null) libraryVersion = new LibraryVersion();
            libraryVersion.raw_ = new byte[] { (byte)(version >> 24), (byte)(version >> 16), (byte)(version >> 8), (byte)version };
            return CALLALIO_ERROR.CALLALIO_ERR_NONE;
        }
    }
}

// Namespaces of the vendor's library that Sony.CALLALIO.CGIWrapper imports and uses nothing from; a namespace exists
// only with a type in it.
namespace Sony.CALLALIO.Communicator { internal static class NamespaceMarker { } }
namespace Sony.CALLALIO.CGIUtility { internal static class NamespaceMarker { } }
namespace Sony.CALLALIO.CameraControl { internal static class NamespaceMarker { } }
