/*
 * Declares the P/Invoke entry points into the native sncstrm.dll, one static extern per native
 * function, with no managed logic of its own, and StreamLib wraps each entry one-to-one. Apart
 * from callalioOpenHandle, callalioGetLibraryVersion, callalioCloseAllHandle and
 * callalioFinalizeAll, every entry takes the handle from callalioOpenHandle as its first argument.
 * Structures and enums cross the boundary as declared in CommonDef, Core and StreamLib, so their
 * field order and member values must match the native definitions. No CallingConvention is given,
 * so each import uses the platform default, Winapi.
 */
using System;
using System.Runtime.InteropServices;
using Sony.CALLALIO.CommonDef;
using Sony.CALLALIO.Core;

namespace Sony.CALLALIO.StreamLib
{
    /// <summary>
    /// With no access modifier this class is internal, so code outside the assembly goes through
    /// StreamLib. Every entry point returns the library's status as an int, and StreamLib maps it
    /// with helper.MapErrCode. The one exception is callalioOpenHandle, which returns a handle.
    /// </summary>
    class Proxy
    {
        /// <summary>
        /// Version is filled by the native side as one 32-bit word; StreamLib.GetLibraryVersion
        /// reorders its bytes before handing it out.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioGetLibraryVersion(
            out UInt32 Version);

        [DllImport("sncstrm.dll")]
        public static extern int callalioOpenHandle();

        /// <summary>
        /// Releases a single handle; StreamLib.CloseHandle discards the status returned here.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioCloseHandle(
            int Handle);

        /// <summary>
        /// Takes no handle because it acts on all of them; its status is also discarded by
        /// StreamLib.CloseAllHandle.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioCloseAllHandle();

        [DllImport("sncstrm.dll")]
        public static extern int callalioInitialize(
            int Handle);

        [DllImport("sncstrm.dll")]
        public static extern int callalioFinalize(
            int Handle);

        [DllImport("sncstrm.dll")]
        public static extern int callalioFinalizeAll();

        /// <summary>
        /// ref sends the caller's NETINFO in and copies any change the native side makes back into
        /// it.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioSetNetwork(
            int Handle,
            ref NETINFO NetInfo);

        /// <summary>
        /// out means no caller data is sent; the marshaler only takes the structure the native side
        /// writes.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioGetNetworkSetting(
            int Handle,
            out NETINFO NetInfo);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetJPEGInterval(
            int Handle,
            UInt32 Interval);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetVideoCodec(
            int Handle,
            VIDEOCODEC VideoCodec);

        [DllImport("sncstrm.dll")]
        public static extern int callalioGetCameraInfo(
            int Handle,
            out CAMINFO CamInfo);

        /// <summary>
        /// CharSet.Ansi marshals the three String parameters as ANSI strings; because they are ref,
        /// the native side gets a pointer to each string pointer and the managed strings are
        /// rebuilt from the pointers it leaves there. Buf is ref as well, so the native side
        /// receives the address of the IntPtr itself, alongside BufLen and the WrittenLen it
        /// reports back.
        /// </summary>
        [DllImport("sncstrm.dll", CharSet = CharSet.Ansi)]
        public static extern int callalioSendCGICommand(
            int Handle,
            ref String Method,
            ref String Cgi,
            ref String pQuery,
            ref IntPtr Buf,
            UInt32 BufLen,
            out UInt32 WrittenLen);

        /// <summary>
        /// Codec travels by ref together with a frame rate; callalioGetMemorySetting returns the
        /// same pair through out parameters.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioSetMemory(
            int Handle,
            ref CODECINFO Codec,
            UInt32 FrameRate);

        [DllImport("sncstrm.dll")]
        public static extern int callalioGetMemorySetting(
            int Handle,
            out CODECINFO Codec,
            out UInt32 FrameRate);

        /// <summary>
        /// Buf is a bare pointer, so the marshaler neither copies nor pins anything: the caller
        /// must keep BufLen bytes at that address valid and unmoved until the call returns. BufLen
        /// is unsigned while WrittenLen is signed.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioWriteVideoStream(
            int Handle,
            IntPtr Buf,
            UInt32 BufLen,
            out Int32 WrittenLen);

        [DllImport("sncstrm.dll")]
        public static extern int callalioWriteAudioStream(
            int Handle,
            IntPtr Buf,
            UInt32 BufLen,
            out Int32 WrittenLen);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetFrameRate(
            int Handle,
            UInt32 FrameRate);

        [DllImport("sncstrm.dll")]
        public static extern int callalioResetAudioMemory(
            int Handle);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetStreamProtocol(
            int Handle,
            PROTOCOLTYPE Type);

        /// <summary>
        /// Boolean with no MarshalAs attribute marshals as the 4-byte Win32 BOOL, here as input and
        /// in the getter below as output; the same holds for every Boolean parameter in this class.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioSetUDPMulticastMode(
            int Handle, Boolean UDPMulticastMode);

        [DllImport("sncstrm.dll")]
        public static extern int callalioGetUDPMulticastMode(
            int Handle, out Boolean UDPMulticastMode);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetVideoInstance(
            int Handle,
            VIDEO_INSTANCE Instance);


        /// <summary>
        /// Function is an unmanaged code pointer. A managed delegate must be converted before being
        /// passed, and nothing in this declaration keeps that delegate reachable once the call
        /// returns. Type is sent as the numeric CALLBACKTYPE value.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioSetCallBack(int Handle, CALLBACKTYPE Type,
                                            IntPtr Function, UInt32 Param);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetRawDataType(
            int Handle,
            RAWDATATYPE Type);


        [DllImport("sncstrm.dll")]
        public static extern int callalioSetVideoDecodeOpt(
            int Handle,
            VIDEODECODEOPT Option);

        /// <summary>
        /// Registers a window handle, message number and Param for this handle;
        /// callalioSetMessageSplitFinish, callalioSetMessageEnd, callalioSetMessageChangeImageSize
        /// and callalioSetMessageStartRender share exactly this parameter shape.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioSetMessageDecodeFinish(
            int Handle,
            IntPtr HandleWnd,
            UInt32 Msg,
            UInt32 Param);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetMessageSplitFinish(
            int Handle,
            IntPtr HandleWnd,
            UInt32 Msg,
            UInt32 Param);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetMessageEnd(
            int Handle,
            IntPtr HandleWnd,
            UInt32 Msg,
            UInt32 Param);

        /// <summary>
        /// The six callalioEnable entries each take one Boolean, marshaled as a 4-byte BOOL.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioEnableVideoStream(
            int Handle,
            Boolean Enable);

        [DllImport("sncstrm.dll")]
        public static extern int callalioEnableAudioStream(
            int Handle,
            Boolean Enable);

        [DllImport("sncstrm.dll")]
        public static extern int callalioEnableVideoDecode(
            int Handle,
            Boolean Enable);

        [DllImport("sncstrm.dll")]
        public static extern int callalioEnableAudioDecode(
            int Handle,
            Boolean Enable);

        [DllImport("sncstrm.dll")]
        public static extern int callalioEnableVideoPlay(
            int Handle,
            Boolean Enable);

        [DllImport("sncstrm.dll")]
        public static extern int callalioEnableAudioPlay(
            int Handle,
            Boolean Enable);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetMessageChangeImageSize(
            int Handle,
            IntPtr HandleWnd,
            UInt32 Msg,
            UInt32 Param);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetMessageStartRender(
            int Handle,
            IntPtr HandleWnd,
            UInt32 Msg,
            UInt32 Param);

        /// <summary>
        /// Start and Stop take only the handle; pausing and single-frame stepping use the two
        /// entries after them.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioStart(
            int Handle);

        [DllImport("sncstrm.dll")]
        public static extern int callalioStop(
            int Handle);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetPause(
            int Handle,
            PAUSETYPE Type);

        [DllImport("sncstrm.dll")]
        public static extern int callalioStepFrame(
            int Handle);

        [DllImport("sncstrm.dll")]
        public static extern int callalioGetVideoCodecInfo(
            int Handle,
            out VIDEOCODECINFO VideoCodecInfo);

        [DllImport("sncstrm.dll")]
        public static extern int callalioGetAudioCodecInfo(
            int Handle,
            out AUDIOCODECINFO AudioCodecInfo);

        /// <summary>
        /// VideoInfo is ref, so the fields the caller sets are sent in and whatever the native side
        /// changes is copied back; WrittenLen is output only. The three entries after this one use
        /// the same pattern.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioGetCurrentDecVideo(
            int Handle,
            ref VIDEOINFO VideoInfo,
            out UInt32 WrittenLen);

        [DllImport("sncstrm.dll")]
        public static extern int callalioGetCurrentRawVideo(
            int Handle,
            ref VIDEOINFO VideoInfo,
            out UInt32 WrittenLen);

        [DllImport("sncstrm.dll")]
        public static extern int callalioGetCurrentDecAudio(
            int Handle,
            ref AUDIOINFO AudioInfo,
            out UInt32 WrittenLen);

        [DllImport("sncstrm.dll")]
        public static extern int callalioGetCurrentRawAudio(
            int Handle,
            ref AUDIOINFO AudioInfo,
            out UInt32 WrittenLen);
        [DllImport("sncstrm.dll")]
        public static extern int callalioGetCurrentFrameNum(
            int Handle,
            out UInt32 FrameNum);

        [DllImport("sncstrm.dll")]
        public static extern int callalioGetDrawFrame(
            int Handle, out int OutBuf);

        /// <summary>
        /// The position and size are signed ints passed straight through; nothing in managed code
        /// checks their range.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioCreateScreen(
            int Handle,
            IntPtr ParentHandleWnd,
            int X,
            int Y,
            int W,
            int H);

        /// <summary>
        /// Same geometry as callalioCreateScreen plus an insert-after window handle and a Flags
        /// word, all passed unchanged.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioSetScreenPos(
            int Handle,
            IntPtr HandleWndInsertAfter,
            int X,
            int Y,
            int W,
            int H,
            UInt32 Flags);

        [DllImport("sncstrm.dll")]
        public static extern int callalioGetScreenHandle(
            int Handle,
            out IntPtr HandleWnd);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetRenderingType(
            int Handle,
            RENDERINGTYPE Type);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetSuperImpose(
            int Handle,
            ref IMPOSEINFO Info);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetMouseDrawType(
            int Handle,
            DRAWTYPE Type);

        [DllImport("sncstrm.dll")]
        public static extern int callalioGetMouseDrawType(
            int Handle,
            out DRAWTYPE Type);

        /// <summary>
        /// rect is out only: nothing of the caller's Rect is sent, and the value the native side
        /// writes is copied back.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioSetDrawObject(
            int Handle,
            DRAWTYPE Type, out Rect rect);

        /// <summary>
        /// Volume is a 16-bit unsigned value, so it spans 0 to 65535 at the type level.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioSetAudioVolume(
            int Handle,
            UInt16 Volume);

        [DllImport("sncstrm.dll")]
        public static extern int callalioGetAudioVolume(
            int Handle,
            out UInt16 Volume);

        [DllImport("sncstrm.dll")]
        public static extern int callalioSetAudioMute(
            int Handle,
            Boolean Mute);

        /// <summary>
        /// Mute and the device check below come back as 4-byte BOOLs converted to Boolean.
        /// </summary>
        [DllImport("sncstrm.dll")]
        public static extern int callalioGetAudioMute(
            int Handle,
            out Boolean Mute);

        [DllImport("sncstrm.dll")]
        public static extern int callalioCheckAudioDevice(
            int Handle,
            out Boolean pEnable);
    } //end class Proxy
}
