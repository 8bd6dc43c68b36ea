/*
 * Holds four fixed-width strings and a ushort; marshaling stores each string inline in SizeConst
 * characters, truncating longer text to leave a terminating null.
 */
using System.Runtime.InteropServices;

namespace Sony.CALLALIO.StreamLib
{
    public struct USERDATA
    {
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
        public string CamTim;
        public ushort FrmRate;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 11)]
        public string TimStamp;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 17)]
        public string CamPos;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 17)]
        public string AlmEvent;
    }
}
