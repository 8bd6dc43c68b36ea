/*
 * Bundles a raw buffer pointer and its length with codec info, user data and a one-byte key-frame
 * flag.
 */
using System;
using System.Runtime.InteropServices;

namespace Sony.CALLALIO.StreamLib
{
    public struct VIDEOINFO
    {
        public IntPtr pBuf;
        public UInt32 BufLen;
        public VIDEOCODECINFO VideoCodecInfo;
        public USERDATA UserData;
        [MarshalAs(UnmanagedType.I1)]
        public bool KeyFrame;
    }
}
