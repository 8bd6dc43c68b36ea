/*
 * Defines the public managed surface for the native stream library: the callback-type enum, the
 * audio codec structs, the callback delegate signatures and the static StreamLib methods that wrap
 * Proxy. Apart from GetLibraryVersion, which reorders the version word into a byte array, the
 * methods add no logic, so argument checks and lifetime rules rest with the native library and
 * with callers. OpenHandle, CloseHandle and CloseAllHandle skip helper.MapErrCode: the first
 * returns the raw handle and the other two drop the status. Several getters pre-set their out
 * values before the native call assigns them.
 */
using System;
using System.Runtime.InteropServices;
using Sony.CALLALIO.CommonDef;
using Sony.CALLALIO.Core;

namespace Sony.CALLALIO.StreamLib
{
    /// <summary>
    /// These values reach native code through callalioSetCallBack, so their order is part of the native
    /// contract. CALLBACK_RAW_VIDEO is 0 and each later member is one higher, up to
    /// CALLBACK_MOUSE_DATA at 8. Inserting or reordering members changes what the library receives.
    /// </summary>
    public enum CALLBACKTYPE
    {
        CALLBACK_RAW_VIDEO = 0,
        CALLBACK_RAW_AUDIO,
        /// <summary>
        /// CALLBACK_RAW_BOTH is 2 and CALLBACK_DEC_BOTH is 5, each sitting right after its video
        /// and audio pair.
        /// </summary>
        CALLBACK_RAW_BOTH,
        CALLBACK_DEC_VIDEO,
        CALLBACK_DEC_AUDIO,
        CALLBACK_DEC_BOTH,
        CALLBACK_USER_DATA,
        CALLBACK_SCREEN_DATA,
        CALLBACK_MOUSE_DATA
    }

    /// <summary>
    /// Declared without StructLayout, so the runtime lays it out sequentially with default packing;
    /// field order, field widths and any alignment padding between the 16-bit and 32-bit fields
    /// must match the native structure used by GetAudioCodecInfo and embedded in AUDIOINFO.
    /// </summary>
    public struct AUDIOCODECINFO
    {
        public AUDIOCODEC Codec;
        public UInt16 Channels;
        public UInt32 SamplesPerSec;
        public UInt16 BitsPerSample;
    }

    /// <summary>
    /// AudioCodecInfo is embedded by value, so the native structure holds the codec fields inline
    /// after BufLen, not a pointer to them.
    /// </summary>
    public struct AUDIOINFO
    {
        /// <summary>
        /// pBuf is a raw pointer paired with BufLen; the struct neither owns nor frees the memory
        /// it refers to.
        /// </summary>
        public IntPtr pBuf;
        public UInt32 BufLen;
        public AUDIOCODECINFO AudioCodecInfo;
    }

    /// <summary>
    /// Static facade over Proxy. Each method forwards its arguments unchanged and turns the native
    /// int result into CALLALIO_ERROR. Handle values are plain ints from OpenHandle and are not checked
    /// here.
    /// </summary>
    public class StreamLib
    {

        /// <summary>
        /// Gets the native version word and stores its four bytes most-significant first, whatever
        /// the host byte order.
        /// </summary>
        public static CALLALIO_ERROR GetLibraryVersion(out LibraryVersion Version)
        {
            // Assigned before the native call so the out parameter is set even on the early-return
            // path.
            Version = new LibraryVersion();
            UInt32 ver_uint;
            CALLALIO_ERROR ret = helper.MapErrCode(Proxy.callalioGetLibraryVersion(out ver_uint));
            if (ret != CALLALIO_ERROR.CALLALIO_ERR_NONE)
            {
                return ret;
            }

            // BitConverter.GetBytes yields host order, so on little-endian hosts the lowest byte
            // comes first.
            byte[] ver_bytes = BitConverter.GetBytes(ver_uint);
            // Example: ver_uint 0x01020304 gives {04,03,02,01} on a little-endian host, and the
            // swap below turns it into {01,02,03,04}; big-endian hosts already have that order.
            if (BitConverter.IsLittleEndian)
            {
                byte[] obyte = new byte[ver_bytes.Length];
                obyte[0] = ver_bytes[3];
                obyte[1] = ver_bytes[2];
                obyte[2] = ver_bytes[1];
                obyte[3] = ver_bytes[0];
                ver_bytes = obyte;
            }
            Version.raw_ = ver_bytes;
            return CALLALIO_ERROR.CALLALIO_ERR_NONE;
        }

        /// <summary>
        /// The value is returned untouched, without helper.MapErrCode, since it is a handle rather
        /// than a status.
        /// </summary>
        public static int OpenHandle()
        {
            return Proxy.callalioOpenHandle();
        }

        /// <summary>
        /// The native status is discarded, so closing reports no error to the caller.
        /// </summary>
        public static void CloseHandle(int Handle)
        {
            Proxy.callalioCloseHandle(Handle);
        }

        /// <summary>
        /// Also discards the native status; it acts on every open handle at once.
        /// </summary>
        public static void CloseAllHandle()
        {
            Proxy.callalioCloseAllHandle();
        }

        /// <summary>
        /// Initialize and Finalize each take one handle; FinalizeAll below needs none.
        /// </summary>
        public static CALLALIO_ERROR Initialize(int Handle)
        {
            return helper.MapErrCode(Proxy.callalioInitialize(Handle));
        }

        /// <summary>
        /// A static method taking a handle, unrelated to the parameterless finalizer the garbage
        /// collector runs.
        /// </summary>
        public static CALLALIO_ERROR Finalize(int Handle)
        {
            return helper.MapErrCode(Proxy.callalioFinalize(Handle));
        }

        public static CALLALIO_ERROR FinalizeAll()
        {
            return helper.MapErrCode(Proxy.callalioFinalizeAll());
        }

        /// <summary>
        /// NetInfo goes by ref, so the caller's structure is sent and any change the native side
        /// makes is copied back into it.
        /// </summary>
        public static CALLALIO_ERROR SetNetwork(int Handle,
            ref NETINFO NetInfo)
        {
            return helper.MapErrCode(Proxy.callalioSetNetwork(
                Handle,
                ref NetInfo));
        }

        public static CALLALIO_ERROR GetNetworkSetting(int Handle,
            out NETINFO NetInfo)
        {
            // The zeroed struct only satisfies the out rule; the native call below assigns NetInfo
            // again, so read it only after checking the returned code. The same pattern appears in
            // GetCameraInfo, GetMemorySetting, GetVideoCodecInfo and GetAudioCodecInfo.
            NetInfo = new NETINFO();
            return helper.MapErrCode(Proxy.callalioGetNetworkSetting(
                Handle,
                out NetInfo));
        }

        public static CALLALIO_ERROR SetJPEGInterval(int Handle,
            uint Interval)
        {
            return helper.MapErrCode(Proxy.callalioSetJPEGInterval(
                Handle,
                Interval));
        }

        public static CALLALIO_ERROR SetVideoCodec(int Handle,
            VIDEOCODEC VideoCodec)
        {
            return helper.MapErrCode(Proxy.callalioSetVideoCodec(
                Handle,
                VideoCodec));
        }

        public static CALLALIO_ERROR GetCameraInfo(int Handle,
            out CAMINFO CamInfo)
        {
            CamInfo = new CAMINFO();
            return helper.MapErrCode(Proxy.callalioGetCameraInfo(
                Handle,
                out CamInfo));
        }

        /// <summary>
        /// Every ref argument is forwarded by ref, so the strings and the Buf pointer as left by
        /// the native side come back to the caller.
        /// </summary>
        public static CALLALIO_ERROR SendCGICommand(int Handle,
            ref String Method,
            ref String Cgi,
            ref String pQuery,
            ref IntPtr Buf,
            uint BufLen,
            out uint WrittenLen)
        {
            return helper.MapErrCode(Proxy.callalioSendCGICommand(
                Handle,
                ref Method,
                ref Cgi,
                ref pQuery,
                ref Buf,
                BufLen,
                out WrittenLen));
        }

        /// <summary>
        /// Codec goes by ref; GetMemorySetting reads the same pair of values back.
        /// </summary>
        public static CALLALIO_ERROR SetMemory(int Handle,
            ref CODECINFO Codec,
            uint FrameRate)
        {
            return helper.MapErrCode(Proxy.callalioSetMemory(
                Handle,
                ref Codec,
                FrameRate));
        }

        public static CALLALIO_ERROR GetMemorySetting(int Handle,
            out CODECINFO Codec,
            out uint FrameRate)
        {
            Codec = new CODECINFO();
            return helper.MapErrCode(Proxy.callalioGetMemorySetting(
                Handle,
                out Codec,
                out FrameRate));
        }

        /// <summary>
        /// Buf must address at least BufLen bytes that stay valid and unmoved until this returns; a
        /// managed array needs pinning, for example with GCHandle or fixed, before its address is
        /// passed.
        /// </summary>
        public static CALLALIO_ERROR WriteVideoStream(int Handle,
            IntPtr Buf,
            uint BufLen,
            out int WrittenLen)
        {
            return helper.MapErrCode(Proxy.callalioWriteVideoStream(
                Handle,
                Buf,
                BufLen,
                out WrittenLen));
        }

        /// <summary>
        /// Same buffer contract as WriteVideoStream.
        /// </summary>
        public static CALLALIO_ERROR WriteAudioStream(int Handle,
            IntPtr Buf,
            uint BufLen,
            out int WrittenLen)
        {
            return helper.MapErrCode(Proxy.callalioWriteAudioStream(
                Handle,
                Buf,
                BufLen,
                out WrittenLen));
        }

        public static CALLALIO_ERROR SetFrameRate(int Handle,
            uint FrameRate)
        {
            return helper.MapErrCode(Proxy.callalioSetFrameRate(
                Handle,
                FrameRate));
        }

        public static CALLALIO_ERROR ResetAudioMemory(int Handle)
        {
            return helper.MapErrCode(Proxy.callalioResetAudioMemory(Handle));
        }

        public static CALLALIO_ERROR SetStreamProtocol(int Handle, PROTOCOLTYPE Type)
        {
            return helper.MapErrCode(Proxy.callalioSetStreamProtocol(
                Handle,
                Type));
        }
        /// <summary>
        /// The bool crosses as a 4-byte BOOL in both this setter and GetUDPMulticastMode.
        /// </summary>
        public static CALLALIO_ERROR SetUDPMulticastMode(int Handle, bool UDPMulticastMode)
        {
            return helper.MapErrCode(Proxy.callalioSetUDPMulticastMode(
                Handle,
               UDPMulticastMode));
        }
        /// <summary>
        /// UDPMulticastMode is assigned by the native call; nothing pre-sets it here.
        /// </summary>
        public static CALLALIO_ERROR GetUDPMulticastMode(int Handle, out bool UDPMulticastMode)
        {
            return helper.MapErrCode(Proxy.callalioGetUDPMulticastMode(
                 Handle,
                out UDPMulticastMode));
        }

        public static CALLALIO_ERROR SetVideoInstance(int Handle, VIDEO_INSTANCE Instance)
        {
            return helper.MapErrCode(Proxy.callalioSetVideoInstance(
                Handle,
                Instance));
        }

        /// <summary>
        /// Function must be an unmanaged pointer, for example from
        /// Marshal.GetFunctionPointerForDelegate; the delegate behind it has to stay referenced
        /// from managed code for as long as the native library may call it, because the garbage
        /// collector does not see the native copy.
        /// </summary>
        public static CALLALIO_ERROR SetCallBack(int Handle, CALLBACKTYPE Type, IntPtr Function, UInt32 Param)
        {
            return helper.MapErrCode(Proxy.callalioSetCallBack(Handle, Type, Function, Param));
        }

        /// <summary>
        /// None of these delegates carries UnmanagedFunctionPointer, so a pointer made from one
        /// uses the platform default convention, Winapi; the ref parameters arrive as pointers to
        /// native structures.
        /// </summary>
        public delegate void CallBackFuncV(ref VIDEOINFO videoinfo, UInt32 param);
        public delegate void CallBackFuncA(ref AUDIOINFO audioinfo, UInt32 param);
        public delegate void CallBackFuncAV(ref VIDEOINFO videoinfo, ref AUDIOINFO audioinfo, UInt32 param);
        public delegate void CallbackFuncUserData(ref USERDATA userData, UInt32 param);
        /// <summary>
        /// bHandled is marshaled as a single byte because of MarshalAs I1, unlike the 4-byte BOOLs
        /// elsewhere, and being ref, a value the managed callback sets is written back to the
        /// native caller.
        /// </summary>
        public delegate void CallBackFuncScreenData(IntPtr hWnd, UInt32 Msg, UInt32 wParam, Int32 lParam, [MarshalAs(UnmanagedType.I1)]ref Boolean bHandled, UInt32 Param);
        public delegate void CallBackFuncMouseData(ref MOUSEINFO mouseInfo, UInt32 param);





        public static CALLALIO_ERROR SetRawDataType(int Handle, RAWDATATYPE Type)
        {
            return helper.MapErrCode(Proxy.callalioSetRawDataType(
                Handle,
                Type));
        }

        public static CALLALIO_ERROR SetVideoDecodeOpt(int Handle, VIDEODECODEOPT Option)
        {
            return helper.MapErrCode(Proxy.callalioSetVideoDecodeOpt(
                Handle,
                Option));
        }

        /// <summary>
        /// Forwards a window handle, message number and Param unchanged; the four other SetMessage
        /// methods follow the same shape.
        /// </summary>
        public static CALLALIO_ERROR SetMessageDecodeFinish(int Handle,
            IntPtr HandleWnd,
            UInt32 Msg,
            UInt32 Param)
        {
            return helper.MapErrCode(Proxy.callalioSetMessageDecodeFinish(
                Handle,
                HandleWnd,
                Msg,
                Param));
        }

        public static CALLALIO_ERROR SetMessageSplitFinish(int Handle,
            IntPtr HandleWnd,
            UInt32 Msg,
            UInt32 Param)
        {
            return helper.MapErrCode(Proxy.callalioSetMessageSplitFinish(
                Handle,
                HandleWnd,
                Msg,
                Param));
        }

        public static CALLALIO_ERROR SetMessageEnd(int Handle,
            IntPtr HandleWnd,
            UInt32 Msg,
            UInt32 Param)
        {
            return helper.MapErrCode(Proxy.callalioSetMessageEnd(
                Handle,
                HandleWnd,
                Msg,
                Param));
        }

        /// <summary>
        /// Each of the six Enable methods forwards one Boolean, marshaled as a 4-byte BOOL.
        /// </summary>
        public static CALLALIO_ERROR EnableVideoStream(int Handle, Boolean Enable)
        {
            return helper.MapErrCode(Proxy.callalioEnableVideoStream(
                Handle,
                Enable));
        }

        public static CALLALIO_ERROR EnableAudioStream(int Handle, Boolean Enable)
        {
            return helper.MapErrCode(Proxy.callalioEnableAudioStream(
                Handle,
                Enable));
        }

        public static CALLALIO_ERROR EnableVideoDecode(int Handle, Boolean Enable)
        {
            return helper.MapErrCode(Proxy.callalioEnableVideoDecode(
                Handle,
                Enable));
        }

        public static CALLALIO_ERROR EnableAudioDecode(int Handle, Boolean Enable)
        {
            return helper.MapErrCode(Proxy.callalioEnableAudioDecode(
                Handle,
                Enable));
        }

        public static CALLALIO_ERROR EnableVideoPlay(int Handle, Boolean Enable)
        {
            return helper.MapErrCode(Proxy.callalioEnableVideoPlay(
                Handle,
                Enable));
        }

        public static CALLALIO_ERROR EnableAudioPlay(int Handle, Boolean Enable)
        {
            return helper.MapErrCode(Proxy.callalioEnableAudioPlay(
                Handle,
                Enable));
        }

        public static CALLALIO_ERROR SetMessageChangeImageSize(int Handle,
            IntPtr HandleWnd,
            UInt32 Msg,
            UInt32 Param)
        {
            return helper.MapErrCode(Proxy.callalioSetMessageChangeImageSize(
                Handle,
                HandleWnd,
                Msg,
                Param));
        }

        public static CALLALIO_ERROR SetMessageStartRender(int Handle,
            IntPtr HandleWnd,
            UInt32 Msg,
            UInt32 Param)
        {
            return helper.MapErrCode(Proxy.callalioSetMessageStartRender(
                Handle,
                HandleWnd,
                Msg,
                Param));
        }

        /// <summary>
        /// Start and Stop act on the handle alone; nothing here checks that the setters above were
        /// called first.
        /// </summary>
        public static CALLALIO_ERROR Start(int Handle)
        {
            return helper.MapErrCode(Proxy.callalioStart(Handle));
        }

        public static CALLALIO_ERROR Stop(int Handle)
        {
            return helper.MapErrCode(Proxy.callalioStop(Handle));
        }

        public static CALLALIO_ERROR SetPause(int Handle, PAUSETYPE Type)
        {
            return helper.MapErrCode(Proxy.callalioSetPause(
                Handle,
                Type));
        }

        public static CALLALIO_ERROR StepFrame(int Handle)
        {
            return helper.MapErrCode(Proxy.callalioStepFrame(Handle));
        }

        public static CALLALIO_ERROR GetVideoCodecInfo(int Handle,
            out VIDEOCODECINFO VideoCodecInfo)
        {
            VideoCodecInfo = new VIDEOCODECINFO();
            return helper.MapErrCode(Proxy.callalioGetVideoCodecInfo(
                Handle,
                out VideoCodecInfo));
        }

        public static CALLALIO_ERROR GetAudioCodecInfo(int Handle,
            out AUDIOCODECINFO AudioCodecInfo)
        {
            AudioCodecInfo = new AUDIOCODECINFO();
            return helper.MapErrCode(Proxy.callalioGetAudioCodecInfo(
                Handle,
                out AudioCodecInfo));
        }

        /// <summary>
        /// VideoInfo is ref, so whatever fields the caller fills are sent in and native updates
        /// come back; WrittenLen is output only. The three methods after this follow the same
        /// pattern, the AUDIOINFO ones sending the caller's pBuf and BufLen to the native side.
        /// </summary>
        public static CALLALIO_ERROR GetCurrentDecVideo(int Handle,
            ref VIDEOINFO VideoInfo,
            out UInt32 WrittenLen)
        {
            return helper.MapErrCode(Proxy.callalioGetCurrentDecVideo(
                Handle,
                ref VideoInfo,
                out WrittenLen));
        }

        public static CALLALIO_ERROR GetCurrentRawVideo(int Handle,
            ref VIDEOINFO VideoInfo,
            out UInt32 WrittenLen)
        {
            return helper.MapErrCode(Proxy.callalioGetCurrentRawVideo(
                Handle,
                ref VideoInfo,
                out WrittenLen));
        }

        public static CALLALIO_ERROR GetCurrentDecAudio(int Handle,
            ref AUDIOINFO AudioInfo,
            out UInt32 WrittenLen)
        {
            return helper.MapErrCode(Proxy.callalioGetCurrentDecAudio(
                Handle,
                ref AudioInfo,
                out WrittenLen));
        }

        public static CALLALIO_ERROR GetCurrentRawAudio(int Handle,
            ref AUDIOINFO AudioInfo,
            out UInt32 WrittenLen)
        {
            return helper.MapErrCode(Proxy.callalioGetCurrentRawAudio(
                Handle,
                ref AudioInfo,
                out WrittenLen));
        }

        public static CALLALIO_ERROR GetCurrentFrameNum(int Handle,
            out UInt32 FrameNum)
        {
            return helper.MapErrCode(Proxy.callalioGetCurrentFrameNum(
                Handle,
                out FrameNum));
        }

        /// <summary>
        /// OutBuf receives a plain int from the native side.
        /// </summary>
        public static CALLALIO_ERROR GetDrawFrame(int Handle, out int OutBuf)
        {
            return helper.MapErrCode(Proxy.callalioGetDrawFrame(
                Handle,
                out OutBuf));
        }

        /// <summary>
        /// Position and size are signed ints passed without any range check.
        /// </summary>
        public static CALLALIO_ERROR CreateScreen(int Handle,
            IntPtr ParentHandleWnd,
            int X,
            int Y,
            int W,
            int H)
        {
            return helper.MapErrCode(Proxy.callalioCreateScreen(
                Handle,
                ParentHandleWnd,
                X,
                Y,
                W,
                H));
        }

        /// <summary>
        /// Forwards the same geometry as CreateScreen plus an insert-after window and Flags, all
        /// unchanged.
        /// </summary>
        public static CALLALIO_ERROR SetScreenPos(int Handle,
            IntPtr HandleWndInsertAfter,
            int X,
            int Y,
            int W,
            int H,
            UInt32 Flags)
        {
            return helper.MapErrCode(Proxy.callalioSetScreenPos(
                Handle,
                HandleWndInsertAfter,
                X,
                Y,
                W,
                H,
                Flags));
        }

        /// <summary>
        /// HandleWnd is an IntPtr, so its width follows the process bitness.
        /// </summary>
        public static CALLALIO_ERROR GetScreenHandle(int Handle,
            out IntPtr HandleWnd)
        {
            return helper.MapErrCode(Proxy.callalioGetScreenHandle(
                Handle,
                out HandleWnd));
        }

        public static CALLALIO_ERROR SetRenderingType(int Handle,
            RENDERINGTYPE Type)
        {
            return helper.MapErrCode(Proxy.callalioSetRenderingType(
                Handle,
                Type));
        }

        public static CALLALIO_ERROR SetSuperImpose(int Handle,
            ref IMPOSEINFO Info)
        {
            return helper.MapErrCode(Proxy.callalioSetSuperImpose(
                Handle,
                ref Info));
        }

        public static CALLALIO_ERROR SetMouseDrawType(int Handle,
            DRAWTYPE Type)
        {
            return helper.MapErrCode(Proxy.callalioSetMouseDrawType(
                Handle,
                Type));
        }

        public static CALLALIO_ERROR GetMouseDrawType(int Handle,
            out DRAWTYPE Type)
        {
            // DT_UNKNOWN is only a placeholder for the out rule; the native call overwrites Type.
            Type = DRAWTYPE.DT_UNKNOWN;
            return helper.MapErrCode(Proxy.callalioGetMouseDrawType(
                Handle,
                out Type));
        }

        /// <summary>
        /// rect is output only, so any Rect value the caller holds is not sent; it is replaced by
        /// the native result.
        /// </summary>
        public static CALLALIO_ERROR SetDrawObject(int Handle,
            DRAWTYPE type, out Rect rect)
        {
            return helper.MapErrCode(Proxy.callalioSetDrawObject(
                Handle,
                type, out rect));
        }

        /// <summary>
        /// No clamping: any UInt16 from 0 to 65535 is forwarded as is.
        /// </summary>
        public static CALLALIO_ERROR SetAudioVolume(int Handle,
            UInt16 Volume)
        {
            return helper.MapErrCode(Proxy.callalioSetAudioVolume(
                Handle,
                Volume));
        }

        public static CALLALIO_ERROR GetAudioVolume(int Handle,
            out UInt16 Volume)
        {
            return helper.MapErrCode(Proxy.callalioGetAudioVolume(
                Handle,
                out Volume));
        }

        public static CALLALIO_ERROR SetAudioMute(int Handle,
            Boolean Mute)
        {
            return helper.MapErrCode(Proxy.callalioSetAudioMute(
                Handle,
                Mute));
        }

        /// <summary>
        /// Mute and the audio-device flag below come back as 4-byte BOOLs.
        /// </summary>
        public static CALLALIO_ERROR GetAudioMute(int Handle,
            out Boolean Mute)
        {
            return helper.MapErrCode(Proxy.callalioGetAudioMute(
                Handle,
                out Mute));
        }

        /// <summary>
        /// pEnable is filled by the native check and marshaled as a 4-byte BOOL.
        /// </summary>
        public static CALLALIO_ERROR CheckAudioDevice(int Handle,
            out Boolean pEnable)
        {
            return helper.MapErrCode(Proxy.callalioCheckAudioDevice(
                Handle,
                out pEnable));
        }


    }
}
