using System.Runtime.InteropServices;

namespace Sony.CALLALIO.StreamLib
{
    /// <summary>
    /// Impose text location
    /// </summary>
    public enum IMPOSELOCATION
    {
        /// <summary>
        /// Unknown
        /// </summary>
        IL_UNKNOWN = 0,
        /// <summary>
        /// Left Top
        /// </summary>
        IL_LEFTTOP,
        /// <summary>
        /// Center Top
        /// </summary>
        IL_CENTERTOP,
        /// <summary>
        /// Right Top
        /// </summary>
        IL_RIGHTTOP,
        /// <summary>
        /// Left Center
        /// </summary>
        IL_LEFTCENTER,
        /// <summary>
        /// Center
        /// </summary>
        IL_CENTER,
        /// <summary>
        /// Center Right
        /// </summary>
        IL_CENTERRIGHT,
        /// <summary>
        /// Left Bottom
        /// </summary>
        IL_LEFTBOTTOM,
        /// <summary>
        /// Center Bottom
        /// </summary>
        IL_CENTERBOTTOM,
        /// <summary>
        /// Right Bottom
        /// </summary>
        IL_RIGHTBOTTOM
    }
    /// <summary>
    /// This structure contains impose text informations.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
    public struct IMPOSEINFO
    {
        /// <summary>
        /// Impose text
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
        public string Buf;
        /// <summary>
        /// Location
        /// </summary>
        public IMPOSELOCATION location;
        /// <summary>
        /// Font size
        /// </summary>
        public int fontsize;
        /// <summary>
        /// Color
        /// </summary>
        public uint color;
        /// <summary>
        /// Scrolling mode
        /// </summary>
        [MarshalAs(UnmanagedType.I1)]
        public bool scroll;
        /// <summary>
        /// Transparent mode
        /// </summary>
        [MarshalAs(UnmanagedType.I1)]
        public bool transparent;
    }
}
