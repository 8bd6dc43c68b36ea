using System.Runtime.InteropServices;

namespace Sony.CALLALIO.StreamLib
{
    /// <summary>
    /// This is a structure which has information of camera
    /// </summary>
    public struct CAMINFO
    {
        /// <summary>
        /// Model name
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
        public string ModelName;
        /// <summary>
        /// Serial number
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 8)]
        public string Serial;
        /// <summary>
        /// Software version
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
        public string SoftVersion;
        /// <summary>
        /// Pan/Tilt function
        /// </summary>
        [MarshalAs(UnmanagedType.I1)]
        public bool PanTiltFunc;
        /// <summary>
        /// Zoom function
        /// </summary>
        [MarshalAs(UnmanagedType.I1)]
        public bool ZoomFunc;
        /// <summary>
        /// Codec of Image
        /// "JPEG"/"MPEG4" string is set
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
        public string ImageCodec;
        /// <summary>
        /// Codec of Audio
        /// This information is used for the audio input
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
        public string AudInCodec;
        /// <summary>
        /// Frame rate of JPEG
        /// </summary>
        public uint JpegFrameRate;
        /// <summary>
        /// Frame rate of MPEG-4
        /// </summary>
        public uint Mpeg4FrameRate;
        /// <summary>
        /// Frame rate of H.264
        /// </summary>
        public uint H264FrameRate;
        /// <summary>
        /// Supply of Audio input
        /// </summary>
        [MarshalAs(UnmanagedType.I1)]
        public bool AudioIn;
        /// <summary>
        /// Support of ONOFF/AUTO mode in Focus Mode
        /// </summary>
        [MarshalAs(UnmanagedType.I1)]
        public bool FocusMode;
        /// <summary>
        /// Support of ONOFF/AUTO mode in Zoom Mode
        /// </summary>
        [MarshalAs(UnmanagedType.I1)]
        public bool ZoomMode;
    }
}
