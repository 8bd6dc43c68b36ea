' Declares the managed side of a native video streaming library. It holds error and setting
' constants, enums, interop structures, callback delegate types and DllImport entry points into
' KMpeg4.dll, and adds no logic beyond how values are marshaled. KOpenInterface returns an IntPtr
' handle, and every other import except KGetVersion takes that handle as h, so per-connection
' state lives on the native side and is keyed by that handle. Settings go in as ByRef structures
' and plain values. Results come back through ByRef parameters, StringBuilder buffers and Byte
' status results, and the SDK10000_ERROR constants name those status values. Native code reads
' these structures and enum values directly, so field order, field sizes and numeric values must
' stay exactly as declared.
Imports System.Runtime.InteropServices
Imports System.Text


''' <summary>
''' Every method is Shared and every other member is a constant or nested type, so nothing here
''' needs an instance of the class.
''' </summary>
Public Class SDK10000API

#Region "Const Defines"
''' <summary>
''' Error codes are Byte values that match the Byte results of imports such as KConnect and
''' KStartStreaming, with 0 meaning no error. The numbering has gaps (5 to 10 and 15 to 21), so the
''' values must stay exactly as listed and must not be renumbered into a dense sequence.
''' </summary>
Public Const SDK10000_ERROR_NO_ERROR As Byte = 0
Public Const SDK10000_ERROR_AVC_ADAPTOR_ATTACHED_ALREADY As Byte = 1
Public Const SDK10000_ERROR_CODEC_ADAPTOR_ATTACHED_ALREADY As Byte = 2
Public Const SDK10000_ERROR_FILE_ADAPTOR_ATTACHED_ALREADY As Byte = 3
Public Const SDK10000_ERROR_DRAWER_ADAPTOR_ATTACHED_ALREADY As Byte = 4
Public Const SDK10000_ERROR_CAN_NOT_LOAD_AVC_ADAPTOR As Byte = 11
Public Const SDK10000_ERROR_CAN_NOT_LOAD_CODEC_ADAPTOR As Byte = 12
Public Const SDK10000_ERROR_CAN_NOT_LOAD_FILE_ADAPTOR As Byte = 13
Public Const SDK10000_ERROR_CAN_NOT_LOAD_DRAWER_ADAPTOR As Byte = 14
Public Const SDK10000_ERROR_BAD_URL_COMMAND As Byte = 22
Public Const SDK10000_ERROR_BAD_IP_OR_PORT As Byte = 23
Public Const SDK10000_ERROR_BAD_PARAMETER As Byte = 24

Public Const SDK10000_ERROR_NO_CONNECTION As Byte = 25
Public Const SDK10000_ERROR_TCP10_NOT_SUPPORTED_SOUND_DEVICE As Byte = 26

Public Const SDK10000_ERROR_AUDIO_TOKEN_WAS_TAKEN As Byte = 27
Public Const SDK10000_ERROR_HAVE_NO_AUDIO_TOKEN As Byte = 28
Public Const SDK10000_ERROR_FAIL_TO_INIT_AUDIO_CAPTURE_DEVICE As Byte = 29
Public Const SDK10000_ERROR_CREATE_FILE_FAIL As Byte = 30
Public Const SDK10000_ERROR_CONNECT_FAIL As Byte = 31
Public Const SDK10000_ERROR_START_STREAMING_FAIL As Byte = 32

Public Const DI_DEFAULT_IS_LOW As Byte = 0
Public Const DI_DEFAULT_IS_HIGH As Byte = 3

''' <summary>
''' The DO values act as bit flags. DO_OUTPUT_BOTH is 3, which equals DO_OUTPUT_1 Or DO_OUTPUT_2 (1
''' Or 2), and DO_OUTPUT_CLEAN is 0, with no bit set.
''' </summary>
Public Const DO_OUTPUT_1 As Byte = 1
Public Const DO_OUTPUT_2 As Byte = 2
Public Const DO_OUTPUT_BOTH As Byte = 3
Public Const DO_OUTPUT_CLEAN As Byte = 0

''' <summary>
''' In bit terms N81 is 0 and O81 sets the 8 bit. E81 is 24, which is that same 8 bit plus 16, so
''' these are bit patterns and must keep their exact values.
''' </summary>
Public Const RS232_SET_N81 As Byte = 0
Public Const RS232_SET_O81 As Byte = 8
Public Const RS232_SET_E81 As Byte = 24

''' <summary>
''' Values 0 to 6 form one flat list in which NTSC and PAL entries interleave. XNTSC176x120 is 6
''' even though it is declared after the PAL entries, so position in the source does not give the
''' value.
''' </summary>
Public Const XNTSC720x480 As Byte = 0
Public Const XNTSC352x240 As Byte = 1
Public Const XNTSC160x112 As Byte = 2

Public Const XPAL720x576 As Byte = 3
Public Const XPAL352x288 As Byte = 4
Public Const XPAL176x144 As Byte = 5
Public Const XNTSC176x120 As Byte = 6


''' <summary>
''' From here the upper two bits of the byte select a group and the low bits give an index.
''' XNTSC640x480 is 64, the same as (1 &lt;&lt; 6) Or 0. XNTSC1280x720 is 64 Or 1 = 65, XNTSC160x120
''' is 64 Or 7 = 71, and XPAL640x480 is (3 &lt;&lt; 6) Or 0 = 192. New values must stay below 256
''' because these are Byte constants, and 4 &lt;&lt; 6 = 256 would not fit.
''' </summary>
Public Const XNTSC640x480 As Byte = 64
Public Const XPAL640x480 As Byte = (3 << 6) Or 0
Public Const XNTSC1280x720 As Byte = (1 << 6) Or 1
Public Const XNTSC1280x960 As Byte = (1 << 6) Or 2

Public Const XNTSC1280x1024 As Byte = (1 << 6) Or 3

Public Const XNTSC1600x1200 As Byte = (1 << 6) Or 4
Public Const XNTSC1920x1080 As Byte = (1 << 6) Or 5

Public Const XNTSC320x240 As Byte = (1 << 6) Or 6
Public Const XNTSC160x120 As Byte = (1 << 6) Or 7

''' <summary>
''' Sizes the per-region arrays of MEDIA_MOTION_INFO_EX. It gives MD_REGION_SIZE entries for the
''' sensitivity, time, threshold and enable arrays, and MD_REGION_SIZE * 4 = 16 entries for dwRange.
''' Changing it changes the size of the structure that native code reads.
''' </summary>
Public Const MD_REGION_SIZE As Byte = 4

#End Region

#Region "Enum Types"
''' <summary>
''' Enum members without explicit values count from 0 in declaration order, so XVIDCODEC is 0 and
''' IH264CODEC is 5. Inserting or reordering members shifts every value after the change, and the
''' same rule holds for every enum below.
''' </summary>
Enum CODEC_TYPES
   XVIDCODEC
   WISCODEC
   P51CODEC
   IPPCODEC
   MJPEGCODEC
   IH264CODEC
End Enum

''' <summary>
''' Passed directly to KSetFileWriterType, so native code receives FRAW as 0, FAVI as 1 and FRAW2 as
''' 2.
''' </summary>
Enum FILE_WRITER_TYPES
   FRAW
   FAVI
   FRAW2
End Enum


''' <summary>
''' Used by KSetDrawerType and also as the first field of MEDIA_RENDER_INFO, where it is marshaled
''' as a 4-byte integer. DGDI is 0 and DXDRAW is 1.
''' </summary>
Enum DRAWER_TYPES
   DGDI
   DXDRAW
End Enum

Enum SERVER_DEVICE_TYPE
   Type_None
   Type_StandAlong
   Type_RackMount
   Type_Blade
End Enum

''' <summary>
''' Passed to KSetTargetDeviceType. Members count up from the explicit 0, so _AUTO_DETECT is 3.
''' </summary>
Public Enum DeviceType
   _SINGLE_CHANNEL_VIDEO_SERVER = 0
   _ACD2000Q_VIDEO_SERVER
   _SED2300Q_VIDEO_SERVER
   _AUTO_DETECT
End Enum


''' <summary>
''' Stored as an Integer in MEDIA_CONNECTION_CONFIG.ContactType. Implicit values continue from the
''' previous member, so CONTACT_TYPE_HTTP_AUDIO_TRANSFER is 20, and the member after the explicit
''' 100 is 101. The jumps to 60, 100, 110, 120 and 9999 are fixed. A member inserted before
''' CONTACT_TYPE_HTTP_AUDIO_TRANSFER would shift every implicit value up to that point.
''' </summary>
Public Enum CONTACT_TYPE
   CONTACT_TYPE_UNUSE = 0
   CONTACT_TYPE_UNICAST_WOC_PREVIEW
   CONTACT_TYPE_MULTICAST_WOC_PREVIEW
   CONTACT_TYPE_RTSP_PREVIEW
   CONTACT_TYPE_CONTROL_ONLY
   CONTACT_TYPE_UNICAST_PREVIEW
   CONTACT_TYPE_MULTICAST_PREVIEW
   CONTACT_TYPE_PLAYBACK
   CONTACT_TYPE_CARD_PREVIEW
   CONTACT_TYPE_MULTIPLE_PLAYBACK
   CONTACT_TYPE_HTTP_RTSP_WOC_PREVIEW
   CONTACT_TYPE_HTTP_RTSP_PREVIEW
   CONTACT_TYPE_HTTP
   CONTACT_TYPE_RTSP_RTPUDP_PREVIEW
   CONTACT_TYPE_RTSP_RTPUDP_WOC_PREVIEW
   CONTACT_TYPE_HTTP_WOC_PREVIEW
   CONTACT_TYPE_HTTP_PREVIEW
   CONTACT_TYPE_HTTP_CONTROL_ONLY
   CONTACT_TYPE_HTTP_MESSAGE
   CONTACT_TYPE_HTTP_REMOTE_PLAYBACK
   CONTACT_TYPE_HTTP_AUDIO_TRANSFER
   CONTACT_TYPE_PLAYBACK_AVI = 60
   CONTACT_TYPE_RTSP_RTPUDP_AXIS_PREVIEW = 100
   CONTACT_TYPE_HTTP_RTSP_RTP_AXIS_PREVIEW
   CONTACT_TYPE_RTSP_RTPUDP_VIVOTEK_PREVIEW = 110
   CONTACT_TYPE_RTSP_RTPUDP_SONY_PREVIEW = 120
   CONTACT_TYPE_MAX = 9999
End Enum


''' <summary>
''' Members run from 0 for 1200 bps to 8 for 230400 bps. The stored value is the index, not the
''' rate.
''' </summary>
Enum RS232_BAUD_RATE
   BAUD_RATE_1200BPS
   BAUD_RATE_2400BPS
   BAUD_RATE_4800BPS
   BAUD_RATE_9600BPS
   BAUD_RATE_19200BPS
   BAUD_RATE_38400BPS
   BAUD_RATE_57600BPS
   BAUD_RATE_115200BPS
   BAUD_RATE_230400BPS
End Enum

''' <summary>
''' Passed to KSetPlayRate. RATE_0_5 is 0 and RATE_8_0 is 4, so the value is an index rather than a
''' speed multiplier.
''' </summary>
Enum PLAY_RATES
   RATE_0_5
   RATE_1_0
   RATE_2_0
   RATE_4_0
   RATE_8_0
End Enum

''' <summary>
''' Values are indices from 0 to 12, with BITRATE_28K as 0 and BITRATE_3000K as 12.
''' </summary>
Enum BITRATE_TYPES
   BITRATE_28K
   BITRATE_56K
   BITRATE_128K
   BITRATE_256K
   BITRATE_384K
   BITRATE_500K
   BITRATE_750K
   BITRATE_1000K
   BITRATE_1200K
   BITRATE_1500K
   BITRATE_2000K
   BITRATE_2500K
   BITRATE_3000K
End Enum

Public Enum PTZ_RESEST_OPERATION
   PTZ_PRESET_SET = 0   ' Preset setting. 
   PTZ_PRESET_GOTO      ' Preset moving.
End Enum

Public Enum PTZ_OSD_OPERATION
   PTZ_OSD_ON = 0 ' Turn on the PTZ OSD.
   PTZ_OSD_OFF    ' Turn off the PTZ OSD.
   PTZ_OSD_UP    ' When OSD on, point up the arrow key, use this to select the item.
   PTZ_OSD_DOWN    ' When OSD on, point down the arrow key, use this to select the item.
   PTZ_OSD_LEFT    ' When OSD on, point left the arrow key, use this to select the item.
   PTZ_OSD_RIGHT    ' When OSD on, point right the arrow key, use this to select the item.
   PTZ_OSD_ENTER    ' When OSD on, point the enter key,  use this to enter the menu.
   PTZ_OSD_LEAVE    ' When OSD on, point the BS key, use this to leave the menu.
   PTZ_OSD_STOP
End Enum

Public Enum PTZ_DN_OPERATION
   PTZ_DN_ON = 0 ' D/N on to select the day mode.
   PTZ_DN_OFF    ' D/N on to select the night mode.
   PTZ_DN_AUTO_ON   ' D/N on to select the auto mode.
   PTZ_DN_AUTO_OFF   ' Change the dn auto mode to the original mode( day or night ).
End Enum

Public Enum PTZ_ZOOM_OPERATION
   PTZ_ZOOM_IN = 0 ' Enalrge the image.
   PTZ_ZOOM_OUT  ' Shorten the image.
   PTZ_ZOOM_STOP  ' Stop zoom operation.
End Enum

Public Enum PTZ_FOCUS_OPERATION
   PTZ_FOCUS_IN = 0 ' Focus neaer.
   PTZ_FOCUS_OUT   ' Focuse far.
   PTZ_FOCUS_STOP  ' Stop focus operation.
End Enum

Public Enum PTZ_IRIS_OPERATION
   PTZ_IRIS_OPEN = 0 ' Iris open.
   PTZ_IRIS_CLOSE  ' Iris close.
   PTZ_IRIS_STOP  ' Stop iris operation.
   PTZ_IRIS_AUTO
End Enum

Public Enum PTZ_BLC_OPERATION
   PTZ_BLC_ON = 0 ' Backlight on.
   PTZ_BLC_OFF    ' Backlight off.
End Enum

''' <summary>
''' PTZ_MOVE_STOP follows the eight direction members, so its value is 8.
''' </summary>
Public Enum PTZ_MOVE_OPERATION
   PTZ_MOVE_UP = 0
   PTZ_MOVE_DOWN
   PTZ_MOVE_LEFT
   PTZ_MOVE_RIGHT
   PTZ_MOVE_UP_LEFT
   PTZ_MOVE_UP_RIGHT
   PTZ_MOVE_DOWN_LEFT
   PTZ_MOVE_DOWN_RIGHT

   PTZ_MOVE_STOP
End Enum

#End Region


#Region "Structures"
''' <summary>
''' Structures here use the default sequential layout, so field order and field types set the byte
''' layout that native code reads. This one is eight 4-byte unsigned fields, 32 bytes in all,
''' exchanged through KGetVideoConfig and KSetVideoConfig.
''' </summary>
<Serializable()> _
Public Structure MEDIA_VIDEO_CONFIG
   Public dwTvStander As UInteger
   Public dwVideoResolution As UInteger
   Public dwBitsRate As UInteger
   Public dwVideoBrightness As UInteger
   Public dwVideoContrast As UInteger
   Public dwVideoSaturation As UInteger
   Public dwVideoHue As UInteger
   Public dwFps As UInteger
End Structure

<Serializable()> _
Public Structure NOTIFY_IMAGE_REFRESH
   Public ImageRefreshEvent As IntPtr
   Public pImage As Object
   Public nFillLength As Integer
End Structure

<Serializable()> _
Public Structure NOTIFY_RAWDATA_REFRESH
   Public RawDataRefreshEvent As IntPtr
   Public pBuffer As Object
   Public nFillLength As Integer
End Structure

<Serializable()> _
Public Structure NOTIFY_RS232DATA_REFRESH
   Public RS232DataRefreshEvent As IntPtr
   Public pBuffer As Object
   Public nFillLength As Integer
End Structure

''' <summary>
''' Passed ByRef to KSetEvent_VideoStatus and carries two IntPtr handles, one for video loss and one
''' for video recovery.
''' </summary>
<Serializable()> _
Public Structure NOTIFY_VIDEO_STATUS
   Public VideoLossEvent As IntPtr
   Public VideoRecoveryEvent As IntPtr
End Structure

<Serializable()> _
Public Structure NOTIFY_NETWORK_LOSS
   Public NetworkLossEvent As IntPtr
End Structure

<Serializable()> _
Public Structure NOTIFY_MOTION_DETECTION
   Public MotionDetectionEvent As IntPtr
   Public MotionDetection As Byte
End Structure

<Serializable()> _
Public Structure NOTIFY_DI
   Public DIEvent As IntPtr
   Public DI As Byte
End Structure

<Serializable()> _
Public Structure NOTIFY_TIMECODE
   Public TimeCodeEvent As IntPtr
   Public dwTimeCode As UInteger
End Structure

<Serializable()> _
Public Structure NOTIFY_RESOLUTION_CHANGE
   Public ResolutionChangeEvent As IntPtr
   Public nResolution As Integer
End Structure

<Serializable()> _
Public Structure NOTIFY_AFTER_RENDER
   Public AfterRenderEvent As IntPtr
End Structure

''' <summary>
''' Exchanged with KSetMotionInfo and KGetMotionInfo. ByValArray embeds exactly 12 and 3 elements
''' inline, so the arrays should be allocated at those lengths before the structure is passed. The
''' total is 2 + 12 + 3 = 17 unsigned integers, or 68 bytes.
''' </summary>
<Serializable()> _
Public Structure MEDIA_MOTION_INFO
   Public dwEnable As UInteger
   Public dwRangeCount As UInteger
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> _
Public dwRange() As UInteger
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> _
Public dwSensitive() As UInteger
End Structure


<Serializable()> _
Public Structure MEDIA_MOTION_INFO_EX
   Public dwEnable As UInteger
   Public dwRangeCount As UInteger
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=MD_REGION_SIZE * 4)> _
Public dwRange(,) As UInteger
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=MD_REGION_SIZE)> _
Public dwSensitive() As UInteger
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=MD_REGION_SIZE)> _
Public dwTime() As UInteger
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=MD_REGION_SIZE)> _
Public dwThreshold() As UInteger
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=MD_REGION_SIZE)> _
Public bEnable() As UInteger
End Structure

' RECT strcture
<Serializable()> _
Public Structure RECT
   ''' <summary>
   ''' Four signed 4-byte edges in the order left, top, right, bottom, embedded by value in
   ''' MEDIA_RENDER_INFO.
   ''' </summary>
   Public left As Integer
   Public top As Integer
   Public right As Integer
   Public bottom As Integer
End Structure

''' <summary>
''' Passed ByRef to KSetMediaConfig and KSetMultipleMediaConfig. ContactType takes 4 bytes and is
''' followed by four single bytes, then by inline byte arrays of 16, 16, 256, 64 and 64 bytes. Text
''' such as IP addresses, the play file name, the user ID and the password must be copied into byte
''' arrays of exactly those sizes, and nothing longer fits.
''' </summary>
<Serializable()> _
Public Structure MEDIA_CONNECTION_CONFIG
   Public ContactType As Integer
   Public ChannelNumber As Byte
   Public TCPVideoStreamID As Byte
   Public RTPVideoTrackNumber As Byte
   Public RTPAudioTrackNumber As Byte

   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
   Public UniCastIP() As Byte
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
Public MultiCastIP() As Byte
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=256)> _
   Public PlayFileName() As Byte

   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=64)> _
   Public UserID() As Byte
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=64)> _
   Public Password() As Byte


   ''' <summary>
   ''' The eight port fields begin at byte offset 424 (4 + 4 + 16 + 16 + 256 + 64 + 64) and end at
   ''' 455. Together with the reserved fields and the two UShort fields, the structure totals 468
   ''' bytes, and any change above this point moves every later offset.
   ''' </summary>
   Public RegisterPort As UInteger
   Public StreamingPort As UInteger
   Public ControlPort As UInteger
   Public MultiCastPort As UInteger
   Public SearchPortC2S As UInteger
   Public SearchPortS2C As UInteger
   Public HTTPPort As UInteger
   Public RTSPPort As UInteger


   Public Reserved1 As UInteger
   Public Reserved2 As UInteger
   'Add 1.1.0.5  (2007/01/18 --> All Special Build)
   Public ConnectTimeOut As UShort
   ''' <summary>
   ''' The two UShort fields share a single 4-byte slot, at offsets 464 and 466. Widening either one
   ''' would change the end of the structure.
   ''' </summary>
   Public EncryptionType As UShort
End Structure


''' <summary>
''' Passed ByRef to KSetRenderInfo. Because hWnd is an IntPtr, its width and any padding before it
''' depend on the process bitness: it sits at offset 4 in a 32-bit process and at offset 8 in a
''' 64-bit one.
''' </summary>
<Serializable()> _
Public Structure MEDIA_RENDER_INFO
   Public DrawerInterface As DRAWER_TYPES
   Public hWnd As IntPtr
   Public rect As RECT
End Structure

<Serializable()> _
Public Structure MEDIA_COMMAND
   Public dwCommandType As UInteger


   Public pCommand As StringBuilder
   Public nCommandLength As Integer

   Public pResult As StringBuilder
   Public nResultLength As Integer
End Structure

''' <summary>
''' Filled through ByRef by KStopRecord. Default alignment adds padding after btTimeZone and before
''' FileSize, giving offsets tBeginTime 0, tEndTime 4, btTimeZone 8, dwGOP 12, dwFrameCount 16 and
''' FileSize 24, for 32 bytes in all. Moving btTimeZone would change every later offset.
''' </summary>
<Serializable()> _
Public Structure MP4FILE_RECORD_INFO
   Public tBeginTime As UInteger
   Public tEndTime As UInteger
   Public btTimeZone As Byte
   Public dwGOP As UInteger
   Public dwFrameCount As UInteger
   Public FileSize As ULong
End Structure

''' <summary>
''' Eight 4-byte ports in a fixed order. This order differs from the port fields of
''' MEDIA_CONNECTION_CONFIG, so values cannot be copied between the two by position.
''' </summary>
<Serializable()> _
Public Structure MEDIA_PORT_INFO
   Public PORT_HTTP As UInteger
   Public PORT_SearchPortC2S As UInteger
   Public PORT_SearchPortS2C As UInteger

   Public PORT_Register As UInteger
   Public PORT_Control As UInteger
   Public PORT_Streaming As UInteger
   Public PORT_Multicast As UInteger

   Public PORT_RTSP As UInteger
End Structure


''' <summary>
''' Three inline 16-byte arrays fill offsets 0 to 47, which puts dwStreamingPort at 48 and
''' dwControlPort at 52. The user ID, password and server IP are each limited to 16 bytes.
''' </summary>
<Serializable()> _
Public Structure STREAMING_ENGINE_CONFIG
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
   Public szUserID() As Byte
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
    Public szUserPwd() As Byte
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
Public szServerIP() As Byte
   Public dwStreamingPort As UInteger
   Public dwControlPort As UInteger
End Structure


''' <summary>
''' bTransfer is a single byte followed by Integer fields, so three padding bytes place
''' nVideoOutType at offset 4. The six fields total 24 bytes.
''' </summary>
<Serializable()> _
Public Structure VIDEO_TRANSFORM_CONFIG
   Public bTransfer As Byte
   '1. MPEG411, 2. MPEG412, 3. H.263, 4. XVID, 5. P51
   Public nVideoOutType As Integer
   '  256Kbit/s = 0, 512Kbit/s = 1,1M=2,1.5M=3, 2M=4, 2.5M=5, 3M=6, 3.5M=7
   Public nBitRate As Integer
   Public nFpsNum As Integer
   Public bReSize As Integer
   ' 0=720*480, 1=360*240
   Public nResolution As Integer
End Structure


''' <summary>
''' Holds 32 inline Integer status slots, 128 bytes in all.
''' </summary>
<Serializable()> _
Public Structure DI_EX_CALLBACK_DATA
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=32)> _
   Public DIStatus() As Integer
End Structure


''' <summary>
''' Four Integer fields followed by a 32-element inline SByte array, 48 bytes in all.
''' </summary>
<Serializable()> _
 Public Structure CAP_SEARCH_CAPCARD
   Public iCardID As Integer
   Public iPciSlot As Integer
   Public iChannelID As Integer
   Public iInstanceID As Integer
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=32)> _
Public Version() As SByte
End Structure

''' <summary>
''' Offsets are nSourceType 0, szVender 4 to 35, szProtocol 36 to 67, szProtocolFileName 68 to 579
''' and dwAddressID 580, for 584 bytes in all. The text fields must fit in 32, 32 and 512 bytes.
''' </summary>
<Serializable()> _
Public Structure MEDIA_PTZ_PROTOCOL
   Public nSourceType As Integer
   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=32)> _
   Public szVender() As SByte

   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=32)> _
  Public szProtocol() As SByte

   <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=512)> _
Public szProtocolFileName() As SByte
   Public dwAddressID As UInteger
End Structure


#End Region


#Region "Functions"

''' <summary>
''' Callback delegates reach native code as function pointers using the default platform calling
''' convention. A delegate passed to a KSet...Callback import must be kept in a field for as long as
''' native code may call it, because the marshaler does not keep it alive after the setter returns.
''' buf is an unmanaged address, so its bytes are read with Marshal.Copy.
''' </summary>
Public Delegate Sub RAW_DATA_CALLBACK(ByVal UserParam As UInteger, ByVal dwdataType As UInteger, ByVal buf As IntPtr, ByVal len As UInteger)

''' <summary>
''' Every callback setter takes a UserParam next to its delegate, matching the UInteger that comes
''' first in every callback type here.
''' </summary>
Public Delegate Sub IMAGE_CALLBACK(ByVal UserParam As UInteger, ByVal buf As IntPtr, ByVal len As UInteger, ByVal dwWidth As UInteger, ByVal dwHeight As UInteger)

Public Delegate Sub AFTER_RENDER_CALLBACK(ByVal UserParam As UInteger)

Public Delegate Sub FILE_PLAY_COMPLETE_CALLBACK(ByVal UserParam As UInteger)

Public Delegate Sub RESOLUTION_CHANGE_CALLBACK(ByVal UserParam As UInteger, ByVal nResolution As Integer)

Public Delegate Sub TIME_CODE_CALLBACK(ByVal UserParam As UInteger, ByVal TimeCode As UInteger)

Public Delegate Sub VIDEO_LOSS_CALLBACK(ByVal UserParam As UInteger)
Public Delegate Sub VIDEO_RECOVERY_CALLBACK(ByVal UserParam As UInteger)

Public Delegate Sub NETWORK_LOSS_CALLBACK(ByVal UserParam As UInteger)

''' <summary>
''' The three motion callback types differ only in how many byte values they carry (three, two or
''' four), and each has its own setter. A handler must therefore match the setter it is registered
''' with.
''' </summary>
Public Delegate Sub MOTION_DETECTION_CALLBACK(ByVal UserParam As UInteger, ByVal Motion1 As Byte, ByVal Motion2 As Byte, ByVal Motion3 As Byte)

' for multiple function.
Public Delegate Sub MOTION_DETECTION_CALLBACK2(ByVal UserParam As UInteger, ByVal Motion As Byte, ByVal PIR As Byte)

' for One Chip Quad DVR
Public Delegate Sub QUAD_MOTION_DETECTION_CALLBACK(ByVal UserParam As UInteger, ByVal Motion1 As Byte, ByVal Motion2 As Byte, ByVal Motion3 As Byte, ByVal Motion4 As Byte)

Public Delegate Sub DI_CALLBACK(ByVal UserParam As UInteger, ByVal DI1 As Byte, ByVal DI2 As Byte)

''' <summary>
''' With CharSet.Ansi, StringBuilder text is converted to single-byte characters. An output buffer
''' such as VersionInfo must be created with enough capacity before the call, because native code
''' writes into a buffer of that size. Cdecl here and on a few later imports differs from the
''' platform default used by the rest, and a mismatch corrupts the stack in 32-bit processes.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KGetVersion", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
Public Shared Sub KGetVersion(ByVal VersionInfo As StringBuilder)
End Sub

''' <summary>
''' Returns the IntPtr handle that later imports take as h. KCloseInterface is the import that
''' receives it for release.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KOpenInterface")> _
Public Shared Function KOpenInterface() As IntPtr
End Function

''' <summary>
''' The structure goes by reference, so the marshaler builds its native layout for the call,
''' including the fixed inline arrays, and copies it back afterwards.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KSetMediaConfig")> _
Public Shared Function KSetMediaConfig(ByVal h As IntPtr, ByRef MediaConfig As MEDIA_CONNECTION_CONFIG) As Byte
End Function


<DllImport("KMpeg4.dll", EntryPoint:="KSetMultipleMediaConfig")> _
Public Shared Function KSetMultipleMediaConfig(ByVal h As IntPtr, ByRef MediaConfig As MEDIA_CONNECTION_CONFIG) As Byte
End Function

''' <summary>
''' Nth is the same UInteger index that KRemoveMultipleMedia and the KGetNth... imports take.
''' strFileName is converted to ANSI.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KAddMultipleMedia", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
Public Shared Function KAddMultipleMedia(ByVal h As IntPtr, ByVal Nth As UInteger, ByVal strFileName As StringBuilder) As Byte
End Function


<DllImport("KMpeg4.dll", EntryPoint:="KRemoveMultipleMedia")> _
Public Shared Sub KRemoveMultipleMedia(ByVal h As IntPtr, ByVal Nth As UInteger)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KClearAllMultipleMedia")> _
Public Shared Sub KClearAllMultipleMedia(ByVal h As IntPtr)
End Sub


''' <summary>
''' Results come back through ByRef UInteger parameters rather than return values, so callers pass a
''' variable for the call to fill.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KGetNthBeginTimeFromMultipleMedia")> _
Public Shared Sub KGetNthBeginTimeFromMultipleMedia(ByVal h As IntPtr, ByVal Nth As UInteger, ByRef dwBeginTime As UInteger)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KGetNthEndTimeFromMultipleMedia")> _
Public Shared Sub KGetNthEndTimeFromMultipleMedia(ByVal h As IntPtr, ByVal Nth As UInteger, ByRef dwEndTime As UInteger)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KGetTotalIFramesOfMultipleMedia")> _
Public Shared Sub KGetTotalIFramesOfMultipleMedia(ByVal h As IntPtr, ByRef dwIFramesNumber As UInteger)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KGetCurrentReadingFileIDFromMultipleMedia")> _
Public Shared Sub KGetCurrentReadingFileIDFromMultipleMedia(ByVal h As IntPtr, ByRef Nth As UInteger)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KGetCurrentReadingAbsTimeFromMultipleMedia")> _
Public Shared Sub KGetCurrentReadingAbsTimeFromMultipleMedia(ByVal h As IntPtr, ByRef dwABSTime As UInteger)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KGetVideoConfig")> _
Public Shared Function KGetVideoConfig(ByVal h As IntPtr, ByRef MediaConfig As MEDIA_VIDEO_CONFIG) As Byte
End Function

<DllImport("KMpeg4.dll", EntryPoint:="KSetVideoConfig")> _
Public Shared Function KSetVideoConfig(ByVal h As IntPtr, ByRef MediaConfig As MEDIA_VIDEO_CONFIG) As Byte
End Function


''' <summary>
''' Returns a Byte status, as KStartStreaming does. SDK10000_ERROR_CONNECT_FAIL and
''' SDK10000_ERROR_START_STREAMING_FAIL name failure values for these two calls.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KConnect")> _
 Public Shared Function KConnect(ByVal h As IntPtr) As Byte
End Function

<DllImport("KMpeg4.dll", EntryPoint:="KStartStreaming")> _
Public Shared Function KStartStreaming(ByVal h As IntPtr) As Byte
End Function

<DllImport("KMpeg4.dll", EntryPoint:="KStopStreaming")> _
Public Shared Sub KStopStreaming(ByVal h As IntPtr)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KPlay")> _
Public Shared Sub KPlay(ByVal h As IntPtr)
End Sub
<DllImport("KMpeg4.dll", EntryPoint:="KSEStartStreaming")> _
Public Shared Sub KSEStartStreaming(ByVal h As IntPtr)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KPause")> _
Public Shared Sub KPause(ByVal h As IntPtr)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KStop")> _
Public Shared Sub KStop(ByVal h As IntPtr)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KDisconnect")> _
Public Shared Sub KDisconnect(ByVal h As IntPtr)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetRenderInfo")> _
Public Shared Sub KSetRenderInfo(ByVal h As IntPtr, ByRef RenderInfo As MEDIA_RENDER_INFO)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetMotionInfo")> _
Public Shared Sub KSetMotionInfo(ByVal h As IntPtr, ByRef MotionInfo As MEDIA_MOTION_INFO)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KGetMotionInfo")> _
Public Shared Sub KGetMotionInfo(ByVal h As IntPtr, ByRef MotionInfo As MEDIA_MOTION_INFO)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KCloseInterface")> _
Public Shared Sub KCloseInterface(ByVal h As IntPtr)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KSetVolume")> _
Public Shared Sub KSetVolume(ByVal h As IntPtr, ByVal nLeftVolume As Integer, ByVal nRightVolume As Integer)
End Sub

''' <summary>
''' Reads the two channel volumes back through ByRef Integers, the same pair that KSetVolume passes
''' in by value.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KGetVolume")> _
Public Shared Sub KGetVolume(ByVal h As IntPtr, ByRef nLeftVolume As Integer, ByRef nRightVolume As Integer)
End Sub

''' <summary>
''' Flags such as bMute are passed as a Byte rather than a .NET Boolean, so callers pass numeric
''' values. The same applies to every b-prefixed Byte parameter in this file.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KSetMute")> _
Public Shared Sub KSetMute(ByVal h As IntPtr, ByVal bMute As Byte)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KSetDebugMessageLevel")> _
Public Shared Sub KSetDebugMessageLevel(ByVal h As IntPtr, ByVal nDebugLevel As Integer)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KSetDecodeIFrameOnly")> _
Public Shared Sub KSetDecodeIFrameOnly(ByVal h As IntPtr, ByVal bDecodeIOnly As Byte)
End Sub


' Audio Talk Out.
' KGetAudioToken : Audio talk out token registration. If the audio devices is using by other users,
' KGetAudioToken will be returned with an error code SDK10000_ERROR_AUDIO_TOKEN_WAS_TAKEN,
' otherwise it will be returned with a token holder info to indicates that who using the audio device.
<DllImport("KMpeg4.dll", EntryPoint:="KGetAudioToken", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
Public Shared Function KGetAudioToken(ByVal h As IntPtr, ByVal pholder As StringBuilder) As Byte
End Function

<DllImport("KMpeg4.dll", EntryPoint:="KFreeAudioToken")> _
Public Shared Sub KFreeAudioToken(ByVal h As IntPtr)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KStartAudioTransfer")> _
Public Shared Function KStartAudioTransfer(ByVal h As IntPtr) As Byte
End Function

<DllImport("KMpeg4.dll", EntryPoint:="KStopAudioTransfer")> _
Public Shared Sub KStopAudioTransfer(ByVal h As IntPtr)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KSetRawDataCallback")> _
Public Shared Sub KSetRawDataCallback(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnRawDataCallback As RAW_DATA_CALLBACK)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KEnableFullScreen")> _
Public Shared Sub KEnableFullScreen(ByVal h As IntPtr, ByVal bFullScreen As Byte)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KNotifyFullScreenWindow")> _
Public Shared Function KNotifyFullScreenWindow(ByVal h As IntPtr, ByVal wParam As UInteger, ByVal lParam As ULong) As UInteger
End Function

<DllImport("KMpeg4.dll", EntryPoint:="KEnableStretchMode")> _
Public Shared Sub KEnableStretchMode(ByVal h As IntPtr, ByVal bStretchMode As Byte)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KEnableRender")> _
Public Shared Sub KEnableRender(ByVal h As IntPtr, ByVal bEnableRender As Byte)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KEnableDecoder")> _
Public Shared Sub KEnableDecoder(ByVal h As IntPtr, ByVal bEnableDecorder As Byte)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KSetImageCallback")> _
Public Shared Sub KSetImageCallback(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnImageCallback As IMAGE_CALLBACK)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KSetAfterRenderCallback")> _
Public Shared Sub KSetAfterRenderCallback(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnAfterRenderCallback As AFTER_RENDER_CALLBACK)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KSetResolutionChangeCallback")> _
Public Shared Sub KSetResolutionChangeCallback(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnResolutionChangeCallback As RESOLUTION_CHANGE_CALLBACK)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSendCommandToStreamingEngine", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
Public Shared Function KSendCommandToStreamingEngine(ByVal h As IntPtr, ByVal URLCommand As StringBuilder) As Byte
End Function

''' <summary>
''' VBByRefStr passes each String as a mutable character buffer and copies it back after the call.
''' ResultBuffer must therefore already hold room for the reply, and ResultBufferLen goes by
''' reference so native code can report a length.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KSendCommandToSE")> _
Public Shared Function KSendCommandToSE(ByVal h As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef URLCommand As String, ByVal dwLen As UInteger, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef ResultBuffer As String, ByRef ResultBufferLen As UInteger) As Byte
End Function


' Overload
<DllImport("KMpeg4.dll", EntryPoint:="KSetCODECType")> _
Public Shared Function KSetCODECType(ByVal h As IntPtr, ByVal nType As Integer, ByVal nChannel As Integer) As Byte
End Function

' Overload
<DllImport("KMpeg4.dll", EntryPoint:="KSetCODECType")> _
Public Shared Function KSetCODECType(ByVal h As IntPtr, ByVal pBuffer As Byte(), ByRef lBufferLen As Integer) As Byte
End Function


<DllImport("KMpeg4.dll", EntryPoint:="KPlayTheAudioFromPCI5100ToPCSoundDevice")> _
Public Shared Function KPlayTheAudioFromPCI5100ToPCSoundDevice(ByVal h As IntPtr, ByVal bPlay As Byte) As Byte
End Function


<DllImport("KMpeg4.dll", EntryPoint:="KSetFileWriterType")> _
Public Shared Sub KSetFileWriterType(ByVal h As IntPtr, ByVal nType As FILE_WRITER_TYPES)
End Sub

''' <summary>
''' FileName is an input path converted to ANSI. KStopRecord later fills an MP4FILE_RECORD_INFO
''' through ByRef.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KStartRecord", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
Public Shared Function KStartRecord(ByVal h As IntPtr, ByVal FileName As StringBuilder) As Byte
End Function


<DllImport("KMpeg4.dll", EntryPoint:="KStopRecord")> _
Public Shared Sub KStopRecord(ByVal h As IntPtr, ByRef mri As MP4FILE_RECORD_INFO)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetPrerecordTime")> _
Public Shared Sub KSetPrerecordTime(ByVal h As IntPtr, ByVal nInSecond As Integer)
End Sub

''' <summary>
''' The Byte arrays are passed as pointers to their first element, so the caller must put the IP,
''' user ID and password bytes into them. ChannelNO is Optional, and the compiler inserts 0 at call
''' sites that leave it out.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KGetTCPTypeByHTTP")> _
Public Shared Function KGetTCPTypeByHTTP(ByVal h As IntPtr, ByVal HTTPIP() As Byte, ByVal HTTPPort As UInteger, ByVal UID() As Byte, ByVal PWD() As Byte, Optional ByVal ChannelNO As UInteger = 0) As Integer
End Function

<DllImport("KMpeg4.dll", EntryPoint:="KSetTCPType")> _
Public Shared Sub KSetTCPType(ByVal h As IntPtr, ByVal tipo As Integer)
End Sub


''' <summary>
''' The library name is in lower case here. Windows matches DLL names without regard to case, so
''' both spellings load the same module.
''' </summary>
<DllImport("kmpeg4.dll", EntryPoint:="KSetCurrentPosition")> _
Public Shared Sub KSetCurrentPosition(ByVal h As System.IntPtr, ByVal dwPosition As UInteger)
End Sub

<DllImport("kmpeg4.dll", EntryPoint:="KSetCurrentTime")> _
Public Shared Sub KSetCurrentTime(ByVal h As System.IntPtr, ByVal dwTimecode As UInteger)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetBitRate")> _
Public Shared Sub KSetBitRate(ByVal h As IntPtr, ByVal dwBitRate As UInteger)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetResolution")> _
Public Shared Sub KSetResolution(ByVal h As IntPtr, ByVal dwResolution As UInteger)
End Sub
<DllImport("KMpeg4.dll", EntryPoint:="KSetFPS")> _
Public Shared Sub KSetFPS(ByVal h As IntPtr, ByVal dwFPS As UInteger)
End Sub


''' <summary>
''' With no CharSet given, the StringBuilder buffers are marshaled as ANSI. ResultBuffer needs
''' capacity for the reply before the call, and ResultBufferLen is passed by reference so a length
''' can be exchanged.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KSendURLCommand")> _
Public Shared Sub KSendURLCommand(ByVal h As IntPtr, ByVal URLCommand As StringBuilder, ByVal dwLen As UInteger, ByVal ResultBuffer As StringBuilder, ByRef ResultBufferLen As UInteger)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KSetTimeCodeCallback")> _
Public Shared Sub KSetTimeCodeCallback(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnTimeCodeCallback As TIME_CODE_CALLBACK)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KSetVideoLossCallback")> _
Public Shared Sub KSetVideoLossCallback(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnVideoLossCallback As VIDEO_LOSS_CALLBACK)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KSetVideoRecoveryCallback")> _
Public Shared Sub KSetVideoRecoveryCallback(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnVideoRecoveryCallback As VIDEO_RECOVERY_CALLBACK)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetNetworkLossCallback")> _
Public Shared Sub KSetNetworkLossCallback(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnNetworkLossCallback As NETWORK_LOSS_CALLBACK)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetMotionDetectionCallback")> _
Public Shared Sub KSetMotionDetectionCallback(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnMotionDetectionCallback As MOTION_DETECTION_CALLBACK)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetMotionDetectionCallback2")> _
Public Shared Sub KSetMotionDetectionCallback2(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnMotionDetectionCallback As MOTION_DETECTION_CALLBACK2)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetQuadMotionDetectionCallback")> _
Public Shared Sub KSetQuadMotionDetectionCallback(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnQuadMotionDetectionCallback As QUAD_MOTION_DETECTION_CALLBACK)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetDICallback")> _
Public Shared Sub KSetDICallback(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnDICallback As DI_CALLBACK)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetPlayRate")> _
Public Shared Sub KSetPlayRate(ByVal h As IntPtr, ByVal nRate As PLAY_RATES)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetPlayDirection")> _
Public Shared Sub KSetPlayDirection(ByVal h As IntPtr, ByVal bForward As Byte)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KStepPrevFrame")> _
Public Shared Sub KStepPrevFrame(ByVal h As IntPtr)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KStepNextFrame")> _
Public Shared Sub KStepNextFrame(ByVal h As IntPtr)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KSetEvent_VideoStatus")> _
Public Shared Sub KSetEvent_VideoStatus(ByVal h As IntPtr, ByRef nVideoStatus As NOTIFY_VIDEO_STATUS)
End Sub


''' <summary>
''' Begin and end times come back as UInteger values through ByRef, in the same form as the per-file
''' KGetNth... queries.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KGetBeginTime")> _
Public Shared Sub KGetBeginTime(ByVal h As IntPtr, ByRef dwBeginTime As UInteger)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KGetEndTime")> _
Public Shared Sub KGetEndTime(ByVal h As IntPtr, ByRef dwEndTime As UInteger)
End Sub


<DllImport("KMpeg4.dll", EntryPoint:="KSetDrawerType")> _
Public Shared Sub KSetDrawerType(ByVal h As IntPtr, ByVal nType As DRAWER_TYPES)
End Sub


''' <summary>
''' Returns a UInteger, unlike the Byte status results of the other imports.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KGetLastError")> _
Public Shared Function KGetLastError(ByVal h As IntPtr) As UInteger
End Function

''' <summary>
''' The entry point name keeps its exact spelling, because it must match the exported name.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KSetFilePlayCompeleteCallback")> _
Public Shared Sub KSetFilePlayCompeleteCallback(ByVal h As IntPtr, ByVal UserParam As UInteger, ByVal fnFilePlayCompeleteCallback As FILE_PLAY_COMPLETE_CALLBACK)
End Sub

' Set Text out
<DllImport("KMpeg4.dll", EntryPoint:="KSetTextOut", ExactSpelling:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl)> _
Public Shared Sub KSetTextOut(ByVal h As IntPtr, ByVal nIndex As Integer, ByVal nX As Integer, ByVal nY As Integer, ByVal text As StringBuilder, ByVal nTextLen As Integer, ByVal bBold As Byte, ByVal bItalic As Byte, ByVal bUnderLine As Byte, ByVal pFontName As String, ByVal nFontSize As Integer, ByVal color As UInteger, ByVal nBKMode As Integer, ByVal BKcolor As UInteger)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetTargetDeviceType")> _
Public Shared Sub KSetTargetDeviceType(ByVal h As IntPtr, ByVal tipo As DeviceType)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetTargetCameraIsQuad")> _
Public Shared Sub KSetTargetCameraIsQuad(ByVal h As IntPtr, ByVal bIsQuad As Byte)
End Sub


Public Shared Sub KSetMotionInfoEx(ByVal h As IntPtr, ByRef MotionInfo As MEDIA_MOTION_INFO_EX)
End Sub


Public Shared Sub KGetMotionInfoEx(ByVal h As IntPtr, ByRef MotionInfo As MEDIA_MOTION_INFO_EX)
End Sub

#Region "Decode Mode"
<DllImport("KMpeg4.dll", EntryPoint:="KStartDecodeMode")> _
Public Shared Sub KStartDecodeMode(ByVal h As IntPtr)
End Sub

''' <summary>
''' pData is a managed Byte array passed as a pointer for the duration of the call, with nLen as its
''' length. The Boolean return is marshaled as a 4-byte Win32 BOOL by default, so any nonzero native
''' result reads as True.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KDecodeFrame")> _
Public Shared Function KDecodeFrame(ByVal h As IntPtr, ByVal pData As Byte(), ByVal nLen As Integer, ByVal nRawDataType As Integer) As Boolean
End Function
<DllImport("KMpeg4.dll", EntryPoint:="KStopDecodeMode")> _
Public Shared Sub KStopDecodeMode(ByVal h As IntPtr)
End Sub
#End Region

#Region "Auto Drop Control and Playback Performance"


''' <summary>
''' Both optional arguments are filled in by the compiler, so a call that passes only h sends
''' bEnable 0 and dwCPUPerformance 100.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KSetAutoDropFrameByCPUPerformance")> _
Public Shared Sub KSetAutoDropFrameByCPUPerformance(ByVal h As IntPtr, Optional ByVal bEnable As Byte = 0, Optional ByVal dwCPUPerformance As UInteger = 100)
End Sub

<DllImport("KMpeg4.dll", EntryPoint:="KSetSmoothFastPlayback")> _
Public Shared Sub KSetSmoothFastPlayback(ByVal h As IntPtr, ByVal bIsSmoothFastPlayback As Byte)
End Sub

#End Region

#Region "Transform Setting"
''' <summary>
''' pVTC goes by reference as the 24-byte VIDEO_TRANSFORM_CONFIG layout.
''' </summary>
<DllImport("KMpeg4.dll", EntryPoint:="KSetVideoTransformConfig")> _
Public Shared Sub KSetVideoTransformConfig(ByVal h As IntPtr, ByRef pVTC As VIDEO_TRANSFORM_CONFIG)
End Sub


#End Region

#End Region

End Class
