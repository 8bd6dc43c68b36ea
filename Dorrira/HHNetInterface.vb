' Declares the managed binding to the native HHNetClient.dll: constants that size fixed buffers,
' P/Invoke entry points, callback delegates, enums for commands, messages and error codes, and
' structures that mirror the native memory layouts. Every entry point returns an HHERR_CODE.
' Functions that open a session, channel, talk, broadcast member, file or search return an IntPtr
' handle through a ByRef argument, and the matching read, send, seek and close functions take that
' handle back. Configuration moves either as a typed structure passed ByRef or as an IntPtr buffer
' with a ByRef size. String arguments are StringBuilder objects marshaled as ANSI text, so output
' strings need enough capacity set before the call.
Imports System.Runtime.InteropServices
''' <summary>
''' The class only groups declarations. Every function is Shared, and the other members are
''' constants, delegates, enums and nested structures, so no instance is created and no managed
''' state persists between calls. Any session state lives behind the IntPtr handles returned by the
''' native library.
''' </summary>
Public Class HHNetInterface
    ''' <summary>
    ''' MAX_PATH sets the length of the file-name arrays in HH_FILE_INFO, HH_SEARCH_REC_FILE and
    ''' HH_FILE_INFO_EX. Each of those fields always marshals exactly 260 elements, however short
    ''' the stored path is.
    ''' </summary>
    Public Const MAX_PATH As Integer = 260
    ''' <summary>
    ''' These counts become SizeConst values for fixed arrays in the structures below. For example,
    ''' ALARM_INFO marshals MAX_SENSOR_NUM (4) sensor bytes. SizeConst is fixed when the attribute
    ''' is compiled, so changing a constant resizes every structure that names it, and the native
    ''' layout has to change to match. Some structures write literals such as 4, 5 or 36 instead,
    ''' and those arrays do not follow a change made here.
    ''' </summary>
    Public Const MAX_VIDEO_NUM As Integer = 4
    Public Const MAX_AUDIO_NUM As Integer = 4
    Public Const MAX_SENSOR_NUM As Integer = 4
    ''' <summary>
    ''' MAX_RF_SENSOR_NUM sizes RFSensorAlarmRec in ALARM_STATUS_OUTPUT_NEW to 8 UInt32 entries,
    ''' twice the wired-sensor count of MAX_SENSOR_NUM.
    ''' </summary>
    Public Const MAX_RF_SENSOR_NUM As Integer = 8
    Public Const MAX_OUTPUT_NUM As Integer = 4
    Public Const MAX_COM_NUM As Integer = 2
    Public Const MAX_USER_NUM As Integer = 5
    Public Const MAX_LOGON_NUM As Integer = 10
    Public Const MAX_LINKVIEW_NUM As Integer = 16
    Public Const MAX_MULTIVIEW_NUM As Integer = 60
    ''' <summary>
    ''' Most structures add one slot to these lengths. For example, DVS_NAME_LEN + 1 gives 33 slots
    ''' in DVS_CONFIG.sysName, so a name of the full 32 characters still has room for a trailing
    ''' zero. VIDEO_CONFIG_NEW.Title instead uses CAM_TITLE_LEN_NEW (64) with no extra slot.
    ''' </summary>
    Public Const DVS_NAME_LEN As Integer = 32
    Public Const CAM_TITLE_LEN_NEW As Integer = 64
    Public Const CAM_TITLE_LEN As Integer = 16
    ''' <summary>
    ''' USER_NAME_LEN and USER_PASSWD_LEN are both 16. DD_USER_CONFIG sizes its Name from
    ''' USER_PASSWD_LEN, yet it still gets 17 slots, the same as USER_CONFIG.Name. Changing only one
    ''' of these two constants would make those Name fields differ in size.
    ''' </summary>
    Public Const USER_NAME_LEN As Integer = 16
    Public Const USER_PASSWD_LEN As Integer = 16
    ''' <summary>
    ''' DDNS_NAME_LEN + 1 (33) sizes more than DDNS names. It also sizes ConnectCenterIP and
    ''' sysByname in both network structures, DDNS_SET's address and name, and the Name fields of
    ''' DD_PROTOCOL_INFO, DD_YUNTAI_SET, DD_SYSTEM_PARAM and DD_ADDRBOOK_CONFIG. A change here
    ''' shifts every later field in all of them.
    ''' </summary>
    Public Const DDNS_NAME_LEN As Integer = 32
    Public Const DDNS_PASS_LEN As Integer = 16
    Public Const DDNS_SERVER_NAME_LEN As Integer = 32
    Public Const PPPPOE_NAME_LEN As Integer = 32
    Public Const PPPPOE_PASSWD_LEN As Integer = 16
    Public Const YUNTAI_NAME_LEN As Integer = 32
    ''' <summary>
    ''' MAX_YUNTAI_PROTOCOL_NUM (36) equals the literal length of DVS_Parameter.YunTaiInfo, and
    ''' MAX_PTZ_PROTOCOL_NUM (4) equals that of DVS_Parameter_New.YunTaiInfo. Neither structure
    ''' refers to the constant itself.
    ''' </summary>
    Public Const MAX_YUNTAI_PROTOCOL_NUM As Integer = 36
    Public Const MAX_PTZ_PROTOCOL_NUM As Integer = 4
    ''' <summary>
    ''' MAX_IP_NAME_LEN + 1 gives 129 slots for szServerIP in the info structures. That is far more
    ''' than a dotted IPv4 address needs, so a host name of up to 128 characters fits.
    ''' </summary>
    Public Const MAX_IP_NAME_LEN As Integer = 128
    Public Const IP_STR_LEN As Integer = 16
    Public Const DOMAIN_NAME_LEN As Integer = 32
    Public Const EMAIL_TITLE_LEN As Integer = 32

    ''' <summary>
    ''' These sizes belong to the simplified DD_ structures. DD_URL_ADDR_LEN + 1 gives 33 slots for
    ''' each URL field, and DD_MAX_ALARMINFO_NUM fixes DD_ALARM_INFO.Alarms at 64 entries.
    ''' </summary>
    Public Const DD_URL_ADDR_LEN As Integer = 32
    Public Const DD_MAX_ADDR_NUM As Integer = 32
    Public Const DD_MAX_ALARMINFO_NUM As Integer = 64

    '系统函数
    '初始化函数
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_Startup(ByVal hNotifyWnd As IntPtr, ByVal nCommandID As UInt32, _
                                        Optional ByVal dwFrameBufNum As UInt32 = 0, Optional ByVal bReadyRelay As Integer = 0, Optional ByVal bReadyCenter As Byte = 0, Optional ByVal pLocalAddr As System.Text.StringBuilder = Nothing) As HHERR_CODE
    End Function

    '清除函数
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_Cleanup() As HHERR_CODE
    End Function

    '显示发生消息
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_MessageCallback(ByVal pCallback As MessageNotifyCallback) As HHERR_CODE
    End Function

    '注册NVS,登陆SERVER相关函数
    '登陆NVS
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_LogonServer(ByVal pServerIP As System.Text.StringBuilder, ByVal wServerPort As UInt16, _
                                        ByVal pDeviceName As System.Text.StringBuilder, ByVal pUserName As System.Text.StringBuilder, ByVal pUserPassword As System.Text.StringBuilder, _
                                        ByVal dwClientID As UInt32, ByRef hLogonServer As IntPtr, ByVal hNotifyWindow As IntPtr) As HHERR_CODE
    End Function

    '登出NVS
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_LogoffServer(ByVal hServer As IntPtr) As HHERR_CODE
    End Function

    '读服务器信息
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ReadServerInfo(ByVal hServer As IntPtr, ByRef serverInfo As HH_SERVER_INFO) As HHERR_CODE
    End Function

    '系统升级函数
    '升级内核
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_Update(ByVal hServer As IntPtr, ByVal nUpdateType As UPDATE_TYPE, ByVal pFilePathName As System.Text.StringBuilder) As HHERR_CODE
    End Function
    '参数配置函数
    '获得设备配置值
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_GetServerConfig(ByVal hServer As IntPtr, ByVal nConfigCommand As Integer, _
                                        ByVal pConfigBuf As IntPtr, ByRef nConfigBufSize As UInteger, ByRef pAppend As UInteger) As HHERR_CODE
    End Function
    ''' <summary>
    ''' This overload is chosen when the third argument is a NET_CONFIG variable. The marshaler
    ''' copies the structure to native memory, passes its address, and copies the result back on
    ''' return, so the caller does not allocate anything. nConfigBufSize also goes ByRef, so the
    ''' native side can read the size supplied and write a size back. An HHCMD_NET value can be
    ''' passed for the Integer nConfigCommand, because an enum widens implicitly to its underlying
    ''' Integer.
    ''' </summary>
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_GetServerConfig(ByVal hServer As IntPtr, ByVal nConfigCommand As Integer, _
                                        ByRef pConfigBuf As NET_CONFIG, ByRef nConfigBufSize As UInteger, ByRef pAppend As UInteger) As HHERR_CODE
    End Function

    ''' <summary>
    ''' With DVS_Parameter_New passed ByRef, the whole nested layout is copied out and back on every
    ''' call. Every field of every embedded structure therefore has to match the native definition
    ''' byte for byte. One wrong size anywhere shifts every field after it, and the values read back
    ''' look plausible but are wrong.
    ''' </summary>
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_GetServerConfig(ByVal hServer As IntPtr, ByVal nConfigCommand As Integer, _
                                        ByRef pConfigBuf As DVS_Parameter_New, ByRef nConfigBufSize As UInteger, ByRef pAppend As UInteger) As HHERR_CODE
    End Function

    '设置设备配置
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_SetServerConfig(ByVal hServer As IntPtr, ByVal nConfigCommand As HHCMD_NET, _
                                        ByVal pConfigBuf As IntPtr, ByRef nConfigBufSize As UInteger, Optional ByVal dwAppend As UInteger = 0) As HHERR_CODE
    End Function


    '预览通道相关函数
    '打开预览通道
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_OpenChannel(ByVal pServerIP As System.Text.StringBuilder, ByVal wServerPort As UInt16, _
                                        ByVal pDeviceName As System.Text.StringBuilder, ByVal pUserName As System.Text.StringBuilder, ByVal pUserPassword As System.Text.StringBuilder, _
                                        ByRef pOpenInfo As HHOPEN_CHANNEL_INFO, ByRef hOpenChannel As IntPtr, ByVal hNotifyWindow As IntPtr) As HHERR_CODE
    End Function
    ''' <summary>
    ''' This overload differs from the one above only in the open-info type. HHOPEN_CHANNEL_INFO_EX
    ''' splits the channel into nOpenChannel and nSubChannel bytes. The funcStreamCallback delegate
    ''' inside the structure is turned into a native function pointer. Keep the delegate object
    ''' referenced from a field for as long as the channel is open, because the garbage collector
    ''' cannot see the native copy. The hOpenChannel written back is the handle that
    ''' HHNET_CloseChannel and HHNET_ReadChannelInfo take.
    ''' </summary>
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_OpenChannel(ByVal pServerIP As System.Text.StringBuilder, ByVal wServerPort As UInt16, _
                                        ByVal pDeviceName As System.Text.StringBuilder, ByVal pUserName As System.Text.StringBuilder, ByVal pUserPassword As System.Text.StringBuilder, _
                                        ByRef pOpenInfo As HHOPEN_CHANNEL_INFO_EX, ByRef hOpenChannel As IntPtr, ByVal hNotifyWindow As IntPtr) As HHERR_CODE
    End Function
    '关闭预览通道
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_CloseChannel(ByVal hOpenChannel As IntPtr) As HHERR_CODE
    End Function
    '读预览通道信息函数
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ReadChannelInfo(ByVal hOpenChannel As IntPtr, ByRef channelInfo As HH_CHANNEL_INFO) As HHERR_CODE
    End Function
    '语音对讲函数
    '语音对讲
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_TalkRequsest(ByVal pServerIP As System.Text.StringBuilder, ByVal wServerPort As UInt16, _
                                        ByVal pDeviceName As System.Text.StringBuilder, ByVal pUserName As System.Text.StringBuilder, ByVal pUserPassword As System.Text.StringBuilder, _
                                        ByVal funcTalkCallback As TalkStreamCallback, _
                                        ByVal pContext As IntPtr, ByRef hTalk As IntPtr, ByVal hNotifyWindow As IntPtr) As HHERR_CODE
    End Function

    '关闭语音对讲
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_TalkStop(ByVal hTalk As IntPtr) As HHERR_CODE
    End Function
    '读取对话信息
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_TalkReadInfo(ByVal hTalk As IntPtr, ByRef talkInfo As HH_TALK_INFO) As HHERR_CODE
    End Function
    '发送语音
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_TalkSend(ByVal hTalk As IntPtr, ByVal pTalkData As IntPtr, ByVal nDataLen As UInt32) As HHERR_CODE
    End Function
    '语音广播相关函数
    '启动广播
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_BroadcastStart(ByVal hNotifyWindow As IntPtr) As HHERR_CODE
    End Function

    '停止广播
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_BroadcastStop() As HHERR_CODE
    End Function

    '添加广播成员
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_BroadcastAddClient(ByVal pServerIP As System.Text.StringBuilder, ByVal wServerPort As UInt16, _
                                        ByVal pDeviceName As System.Text.StringBuilder, ByVal pUserName As System.Text.StringBuilder, ByVal pUserPassword As System.Text.StringBuilder, ByRef hBrdClient As IntPtr) As HHERR_CODE
    End Function
    '删除广播成员
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_BroadcastDelClient(ByVal hBrdClient As IntPtr) As HHERR_CODE
    End Function
    '读取广播成员信息
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_BroadcastClientInfo(ByVal hBrdClient As IntPtr, ByRef clientInfo As HH_BROADCAST_USER) As HHERR_CODE
    End Function
    '读取广播成员列表信息
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_BroadcastAllClientInfo(ByVal pInfoBuf As IntPtr, ByRef dwInfoBufSize As UInt32) As HHERR_CODE
    End Function
    '发送语音
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_BroadcastSend(ByRef pTalkData As Byte, ByVal nDataLen As UInt32, Optional ByVal audoEncType As HHAVDefine.ENCODE_VIDEO_TYPE = HHAVDefine.ENCODE_VIDEO_TYPE.EV_TYPE_NONE) As HHERR_CODE
    End Function
    '监控电视墙函数
    '电视墙
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ViewPushRequest(ByVal pServerIP As System.Text.StringBuilder, ByVal wServerPort As UInt16, _
                        ByVal pDeviceName As System.Text.StringBuilder, ByVal pUserName As System.Text.StringBuilder, ByVal pUserPassword As System.Text.StringBuilder, _
                        ByVal pOpenViewPushInfo As HHOPEN_VIEWPUSH_INFO, ByRef hViewPush As IntPtr, ByVal hNotifyWindow As IntPtr) As HHERR_CODE
    End Function

    '关闭监控电视墙
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ViewPushStop(ByVal hViewPush As IntPtr) As HHERR_CODE
    End Function
    '读取监控电视墙
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ViewPushReadInfo(ByVal hViewPush As IntPtr, ByRef viewPushInfo As HH_VIEWPUSH_INFO) As HHERR_CODE
    End Function
    '发送监控电视墙数据包
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ViewPushSend(ByVal hViewPush As IntPtr, ByRef pViewPushData As Byte, ByVal nDataLen As UInt32, ByVal encodeVideoType As HHAVDefine.ENCODE_VIDEO_TYPE) As HHERR_CODE
    End Function
    '设置监控屏幕数
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ViewPushScreenMode(ByVal hViewPush As IntPtr, ByVal nScreenCount As UInt32, ByVal nScreenIndex As UInt32) As HHERR_CODE
    End Function
    '中转服务函数
    '启动中转服务
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_RelayStart(ByVal wListenPort As UInt16, ByVal pMultiAddr As System.Text.StringBuilder, ByVal wMultiPort As UInt16, _
                                        ByVal dwVideoBufNum As UInt16, ByVal dwAudioBufNum As UInt16, ByVal dwChannelPreviewNum As UInt16, ByVal dwAllPreviewNum As UInt16, _
                                        ByVal funcRelayCheck As RelayCheckUserCallback, ByVal pRelayAddr As System.Text.StringBuilder, ByVal hNotifyWindow As IntPtr) As HHERR_CODE
    End Function

    '停止中转服务
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_RelayStop() As HHERR_CODE
    End Function
    '读取注册DVS信息
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_RelayGetNVS(ByVal relayType As RELAY_TYPE, ByRef pRelayNVS As HH_RELAY_NVS, ByRef pRelayNVSBufSize As UInt32) As HHERR_CODE
    End Function
    '删除注册DVS信息
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_RelayDeleteNVS(ByVal relayType As RELAY_TYPE) As HHERR_CODE
    End Function
    ''' <summary>
    ''' Both arguments are ByRef, so the native code writes back a pointer and a size rather than
    ''' filling a managed buffer. The marshaler does not copy or free the memory behind pAddrList.
    ''' Read it with Marshal.Copy or the Marshal.Read methods.
    ''' </summary>
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_RelayGetNVSClient(ByVal relayType As RELAY_TYPE, ByRef pAddrList As IntPtr, ByRef pAddrListSize As UInt32) As HHERR_CODE
    End Function
    '读取中转服务器状态
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_RelayServerQuery(ByVal pRelayServerIP As System.Text.StringBuilder, ByVal wRelayServerPort As UInt16, _
                                        ByVal pUserName As System.Text.StringBuilder, ByVal pPassword As System.Text.StringBuilder, ByRef pRelayQueryInfo As RELAY_QUERY_INFO, ByRef dwSize As UInt32) As HHERR_CODE
    End Function

    '连接服务中心函数
    '启动连接服务中心
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_CS_Start(ByVal checkNvsCallback As CenterCheckUserCallback, ByVal wListenPort As UInt16, _
                                        ByVal hNotifyWindow As IntPtr) As HHERR_CODE
    End Function

    '停止连接服务中心
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_CS_Stop() As HHERR_CODE
    End Function

    '登入DVS
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_CS_LogonServer(ByVal dwDeviceID As UInt32, ByVal dwClientID As UInt32, ByRef hLogon As IntPtr) As HHERR_CODE
    End Function

    '打开通道
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_CS_OpenChannel(ByVal dwDeviceID As UInt32, ByRef pOpenInfo As HHOPEN_CHANNEL_INFO, ByRef hPreview As IntPtr) As HHERR_CODE
    End Function

    '语音对讲
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_CS_TalkRequest(ByVal dwDeviceID As UInt32, _
                                        ByVal funcTalkCallback As TalkStreamCallback, ByVal pContext As IntPtr, ByRef hTalk As IntPtr) As HHERR_CODE
    End Function
    '广播函数
    '添加广播成员
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_CS_BroadcastAddClient(ByVal dwDeviceID As UInt32, ByRef hBrdClient As IntPtr) As HHERR_CODE
    End Function
    '数字域名服务函数
    '获取网络信息通过DDNS
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_GetInfoByDDNS(ByVal pDDNSIP As System.Text.StringBuilder, ByVal wDDNSPort As UInt16, _
                                            ByVal pRegisterName As System.Text.StringBuilder, ByVal pRegisterIP As System.Text.StringBuilder, ByRef pRegisterWebPort As UInt16, _
                                            ByRef pRegisterDataPort As UInt16) As HHERR_CODE
    End Function
    '局域网连接服务函数
    '搜索局域网服务器
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_SearchAllServer(ByVal nTimeWait As UInt32, ByVal fncCallbackServerFind As CallbackServerFind) As HHERR_CODE
    End Function
    '设置设备的RT8193的MAC地址
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ConfigServer(ByVal macAddr() As Byte, ByVal pUserName As System.Text.StringBuilder, ByVal pUserPassword As System.Text.StringBuilder, _
                                            ByVal pIP As System.Text.StringBuilder, ByVal pDeviceName As System.Text.StringBuilder, ByVal pSubMask As System.Text.StringBuilder, ByVal pGateway As System.Text.StringBuilder, _
                                            ByVal pMultiAddr As System.Text.StringBuilder, ByVal pDnsAddr As System.Text.StringBuilder, ByVal wPortWeb As UInt16, ByVal wPortListen As UInt16, _
                                            ByVal wPortMulti As UInt16) As HHERR_CODE
    End Function
    '文件函数
    '打开文件
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_OpenFile(ByVal pServerIP As System.Text.StringBuilder, ByVal wServerPort As UInt16, _
                                    ByVal pDeviceName As System.Text.StringBuilder, ByVal pUserName As System.Text.StringBuilder, ByVal pUserPassword As System.Text.StringBuilder, ByRef pOpenInfo As HHOPEN_FILE_INFO, ByRef hFile As IntPtr) As HHERR_CODE
    End Function

    '关闭文件
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_CloseFile(ByVal hFile As IntPtr) As HHERR_CODE
    End Function
    '读文件
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ReadFile(ByVal hFile As IntPtr, ByVal size As UInt32, ByVal count As UInt32, ByVal buffer As IntPtr, _
                                        ByRef nRealReadLen As UInt32) As HHERR_CODE
    End Function
    '写文件
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_WriteFile(ByVal hFile As IntPtr, ByVal buffer As IntPtr, ByVal size As UInt32, _
                                        ByVal count As UInt32, ByRef nRealWriteLen As UInt32) As HHERR_CODE
    End Function
    '定位文件指针
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_SeekFile(ByVal hFile As IntPtr, ByVal offset As UInt32, ByVal origin As Integer) As HHERR_CODE
    End Function
    '获取文件指针
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_TellFile(ByVal hFile As IntPtr, ByRef pos As Integer) As HHERR_CODE
    End Function
    '测试文件结尾
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_EofFile(ByVal hFile As IntPtr, ByRef ret As Integer) As HHERR_CODE
    End Function
    '历史文件函数
    '从开始读取文件
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ReadFirstFrame(ByVal hFile As IntPtr, ByRef outBuf As IntPtr, ByRef nOutLen As UInt32, ByRef dwRemain As UInt32) As HHERR_CODE
    End Function
    '从当前位置读取文件
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ReadNextFrame(ByVal hFile As IntPtr, ByRef outBuf As IntPtr, ByRef nOutLen As UInt32, ByRef dwRemain As UInt32) As HHERR_CODE
    End Function
    '打开录像搜索
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_OpenSearchRecInfo(ByVal pServerIP As System.Text.StringBuilder, ByVal wServerPort As Int16, _
                                    ByVal pUserName As System.Text.StringBuilder, ByVal pUserPassword As System.Text.StringBuilder, ByRef hSearch As IntPtr) As HHERR_CODE
    End Function
    '关闭录像搜索
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_CloseSearchRecInfo(ByVal hSearch As IntPtr) As HHERR_CODE
    End Function
    '搜索录像文件
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_SearchRecNVS(ByVal hSearch As IntPtr, ByVal pSearchInfo As HH_SEARCH_REC_NVS) As HHERR_CODE
    End Function
    '搜索录像文件
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_SearchRecFile(ByVal hSearch As IntPtr, ByVal pSearchInfo As HH_SEARCH_REC_FILE) As HHERR_CODE
    End Function
    '图片抓拍函数
    '打开图片通道
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_OpenPicture(ByVal pServerIP As System.Text.StringBuilder, ByVal wServerPort As Int16, _
                                    ByVal pDeviceName As System.Text.StringBuilder, ByVal pUserName As System.Text.StringBuilder, ByVal pUserPassword As System.Text.StringBuilder, ByVal pOpenInfo As HHOPEN_PICTURE_INFO, ByRef hOpenChannel As IntPtr, ByVal hNotifyWindow As IntPtr) As HHERR_CODE
    End Function
    '关闭图片通道
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ClosePicture(ByVal hOpenPicture As IntPtr) As HHERR_CODE
    End Function
    '抓拍图片
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_CapturePicture(ByVal hOpenPicture As IntPtr) As HHERR_CODE
    End Function
    '读取图片信息
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_ReadPictureInfo(ByVal hOpenPicture As IntPtr, ByRef channelInfo As HH_PICTURE_INFO) As HHERR_CODE
    End Function

    '扩展版本函数
    '打开录像搜索
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_OpenSearchRecInfoEx(ByVal pServerIP As System.Text.StringBuilder, ByVal wServerPort As UInt16, _
                                    ByVal pUserName As System.Text.StringBuilder, ByVal pUserPassword As System.Text.StringBuilder, ByRef hSearch As IntPtr, ByRef bSupportNew As Integer) As HHERR_CODE
    End Function
    '搜索新录像文件
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_SearchRecFileEX(ByVal hSearch As IntPtr, ByVal pSearchInfo As HH_SEARCH_REC_FILE_EX) As HHERR_CODE
    End Function
    '打开文件2
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_OpenFileEx(ByVal pServerIP As System.Text.StringBuilder, ByVal wServerPort As UInt16, _
                                    ByVal pDeviceName As System.Text.StringBuilder, ByVal pUserName As System.Text.StringBuilder, ByVal pUserPassword As System.Text.StringBuilder, ByRef pOpenInfo As HHOPEN_FILE_INFO_EX, ByRef hFile As IntPtr) As HHERR_CODE
    End Function

    '定位文件指针
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_SeekFileEx(ByVal hFile As IntPtr, ByVal nSeekTime As Integer, ByVal bKeyFrame As Integer) As HHERR_CODE
    End Function
    '慢进
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_SpeedFile(ByVal hFile As IntPtr, ByVal nMask As UInt16, ByVal nPlayMode As Byte, ByVal nPlaySpeed As Byte) As HHERR_CODE
    End Function
    '单步
    <DllImport("HHNetClient.dll", CharSet:=CharSet.Ansi)> Public Shared Function HHNET_StepFile(ByVal hFile As IntPtr, ByVal bKeyFrame As Byte, ByVal nStepMode As Byte) As HHERR_CODE
    End Function

    ''' <summary>
    ''' Delegates passed as arguments or stored in structures become native function pointers. None
    ''' of them carries an UnmanagedFunctionPointer attribute, so the platform's default calling
    ''' convention applies. A delegate instance has to stay referenced from managed code for as long
    ''' as the library may call it. Otherwise it can be collected while native code still holds the
    ''' pointer. In this signature, pStreamData is a raw address, and pAVInfo is copied from native
    ''' memory into a managed HHAV_INFO on each call.
    ''' </summary>
    Public Delegate Function ChannelStreamCallback(ByVal hOpenChannel As IntPtr, ByVal pStreamData As IntPtr, ByVal dwClientID As UInt32, ByVal pContext As IntPtr, ByVal encodeVideoTypeas As HHAVDefine.ENCODE_VIDEO_TYPE, ByRef pAVInfo As HHAVDefine.HHAV_INFO) As Integer
    ''' <summary>
    ''' TalkStreamCallback is the type used by HHNET_TalkRequsest and HHNET_CS_TalkRequest. The
    ''' audio arrives as a pointer plus nTalkDataLen bytes. Copy it out with Marshal.Copy into an
    ''' array of that length; a length of zero gives an empty array.
    ''' </summary>
    Public Delegate Function TalkStreamCallback(ByVal hOpenChannel As IntPtr, ByVal pTalkData As IntPtr, ByVal nTalkDataLen As UInt32, ByVal pContext As IntPtr) As Integer
    ''' <summary>
    ''' This callback is stored in HHOPEN_FILE_INFO_EX.funcNetRePlayCallback. nDataLen is a signed
    ''' Integer, so check that it is greater than zero before using it as a copy length.
    ''' </summary>
    Public Delegate Function NetPlayCallback(ByVal hOpenChannel As IntPtr, ByVal pStreamData As IntPtr, ByVal bStream As Integer, ByVal nDataLen As Integer, ByVal dwClientID As UInt32, ByVal pContext As IntPtr) As Integer
    ''' <summary>
    ''' PictureCallback is stored in HHOPEN_PICTURE_INFO and read back through HH_PICTURE_INFO. The
    ''' image is nPicLen bytes at pPicData and has to be copied out with Marshal.Copy.
    ''' </summary>
    Public Delegate Function PictureCallback(ByVal hPictureChn As IntPtr, ByVal pPicData As IntPtr, ByVal nPicLen As Integer, ByVal dwClientID As UInt32, ByVal pContext As IntPtr) As Integer
    ''' <summary>
    ''' This callback is passed to HHNET_RelayStart. The StringBuilder parameters carry native
    ''' strings into managed code. pdwDevicePort is ByRef, so the callback can write a port back for
    ''' the native side to read. Unlike the other callbacks, pContext arrives here as a
    ''' StringBuilder, not an IntPtr.
    ''' </summary>
    Public Delegate Function RelayCheckUserCallback(ByVal relayType As RELAY_TYPE, ByVal dwClientIP As UInt32, ByVal wClientPort As UInt32, ByVal pszUserName As System.Text.StringBuilder, _
                            ByVal pszPassword As System.Text.StringBuilder, ByVal pszDeviceName As System.Text.StringBuilder, ByVal dwRequestChannel As UInt32, _
                            ByVal bOnline As Integer, ByVal pDeviceIP As System.Text.StringBuilder, ByRef pdwDevicePort As UInt32, ByVal pContext As System.Text.StringBuilder) As Integer
    ''' <summary>
    ''' This callback is passed to HHNET_CS_Start. pNetPar is ByRef, so the callback can return a
    ''' pointer through it. Managed objects can move in memory, so any memory that pointer refers to
    ''' must be unmanaged, for example memory from Marshal.AllocHGlobal.
    ''' </summary>
    Public Delegate Function CenterCheckUserCallback(ByVal bOnLine As Integer, ByVal machineType As DVS_MACHINE_TYPE, ByVal dwDeviceID As UInt32, ByVal dwChannelNum As UInt32, ByVal ip As UInt32, ByVal port As UInt32, ByVal pszDeviceName As System.Text.StringBuilder, _
                            ByVal pszUserName As System.Text.StringBuilder, ByVal pszPassword As System.Text.StringBuilder, ByRef pNetPar As IntPtr) As Integer
    ''' <summary>
    ''' This callback is registered through HHNET_MessageCallback, which receives only a function
    ''' pointer. The delegate must stay referenced in a field for as long as notifications are
    ''' wanted. wParam is 16 bits and lParam is 32 bits, so any value the library packs into them is
    ''' limited to those widths.
    ''' </summary>
    Public Delegate Function MessageNotifyCallback(ByVal wParam As UInt16, ByVal lParam As UInt32) As Integer
    ''' <summary>
    ''' SearchRecFileCallback and SearchRecFileCallbackEx have identical signatures but are distinct
    ''' delegate types. A method can back either one, but an instance of one cannot be assigned to a
    ''' field typed as the other. pRecFile is a raw address, to be read with Marshal.PtrToStructure
    ''' or Marshal.Copy.
    ''' </summary>
    Public Delegate Sub SearchRecFileCallback(ByVal dwClientID As UInt32, ByVal pRecFile As IntPtr)
    Public Delegate Sub SearchRecFileCallbackEx(ByVal dwClientID As UInt32, ByVal pRecFile As IntPtr)
    ''' <summary>
    ''' This is the per-device callback passed to HHNET_SearchAllServer, which also takes nTimeWait.
    ''' The device's address strings arrive as StringBuilder objects. The MAC address arrives as a
    ''' raw pointer, and its six bytes have to be copied with Marshal.Copy. That byte array can
    ''' later be handed back to HHNET_ConfigServer as macAddr.
    ''' </summary>
    Public Delegate Sub CallbackServerFind(ByVal nDeviceType As DVS_MACHINE_TYPE, ByVal pDeviceName As System.Text.StringBuilder, ByVal pIP As System.Text.StringBuilder, ByVal macAddr As IntPtr, _
                                        ByVal wPortWeb As UInt16, ByVal wPortListen As UInt16, ByVal pSubMask As System.Text.StringBuilder, ByVal pGateway As System.Text.StringBuilder, _
                                        ByVal pMultiAddr As System.Text.StringBuilder, ByVal pDnsAddr As System.Text.StringBuilder, ByVal wMultiPort As UInt16, ByVal nChannelNum As Integer, ByVal nFindCount As Integer, ByVal dwDeviceID As UInt32)
    ''' <summary>
    ''' The NVS search result arrives as text plus nBufferLen. Trust nBufferLen over any terminating
    ''' zero when reading szNvsBuffer.
    ''' </summary>
    Public Delegate Sub SearchRecNVSCallback(ByVal szNvsBuffer As System.Text.StringBuilder, ByVal nBufferLen As Integer)

    ''' <summary>
    ''' Enums are serializable by default, and the attribute has no effect on marshaling. In
    ''' structures such as HH_SERVER_INFO, a CONNECT_STATUS field takes four bytes, the size of the
    ''' enum's Integer base type. The members run from 0 to 3.
    ''' </summary>
    <Serializable()> _
    Public Enum CONNECT_STATUS
        CONNECT_STATUS_NONE = 0 '没有连接
        CONNECT_STATUS_OK '连接成功
        CONNECT_STATUS_DATA     '实时数据
        CONNECT_STATUS_EXIST    '已踢出
    End Enum

    ''' <summary>
    ''' NET_PROTOCOL_TYPE fills the protocolType field of the open-info and info structures as a
    ''' four-byte value. The values 0, 1 and 2 are written explicitly, so reordering the members
    ''' does not change them.
    ''' </summary>
    <Serializable()> _
    Public Enum NET_PROTOCOL_TYPE
        NET_PROTOCOL_TCP = 0    'TCP连接
        NET_PROTOCOL_UDP = 1    'UDP连接
        NET_PROTOCOL_MULTI = 2  '组播连接
    End Enum

    ''' <summary>
    ''' Device types are grouped in hexadecimal blocks. Members without an initializer take the
    ''' previous member's value plus one, so any insertion inside a block renumbers every later name
    ''' in that block.
    ''' </summary>
    <Serializable()> _
    Public Enum DVS_MACHINE_TYPE   'NVS的设备类型
        HH5001C = 0
        HH5002H = 1
        HH5001D = 2
        HH5004C = 3
        HH5104 = 4
        HH5108 = 5
        HH6104 = 6

        ''' <summary>
        ''' HH5201 and HH5201DI are both &amp;H11. Comparing a device type with either name matches
        ''' the same devices, and converting &amp;H11 back to text yields only one of the two names.
        ''' </summary>
        HH5200 = &H10
        HH5201 = &H11
        HH5201DI = &H11
        HH5201CI = &H12
        HH5201MI = &H13

        ''' <summary>
        ''' Counting up from HH5201C = &amp;H20, HH5201D is &amp;H21, HH5202C is &amp;H22, HH5202H
        ''' is &amp;H23, HH5204C is &amp;H24 and HH5204D is &amp;H25.
        ''' </summary>
        HH5201C = &H20
        HH5201D
        HH5202C
        HH5202H
        HH5204C
        HH5204D
        HH5301 = &H30
        HH5700 = &H35
        HH7000 = &H50
        ''' <summary>
        ''' HH7000 (&amp;H50) is listed before HH9800CI (&amp;H40), and numbering continues from
        ''' HH9800CI. That makes HH9800MI &amp;H41, HH9800MIX &amp;H42, HH9800CIX &amp;H43 and
        ''' HH9800CIH &amp;H44, which sits directly below the next block at &amp;H45.
        ''' </summary>
        HH9800CI = &H40
        HH9800MI
        HH9800MIX
        HH9800CIX
        HH9800CIH

        ''' <summary>
        ''' Starting again at &amp;H45, HH5801D through HH5804D take &amp;H46 to &amp;H4C in order,
        ''' so HH5804D is &amp;H4C.
        ''' </summary>
        HH5801C = &H45
        HH5801D
        HH5802C
        HH5802H
        HH5802D
        HH5804C
        HH5804H
        HH5804D

    End Enum

    ''' <summary>
    ''' The YT_ codes are plain Integers grouped by range: 1 to 21 start an action or handle
    ''' presets, 30 to 39 stop an action, 50 to 53 set limits, and 54 to 69 cover scans, flip,
    ''' zeroing and reset. The largest value is 69, so every code fits in a Byte field such as
    ''' PAN_CTRL.PanCmd.
    ''' </summary>
    Public Const YT_UP As Integer = 1
    Public Const YT_DOWN As Integer = 2
    Public Const YT_LEFT As Integer = 3
    Public Const YT_RIGHT As Integer = 4
    Public Const YT_FOCUSADD As Integer = 5
    Public Const YT_FOCUSSUB As Integer = 6
    Public Const YT_IRISADD As Integer = 7
    Public Const YT_IRISSUB As Integer = 8
    Public Const YT_ZOOMADD As Integer = 9
    Public Const YT_ZOOMSUB As Integer = 10
    Public Const YT_AUTOOPEN As Integer = 11
    Public Const YT_AUTOCLOSE As Integer = 12
    Public Const YT_LAMPOPEN As Integer = 13
    Public Const YT_LAMPCLOSE As Integer = 14
    Public Const YT_BRUSHOPEN As Integer = 15
    Public Const YT_BRUSHCLOSE As Integer = 16
    Public Const YT_WATEROPEN As Integer = 17
    Public Const YT_WATERCLOSE As Integer = 18
    Public Const YT_PRESET As Integer = 19
    Public Const YT_CALL As Integer = 20
    Public Const YT_STOP As Integer = 21

    ''' <summary>
    ''' Each stop code is its start code plus 29. For example, YT_UP (1) pairs with YT_UP_STOP (30),
    ''' and YT_ZOOMSUB (10) pairs with YT_ZOOMSUB_STOP (39). Codes 11 to 21 have no entry in this
    ''' range.
    ''' </summary>
    Public Const YT_UP_STOP As Integer = 30
    Public Const YT_DOWN_STOP As Integer = 31
    Public Const YT_LEFT_STOP As Integer = 32
    Public Const YT_RIGHT_STOP As Integer = 33
    Public Const YT_FOCUSADD_STOP As Integer = 34
    Public Const YT_FOCUSSUB_STOP As Integer = 35
    Public Const YT_IRISADD_STOP As Integer = 36
    Public Const YT_IRISSUB_STOP As Integer = 37
    Public Const YT_ZOOMADD_STOP As Integer = 38
    Public Const YT_ZOOMSUB_STOP As Integer = 39


    ''' <summary>
    ''' The limit codes continue the direction order of 1 to 4: up 50, down 51, left 52, right 53.
    ''' </summary>
    Public Const YT_UP_LIMIT As Integer = 50
    Public Const YT_DOWN_LIMIT As Integer = 51
    Public Const YT_LEFT_LIMIT As Integer = 52
    Public Const YT_RIGHT_LIMIT As Integer = 53

    '自动循环
    Public Const YT_PREST_SCAN1 As Integer = 54
    ''' <summary>
    ''' With YT_PREST_SCAN1 at 54, the preset scan uses 54 and 55 to run and 56 to stop.
    ''' </summary>
    Public Const YT_PREST_SCAN2 As Integer = 55
    Public Const YT_PREST_SCAN_STOP As Integer = 56

    '顺时针全景扫描
    Public Const YT_APPLE_SCAN As Integer = 57
    Public Const YT_APPLE_SCAN_STOP As Integer = 58

    '自动左右扫描
    Public Const YT_X_SCAN_SET As Integer = 60
    ''' <summary>
    ''' The horizontal scan uses 60 to mark, 61 to save, 62 to run and 63 to stop, and 64 flips. The
    ''' value 59 is not assigned, so the scan block does not run on directly from the panorama block
    ''' (57 and 58).
    ''' </summary>
    Public Const YT_X_SCAN_SAVE As Integer = 61
    Public Const YT_X_SCAN_RUN As Integer = 62
    Public Const YT_X_SCAN_STOP As Integer = 63
    Public Const YT_X_FLIP As Integer = 64

    '垂直置零(云台)
    Public Const YT_VZERO_DETECT As Integer = 65
    ''' <summary>
    ''' Vertical zeroing uses 65 to detect, then 66 to set, then either 67 to confirm or 68 to
    ''' cancel.
    ''' </summary>
    Public Const YT_VZERO_SET As Integer = 66
    Public Const YT_VZERO_OK As Integer = 67
    Public Const YT_VZERO_CANCEL As Integer = 68

    Public Const YT_PTZ_RESET As Integer = 69

    ''' <summary>
    ''' RELAY_TYPE is passed ByVal to HHNET_RelayGetNVS, HHNET_RelayDeleteNVS and
    ''' HHNET_RelayGetNVSClient, is handed to RelayCheckUserCallback, and is stored in
    ''' HH_RELAY_NVS.relayType as four bytes.
    ''' </summary>
    <Serializable()> _
    Public Enum RELAY_TYPE
        RELAY_LOGON = 0
        RELAY_PREVIEW = 1
        RELAY_TALK = 2
        RELAY_AUDIOBRD = 3
        RELAY_QUERY = 4
    End Enum

    ''' <summary>
    ''' The three results are not consecutive. Failure is -1, and the auto-link result is &amp;H101,
    ''' which is 257, so code that reads these values must not assume a 0/1 range.
    ''' </summary>
    <Serializable()> _
    Public Enum RELAY_CHECK_RET
        RCRET_SUCCESS = 0           '检查成功
        RCRET_FAILURE = -1           '检查失败
        RCRET_AUTO_LINK = &H101      '检查成功并呼叫用户连接中转服务器
    End Enum

    ''' <summary>
    ''' Every member has an explicit value from 0 to 22, so reordering the list changes nothing. A
    ''' new member needs its own explicit value to avoid taking an existing one.
    ''' </summary>
    <Serializable()> _
    Public Enum HHMSG_NOTIFY
        HHMSG_CONNECT_CLOSE = 0     '连接异常中止
        HHMSG_CHANNEL_CLOSE = 1     '预览通道异常中止
        HHMSG_TALK_CLOSE = 2        '语音对讲异常中止
        HHMSG_ALARM_OUTPUT = 3      '服务器报警输出信息
        HHMSG_UPDATE_SEND_PERCENT = 4   '升级时发送进度完成百分比
        HHMSG_UPDATE_SAVE_PERCENT = 5   '升级时保存文件成功进度百分比
        HHMSG_BROADCAST_ADD_FAILURE = 6 '添加服务器到广播失败
        HHMSG_BROADCAST_CLOSE = 7       '广播通道异常中止
        HHMSG_SENSOR_CAPTURE = 8    '报警抓图通知  wParam :为通道号; lParam: 图片大小
        HHMSG_COM_DATA = 9    '串口数据

        HHMSG_ALARM_LOST = 10 '视频丢失报警信息

        HHMSG_ALARM_OUTPUT_NEW = 11      '新的报警输出状态,兼容远红外,射灯,探测灯的消息

        HHMSG_ALARM_LOST_NEW = 12 '新的视频丢失报警信息

        HHMSG_PICCHN_CLOSE = 13     '抓图通道异常终止
        HHMSG_LOGON_SUCCESS = 14    '登陆DVS成功
        HHMSG_CHANNEL_SUCCESS = 15  '打开预览通道成功
        HHMSG_TALK_SUCCESS = 16     '语音对讲成功
        HHMSG_BROADCAST_SUCCESS = 17   '广播开始
        HHMSG_PICCHN_SUCCESS = 18   '抓图通道成功
        HHMSG_VIEWPUSH_SUCCESS = 19 '电视墙打开成功
        HHMSG_GPS_STATUS = 20       'GPS状态变化
        HHMSG_NETREPLAY_CLOSE = 21  '回放通道异常中止

        HHMSG_VIEWPUSH_CLOSE = 22  '电视墙异常中止


    End Enum


    'Error code
    <Serializable()> _
    Public Enum HHERR_CODE
        ''' <summary>
        ''' Only HHERR_SUCCESS (0) means success. Compare a result with HHERR_SUCCESS rather than
        ''' writing If HHNET_X(...) Then. The enum converts to Boolean by value, so that test would
        ''' be True exactly when the call failed.
        ''' </summary>
        HHERR_SUCCESS = 0   '成功
        ''' <summary>
        ''' The first range numbers itself from 1. HHERR_REFUSE_REQ is 2, HHERR_USER_PASSWORD is 10,
        ''' and HHERR_RESTRICT_ID is 20. Inserting a member anywhere in this range moves every later
        ''' code, and the names would then stop matching the numbers the native library returns.
        ''' </summary>
        HHERR_FAILURE = 1   '失败
        HHERR_REFUSE_REQ             '请求被拒绝
        HHERR_USER_FULL              '用户满了
        HHERR_PREVIEW_FULL           '预览通道满了
        HHERR_TASK_FULL              '任务队列满了
        HHERR_CHANNEL_NOT_EXIST      '打开通道号错误
        HHERR_DEVICE_NAME            '设备名称错误
        HHERR_IS_TALKING             '已经在对话
        HHERR_QUEUE_FAILUE           '队列操作失败
        HHERR_USER_PASSWORD          '用户名或密码错误
        HHERR_SHARE_SOCKET           'SOCKET已经被占用
        HHERR_RELAY_NOT_OPEN         '中转服务器没有打开
        HHERR_RELAY_MULTI_PORT       '多播端口被占用或者非法
        HHERR_VIEWPUSH_CHANNEL_USING '电视墙通道已经被占用
        HHERR_VIEWPUSH_DECODE_TYPE   '解码方式和DVS不一致
        HHERR_AUTO_LINK_FAILURE      '自动连接失败,服务器没有审核通过
        HHERR_NOT_LOGON              '没有登录
        HHERR_IS_SETTING             'DVS正在设置参数
        HHERR_COMMAND_FAILURE        '命令执行失败
        HHERR_RESTRICT_ID              '该DVS只能用ID对应的客户端连接


        ''' <summary>
        ''' The second range restarts at 100. HHERR_TIME_OUT is 102, HHERR_BUFFER_SMALL is 107, and
        ''' HHERR_ALLOC_BUF_ERR is 120. Values from 21 to 99 have no name.
        ''' </summary>
        HHERR_INVALID_PARAMETER = 100    '参数错误
        HHERR_LOGON_FAILURE              '登录错误
        HHERR_TIME_OUT                   '连接超时
        HHERR_SOCKET_ERR             'SOCKET操作错误
        HHERR_NOT_LINKSERVER             '没有和DVS建立连接
        HHERR_BUFFER_EXTCEED_LIMIT      '缓冲区超过极限
        HHERR_LOW_PRIORITY          '优先级太低
        HHERR_BUFFER_SMALL          '缓冲区太小
        HHERR_IS_BUSY               'DVS忙
        HHERR_UPDATE_FILE          '升级文件错误
        HHERR_UPDATE_UNMATCH       '升级文件ID不匹配
        HHERR_PORT_INUSE           '端口已经被占用
        HHERR_RELAY_DEVICE_EXIST   '中转服务已经存在设备
        HHERR_CONNECT_REFUSED      '连接中转服务器被拒绝, 可能对端多播地址已满
        HHERR_PROT_NOT_SURPPORT        '协议不支持
        HHERR_FILE_OPEN_ERR       '打开文件错误
        HHERR_FILE_SEEK_ERR         '文件定位错误
        HHERR_FILE_WRITE_ERR        '文件写错误
        HHERR_FILE_READ_ERR         '文件读错误
        HHERR_FILE_CLOSING          '文件正在关闭中
        HHERR_ALLOC_BUF_ERR         '分配缓冲内存失败

    End Enum

    ''' <summary>
    ''' These are bit flags and can be combined with Or. For example, HIDISK_RECTYPE_SENSOR Or
    ''' HIDISK_RECTYPE_MOTION is 3, and you test a single flag with And.
    ''' </summary>
    <Serializable()> _
    Public Enum HIDISK_RECTYPE_E
        HIDISK_RECTYPE_NONE = 0
        HIDISK_RECTYPE_SENSOR = &H1
        HIDISK_RECTYPE_MOTION = &H2
        HIDISK_RECTYPE_VILOST = &H4
        HIDISK_RECTYPE_RFALM = &H8
        HIDISK_RECTYPE_NETALM = &H10
        HIDISK_RECTYPE_TIMER = &H20
        HIDISK_RECTYPE_MANUAL = &H40
        HIDISK_RECTYPE_PREREC = &H40000000
        ''' <summary>
        ''' The literal &amp;H80000000 does not fit a positive Integer. HIDISK_RECTYPE_PHOTO
        ''' therefore holds -2147483648 as a managed value, even though its bit pattern is the top
        ''' bit of a 32-bit field. HIDISK_RECTYPE_PREREC (&amp;H40000000) stays positive at
        ''' 1073741824.
        ''' </summary>
        HIDISK_RECTYPE_PHOTO = &H80000000
    End Enum

    ''' <summary>
    ''' WF_AUTH_TYPE runs from 0 to 4, so each value fits the Byte field WF_NET_CONFIG.wfAuthType
    ''' after an explicit conversion.
    ''' </summary>
    Public Enum WF_AUTH_TYPE

        WF_AUTH_NONE = 0           '不支持认证
        WF_AUTH_WEP                 '支持WEP认证
        WF_AUTH_WPA                 '支持WPA认证
        WF_AUTH_WPA2                '支持WPA2认证
        WF_AUTH_WPAWPA2             '支持WPA和WPA2认证
    End Enum

    ''' <summary>
    ''' WF_ENC_TYPE runs from 0 to 3, so each value fits the Byte field WF_NET_CONFIG.wfEncType
    ''' after an explicit conversion.
    ''' </summary>
    Public Enum WF_ENC_TYPE

        WF_ENC_NONE = 0           '不支持加密
        WF_ENC_WEP               '支持WEP加密
        WF_ENC_TKIP                 '支持TKIP加密
        WF_ENC_AES                  '支持AES加密
    End Enum

    ''' <summary>
    ''' HHNET_SetServerConfig takes this enum directly. HHNET_GetServerConfig takes an Integer,
    ''' which an HHCMD_NET value widens to without a cast.
    ''' </summary>
    <Serializable()> _
    Public Enum HHCMD_NET
        ''' <summary>
        ''' The commands number consecutively from 0. For example, HHCMD_GET_NET_CONFIG is 21,
        ''' HHCMD_SET_NET_CONFIG is 22, and HHCMD_SET_PAN_CTRL is 29. Any insertion renumbers every
        ''' command below it.
        ''' </summary>
        HHCMD_GET_ALL_PARAMETER = 0      '获得全部参数(单参数)
        HHCMD_SET_DEFAULT_PARAMETER      '设置默认参数(无参数)
        HHCMD_SET_RESTART_DVS            '设置DVS重新启动(无参数)
        HHCMD_GET_SYS_CONFIG             '获取系统配置(二级参数结构)
        HHCMD_SET_SYS_CONFIG             '设置系统配置(二级参数结构)
        HHCMD_GET_TIME                   '获得系统时间(二级参数结构)
        HHCMD_SET_TIME                   '设置系统时间(二级参数结构)
        HHCMD_GET_AUDIO_CONFIG           '获取音频配置(二级参数结构)
        HHCMD_SET_AUDIO_CONFIG           '设置音频配置(二级参数结构)
        HHCMD_GET_VIDEO_CONFIG           '获取视频配置(二级参数结构)
        HHCMD_SET_VIDEO_CONFIG           '设置视频配置(二级参数结构)
        HHCMD_GET_VMOTION_CONFIG         '获取移动侦测配置(二级参数结构)
        HHCMD_SET_VMOTION_CONFIG         '设置移动侦测配置(二级参数结构)
        HHCMD_GET_VMASK_CONFIG           '获取遮蔽报警配置(二级参数结构)
        HHCMD_SET_VMASK_CONFIG           '设置遮蔽报警配置(二级参数结构)
        HHCMD_GET_VLOST_CONFIG           '获取视频丢失配置(二级参数结构)
        HHCMD_SET_VLOST_CONFIG           '设置视频丢失配置(二级参数结构)
        HHCMD_GET_SENSOR_ALARM           '获取报警配置(二级参数结构)
        HHCMD_SET_SENSOR_ALARM           '设置报警配置(二级参数结构)
        HHCMD_GET_USER_CONFIG            '用户登录并获取用户配置(二级参数结构)
        HHCMD_SET_USER_CONFIG            '设置用户配置(二级参数结构)
        HHCMD_GET_NET_CONFIG             '获取网络配置(二级参数结构)
        HHCMD_SET_NET_CONFIG             '设置网络配置(二级参数结构)
        HHCMD_GET_COM_CONFIG             '获取串口配置(二级参数结构)
        HHCMD_SET_COM_CONFIG             '设置串口配置(二级参数结构)
        HHCMD_GET_YUNTAI_CONFIG          '获取云台配置(二级参数结构)
        HHCMD_SET_YUNTAI_CONFIG          '设置云台配置(二级参数结构)
        HHCMD_GET_VIDEO_SIGNAL_CONFIG    '获取视频信号参数(二级参数结构)
        HHCMD_SET_VIDEO_SIGNAL_CONFIG    '设置视频信号参数(二级参数结构)
        HHCMD_SET_PAN_CTRL               '设置云台控制(二级参数结构)
        HHCMD_SET_COMM_SENDDATA          '设置串口发送数据(二级参数结构+串口数据包)
        HHCMD_SET_COMM_START_GETDATA     '设置启动接收串口数据(无参数)
        HHCMD_SET_COMM_STOP_GETDATA      '设置停止接收串口数据(无参数)
        HHCMD_SET_OUTPUT_CTRL            '设置输出口控制(二级参数结构)
        HHCMD_SET_PRINT_DEBUG            '设置调试信息输出开关(二级参数结构)
        HHCMD_SET_ALARM_CLEAR            '清除DVS报警信息
        HHCMD_GET_ALARM_INFO             '获取DVS报警信息
        HHCMD_SET_TW2824                 '设置TW2824寄存器
        HHCMD_SET_SAVE_PARAM             '保存DVS参数(无参数)
        HHCMD_GET_USERINFO               '获取用户信息(二级参数结构)
        HHCMD_GET_DDNS                   '获取DDNS信息(二级参数结构)
        HHCMD_SET_DDNS                   '设置DDNS信息(二级参数结构)
        HHCMD_GET_CAPTURE_PIC            '提取捕捉的报警图片(二级参数结构)
        HHCMD_GET_SENSOR_CAP             '获取报警图片抓拍参数(二级参数结构)
        HHCMD_SET_SENSOR_CAP             '设置报警图片抓拍参数(二级参数结构)
        HHCMD_GET_EXTINFO                '获取扩展信息(二级参数结构)
        HHCMD_SET_EXTINFO                '定置扩展信息(二级参数结构)
        HHCMD_GET_USERDATA               '获取扩数数据(二级参数结构)
        HHCMD_SET_USERDATA               '设置扩数数据(二级参数结构)
        HHCMD_GET_NTP                    '获取NTP信息(二级参数结构)
        HHCMD_SET_NTP                    '设置NTP信息(二级参数结构)
        HHCMD_GET_UPNP                   '获取UPNP信息(二级参数结构)
        HHCMD_SET_UPNP                   '设置UPNP信息(二级参数结构)
        HHCMD_GET_MAIL                   '获取邮件信息(二级参数结构)
        HHCMD_SET_MAIL                   '设置邮件信息(二级参数结构)
        HHCMD_GET_ALARMNAME              '获取报警名称信息(二级参数结构)
        HHCMD_SET_ALARMNAME              '设置报警名称信息(二级参数结构)
        HHCMD_GET_WFNET                  '获取无线网络信息(二级参数结构)
        HHCMD_SET_WFNET                  '设置无线网络信息(二级参数结构)
        HHCMD_GET_SEND_DEST              '获取码流发送信息(二级参数结构)
        HHCMD_SET_SEND_DEST              '设置码流发送信息(二级参数结构)
        HHCMD_GET_AUTO_RESET             '获取自动重起信息(二级参数结构)
        HHCMD_SET_AUTO_RESET             '设置自动重起信息(二级参数结构)
        HHCMD_GET_REC_SCHEDULE           '获取录像计划信息(二级参数结构)
        HHCMD_SET_REC_SCHEDULE           '设置录像计划信息(二级参数结构)
        HHCMD_GET_DISK_INFO              '获取磁盘信息(二级参数结构)
        HHCMD_SET_MANAGE                 '磁盘管理(新增加, 二级参数结构)
        HHCMD_GET_CMOS_REG               '获取cmos寄存器信息
        HHCMD_SET_CMOS_REG               '设置cmos寄存器信息
        HHCMD_SET_SYSTEM_CMD             '设置系统命令(恢复出厂、重起、关机)
        HHCMD_SET_KEYFRAME_REQ           '设置请求编码器生成关键帧(无二级参数结构)
        HHCMD_GET_CONFIGENCPAR           '获取高清配置
        HHCMD_SET_CONFIGENCPAR           '设置高清配置
        ''' <summary>
        ''' HHCMD_GET_ALL_PARAMETER_NEW is 73.
        ''' </summary>
        HHCMD_GET_ALL_PARAMETER_NEW      '获取全部参数(2.0版本新)

        ''' <summary>
        ''' Blank lines do not affect numbering. HHCMD_FING_LOG is 74, HHCMD_GET_LOG is 75, and
        ''' HHCMD_GET_SUPPORT_AV_FMT is 76.
        ''' </summary>
        HHCMD_FING_LOG                   '查询日志信息
        HHCMD_GET_LOG               '获取日志信息

        HHCMD_GET_SUPPORT_AV_FMT    '获取音视频编码格式

        ''' <summary>
        ''' HHCMD_GET_VIDEO_CONFIG_NEW is 77, and the _NEW pairs continue up to
        ''' HHCMD_SET_VLOST_CONFIG_NEW at 82.
        ''' </summary>
        HHCMD_GET_VIDEO_CONFIG_NEW  '获取视频配置(二级参数结构, 新设置)
        HHCMD_SET_VIDEO_CONFIG_NEW  '设置视频配置(二级参数结构, 新设置)
        HHCMD_GET_VMOTION_CONFIG_NEW  '获取移动侦测配置(二级参数结构, 新设置)
        HHCMD_SET_VMOTION_CONFIG_NEW  '设置移动侦测配置(二级参数结构, 新设置)
        HHCMD_GET_VLOST_CONFIG_NEW  '获取视频丢失配置(二级参数结构, 新设置)
        HHCMD_SET_VLOST_CONFIG_NEW  '设置视频丢失配置(二级参数结构, 新设置)

        HHCMD_GET_SENSOR_ALARM_NEW    '获取有线探头报警配置(二级参数结构)
        HHCMD_SET_SENSOR_ALARM_NEW    '设置有线探头报警配置(二级参数结构)
        HHCMD_GET_NET_ALARM_CONFIG    '获取网络探头报警配置(二级参数结构)
        HHCMD_SET_NET_ALARM_CONFIG    '设置网络探头报警配置(二级参数结构)
        HHCMD_GET_RECORD_CONFIG     '获取录像配置(二级参数结构)
        HHCMD_SET_RECORD_CONFIG     '设置录像配置(二级参数结构)
        HHCMD_GET_SHOOT_CONFIG  '获取抓拍配置(二级参数结构)
        HHCMD_SET_SHOOT_CONFIG  '设置抓拍配置(二级参数结构)
        HHCMD_GET_FTP_CONFIG    '获取FTP配置(二级参数结构)
        HHCMD_SET_FTP_CONFIG    '设置FTP配置(二级参数结构)
        HHCMD_GET_RF_ALARM_CONFIG '获取远红外探头报警配置(二级参数结构)
        HHCMD_SET_RF_ALARM_CONFIG '设置远红外探头报警配置(二级参数结构)
        HHCMD_GET_EXT_DATA_CONFIG '获取扩展数据(二级参数结构)
        HHCMD_SET_EXT_DATA_CONFIG '设置扩展数据(二级参数结构)
        HHCMD_GET_FORMAT_PROCESS  '获取格式化磁盘进度
        HHCMD_GET_PING_CONFIG   '获取PING服务器检测开关
        ''' <summary>
        ''' HHCMD_SET_PING_CONFIG is 99, the last implicit value before DDCMD_GET_ALL_PARAMETER is
        ''' pinned at 100. One more implicit member here would also be 100, and two names would then
        ''' share the same command number.
        ''' </summary>
        HHCMD_SET_PING_CONFIG   '设置PING服务器检测开关

        '简单版支持命令
        DDCMD_GET_ALL_PARAMETER = 100    '获取所有参数
        ''' <summary>
        ''' The DD commands count on from 100. DDCMD_GET_TIME is 101, DDCMD_GET_ALARM_RECORD is 115,
        ''' and DDCMD_SET_SEND_DEST is 140.
        ''' </summary>
        DDCMD_GET_TIME                   '获取时间
        DDCMD_SET_TIME                   '设置时间
        DDCMD_GET_SYS_CONFIG             '获取系统参数
        DDCMD_SET_SYS_CONFIG             '设置系统参数
        DDCMD_GET_NET_CONFIG             '获取网络配置
        DDCMD_SET_NET_CONFIG             '设置网络配置
        DDCMD_GET_COM_CONFIG             '获取串口配置
        DDCMD_SET_COM_CONFIG             '设置串口配置
        DDCMD_GET_VIDEO_CONFIG           '获取视频配置
        DDCMD_SET_VIDEO_CONFIG           '设置视频配置
        DDCMD_GET_ALARM_OPT              '获取报警配置
        DDCMD_SET_ALARM_OPT              '设置报警配置
        DDCMD_GET_USER_INFO              '获取用户信息
        DDCMD_SET_USER_INFO              '设置用户信息
        DDCMD_GET_ALARM_RECORD            '获取报警记录
        DDCMD_GET_ADRRESS_BOOK           '获取地址簿信息
        DDCMD_SET_ADRRESS_BOOK           '设置地址簿信息
        DDCMD_SET_COMM                   '设置通讯信息
        DDCMD_SET_CMD                    '设置系统命令(复位、开机、关机)
        DDCMD_GET_YUNTAI_INFO            '获取云台信息
        DDCMD_GET_YUNTAI_CONFIG          '获取云台配置
        DDCMD_SET_YUNTAI_CONFIG          '设置云台配置
        DDCMD_GET_ONELINK_ADDR           '获取一直连接地址本
        DDCMD_SET_ONELINK_ADDR           '设置一直连接地址本
        DDCMD_GET_CYCLELINK_ADDR         '获取轮询地址本
        DDCMD_SET_CYCLELINK_ADDR         '设置轮询地址本
        ''' <summary>
        ''' DDCMD_GET_EXTINFO is 127.
        ''' </summary>
        DDCMD_GET_EXTINFO           '获取扩展信息(二级参数结构)
        DDCMD_SET_EXTINFO           '定置扩展信息(二级参数结构)
        DDCMD_GET_NTP               '获取NTP信息(二级参数结构)
        DDCMD_SET_NTP               '设置NTP信息(二级参数结构)
        DDCMD_GET_UPNP              '获取UPNP信息(二级参数结构)
        DDCMD_SET_UPNP              '设置UPNP信息(二级参数结构)
        DDCMD_GET_MAIL              '获取邮件信息(二级参数结构)
        DDCMD_SET_MAIL              '设置邮件信息(二级参数结构)
        DDCMD_GET_ALARMNAME         '获取报警名称信息(二级参数结构)
        DDCMD_SET_ALARMNAME         '设置报警名称信息(二级参数结构)
        DDCMD_GET_WFNET             '获取无线网络信息(二级参数结构)
        DDCMD_SET_WFNET             '设置无线网络信息(二级参数结构)
        DDCMD_GET_SEND_DEST         '获取码流发送信息(二级参数结构)
        DDCMD_SET_SEND_DEST         '设置码流发送信息(二级参数结构)

    End Enum

    ''' <summary>
    ''' The update kinds run from 0 to 9: kernel 0, the six YUNTAI entries 1 to 6, then OCX 7,
    ''' webpage 8 and path file 9.
    ''' </summary>
    <Serializable()> _
    Public Enum UPDATE_TYPE
        UPDATE_KERNEL = 0
        UPDATE_YUNTAI1
        UPDATE_YUNTAI2
        UPDATE_YUNTAI3
        UPDATE_YUNTAI4
        UPDATE_YUNTAI5
        UPDATE_YUNTAI6
        UPDATE_OCX
        UPDATE_WEBPAGE
        UPDATE_PATHFILE
    End Enum

    ''' <summary>
    ''' AREA_RECT is four UInt16 values, 8 bytes in all. Nine of them make the 72-byte area arrays
    ''' in VIDEOMOTION_CONFIG_NEW and VIDEOMASK_CONFIG_NEW.
    ''' </summary>
    Public Structure AREA_RECT
        Public X As UInt16
        Public Y As UInt16
        Public W As UInt16
        Public H As UInt16

    End Structure

    ''' <summary>
    ''' None of these structures has a StructLayout attribute, so they marshal with sequential
    ''' layout and natural alignment. Char fields take one byte each under the default Ansi struct
    ''' character set. hLogonServer is pointer-sized, so dwClientID sits at offset 4 in a 32-bit
    ''' process and at offset 8 in a 64-bit one, and the library's bitness decides which layout is
    ''' correct.
    ''' </summary>
    Public Structure ALARM_MSG_NOTIFY

        Public hLogonServer As IntPtr
        Public dwClientID As UInt32
        Public dwServerIP As UInt32
        Public dwServerPort As UInt32
        Public alarmStatus As ALARM_STATUS_OUTPUT

    End Structure

    ''' <summary>
    ''' This variant differs from ALARM_MSG_NOTIFY only in carrying the 192-byte
    ''' ALARM_STATUS_OUTPUT_NEW instead of the 23-byte ALARM_STATUS_OUTPUT.
    ''' </summary>
    Public Structure ALARM_MSG_NOTIFY_NEW

        Public hLogonServer As IntPtr
        Public dwClientID As UInt32
        Public dwServerIP As UInt32
        Public dwServerPort As UInt32
        Public alarmStatus As ALARM_STATUS_OUTPUT_NEW

    End Structure

    ''' <summary>
    ''' This variant carries the 56-byte REALTIME_GPS_STATUS after the same four header fields.
    ''' </summary>
    Public Structure GPS_MSG_NOTIFY

        Public hLogonServer As IntPtr
        Public dwClientID As UInt32
        Public dwServerIP As UInt32
        Public dwServerPort As UInt32
        Public gpsStatus As REALTIME_GPS_STATUS

    End Structure

    ''' <summary>
    ''' The layout adds up to 56 bytes: offsets 0 to 37 hold single bytes and byte arrays,
    ''' nDirection sits at 38, and tag fills 40 to 55.
    ''' </summary>
    Public Structure REALTIME_GPS_STATUS
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public nDevId() As Byte
        Public nEastJin As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)> Public nJinDu() As Byte
        Public nNorthWei As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public nWeiDu() As Byte
        Public nGpsPW As Byte
        Public nGpsDW As Byte
        Public nAccStatus As Byte
        Public nGpsTX As Byte
        Public nSpeed As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)> Public nLiCheng() As Byte
        ''' <summary>
        ''' res is the 38th byte, offset 37. It puts nDirection on the even offset 38 that a UInt16
        ''' requires; without it, the marshaler would insert its own padding byte.
        ''' </summary>
        Public res As Byte
        Public nDirection As UInt16
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=16)> Public tag() As Byte
    End Structure

    ''' <summary>
    ''' In a 32-bit process the offsets are: the four header fields at 0 to 15, the 23-byte
    ''' alarmStatus at 16 to 38, a padding byte, then dwChannelNo at 40, dwPicLen at 44 and
    ''' pPicBuffer at 48. The picture itself lives at pPicBuffer and is copied with Marshal.Copy for
    ''' dwPicLen bytes.
    ''' </summary>
    Public Structure SENSOR_PIC_NOTIFY

        Public hLogonServer As IntPtr
        Public dwClientID As UInt32
        Public dwServerIP As UInt32
        Public dwServerPort As UInt32

        Public alarmStatus As ALARM_STATUS_OUTPUT

        Public dwChannelNo As UInt32
        Public dwPicLen As UInt32
        Public pPicBuffer As IntPtr

    End Structure

    ''' <summary>
    ''' ALARM_INFO is six byte arrays of four entries each, 24 bytes in total.
    ''' </summary>
    Public Structure ALARM_INFO
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_SENSOR_NUM)> Public SensorAlarm() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_OUTPUT_NUM)> Public SensorAlarmOut() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_VIDEO_NUM)> Public MotionAlarm() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_OUTPUT_NUM)> Public MotionAlarmOut() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_VIDEO_NUM)> Public ViLoseAlarm() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_OUTPUT_NUM)> Public ViLoseAlarmOut() As Byte

    End Structure

    ''' <summary>
    ''' Every field is a Byte or a byte array, so there is no padding. The size is 10 + 4 + 4 + 4 +
    ''' 1 = 23 bytes.
    ''' </summary>
    Public Structure ALARM_STATUS_OUTPUT

        Public year As Byte
        Public month As Byte
        Public day As Byte
        Public week As Byte
        Public hour As Byte
        Public minute As Byte
        Public second As Byte
        Public statusSensorAlarm As Byte
        Public statusMotionAlarm As Byte
        Public statusViLoseAlarm As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_SENSOR_NUM)> Public SensorAlarmRec() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_VIDEO_NUM)> Public MotionAlarmRec() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_VIDEO_NUM)> Public ViLoseAlarmRec() As Byte

        '0--6  0:删除 1:SD报警, 2:SS报警, 3:DD报警, 4:DS报警, 5:FS报警, 6:FD报警
        Public statusAlarmOutput As Byte
    End Structure

    ''' <summary>
    ''' The total is 192 bytes: 8 time bytes, five UInt32 values (20 bytes), the four record arrays
    ''' of 4 + 4 + 4 + 8 UInt32 values (80 bytes), NetAlarmRec and OutputStatus (8 bytes), and 19
    ''' reserved UInt32 values (76 bytes).
    ''' </summary>
    Public Structure ALARM_STATUS_OUTPUT_NEW


        Public year As Byte
        Public month As Byte
        Public day As Byte
        Public week As Byte
        Public hour As Byte
        Public minute As Byte
        Public second As Byte
        Public millsecond As Byte
        '延时报警时间信息
        Public SensorAlarm As UInt32
        Public MotionAlarm As UInt32
        Public ViLoseAlarm As UInt32
        '新引加远红外设备
        Public RFSensorAlarm As UInt32
        Public NetAlarm As UInt32

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_SENSOR_NUM)> Public SensorAlarmRec() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_VIDEO_NUM)> Public MotionAlarmRec() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_VIDEO_NUM)> Public ViLoseAlarmRec() As UInt32
        ''' <summary>
        ''' RFSensorAlarmRec is the only record array sized by MAX_RF_SENSOR_NUM, so it holds 8
        ''' entries while the others hold 4.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_RF_SENSOR_NUM)> Public RFSensorAlarmRec() As UInt32


        Public NetAlarmRec As UInt32
        '0--6  0:删除 1:SD报警, 2:SS报警, 3:DD报警, 4:DS报警, 5:FS报警, 6:FD报警
        Public OutputStatus As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=19)> Public reserved() As UInt32
    End Structure

    Public Structure VIDEO_SIZE
        Public Width As UInt16
        Public Height As UInt16
    End Structure
    ''' <summary>
    ''' SUPPORT_AV_FMT totals 328 bytes: dwSize, three format arrays (96), three VIDEO_SIZE arrays
    ''' of 8 × 4 bytes (96), three audio arrays (96), AuidoAEC, and 32 reserved bytes.
    ''' </summary>
    Public Structure SUPPORT_AV_FMT
        Public dwSize As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public MainVideoFmt() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public MinVideoFmt() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public PictureFmt() As UInt32

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public MainVideoSize() As VIDEO_SIZE
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public MinVideoSize() As VIDEO_SIZE
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public PictureSize() As VIDEO_SIZE
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public AudioFmt() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public AudioSampleRate() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public AudioBitrate() As UInt32
        Public AuidoAEC As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public reserve() As Byte


    End Structure

    ''' <summary>
    ''' ALARM_STATUS_CLEAR is four single bytes, 4 bytes in all.
    ''' </summary>
    Public Structure ALARM_STATUS_CLEAR

        Public AlarmType As Byte
        Public AlarmChn As Byte        '在NVS中是报警通道号+1
        Public reserve1 As Byte
        Public reserve2 As Byte

    End Structure

    ''' <summary>
    ''' SENSOR_CONFIG takes 46 bytes. The two leading bytes are followed by AutoClearTime at offset
    ''' 2, Output and Record at 4 and 5, and the eight 5-byte TIME_SEGMENT entries at 6 to 45.
    ''' </summary>
    Public Structure SENSOR_CONFIG

        Public SensorType As Byte      '0:己闭状态 1:开启状态
        Public DetectOpen As Byte      '0:关闭侦测 1:开启侦测
        Public AutoClearTime As UInt16 '1--99秒,0不自动清除
        Public Output As Byte          '0:不输出 1:输出
        Public Record As Byte          '0:不录像 1:录像
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable() As TIME_SEGMENT
    End Structure

    ''' <summary>
    ''' SENSOR_CONFIG_NEW takes 220 bytes: three UInt32 values (12), two schedule tables of 8 × 8
    ''' bytes (128), the 48-byte ALARM_LINKAGE, and 32 reserved bytes. RF_ALARM_CONFIG has the same
    ''' field sizes in the same order.
    ''' </summary>
    Public Structure SENSOR_CONFIG_NEW

        Public dwSize As UInt32
        Public SensorType As UInt32     '0:己闭状态 1:开启状态
        Public DetectOpen As UInt32     '0:关闭侦测 1:开启侦测

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable1() As TIME_SEGMENT_NEW
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable2() As TIME_SEGMENT_NEW

        Public stAlarmLink As ALARM_LINKAGE
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public reseved() As Byte
    End Structure


    ''' <summary>
    ''' ALARM_LINKAGE is twelve 4-byte fields, 48 bytes in total, and ShootInterval is a Single
    ''' rather than an integer. The structure is embedded in SENSOR_CONFIG_NEW,
    ''' VIDEOMOTION_CONFIG_NEW, VIDEOLOSE_CONFIG_NEW, RF_ALARM_CONFIG and NET_ALARM_CONFIG, so
    ''' changing it changes all five.
    ''' </summary>
    Public Structure ALARM_LINKAGE
        Public Output As UInt32
        Public AutoClearTime As UInt32
        Public Record_PC As UInt32
        Public Record_Dev As UInt32
        Public RecordSvaeMode As UInt32
        Public RecordTime As UInt32
        Public ShootSaveMode As UInt32    '0 ftp 1 pic 2 双 

        Public ShootChns As UInt32
        Public ShootNum As UInt32    '拍照的张数
        Public ShootInterval As Single   'A拍照间隔--单位秒(以小数形式出现), 0表示不隔  
        Public EMail As UInt32
        Public Reserved As UInt32
    End Structure

    ''' <summary>
    ''' VIDEO_MOTION_CONFIG takes 120 bytes. DetectTest ends at offset 6, one padding byte puts the
    ''' UInt32 DetectArea at 8 to 79, and the 40-byte schedule follows at 80.
    ''' </summary>
    Public Structure VIDEO_MOTION_CONFIG

        Public DetectLevel As Byte     '1--9级
        Public DetectOpen As Byte      '0:关闭侦测 1:开启侦测
        Public AutoClearTime As UInt16 '1--99秒,0不自动清除
        Public Output As Byte          '0:不输出 1:输出
        Public Record As Byte          '0:不录像 1:录像
        Public DetectTest As Byte      '0:不实时检测 1:实时检测
        ''' <summary>
        ''' DetectArea is 18 UInt32 values, 72 bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=18)> Public DetectArea() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable() As TIME_SEGMENT
    End Structure

    ''' <summary>
    ''' VIDEOMOTION_CONFIG_NEW totals 388 bytes: 12 + 72 (nine AREA_RECT) + 128 (two schedules) + 48
    ''' (linkage) + 128 reserved.
    ''' </summary>
    Public Structure VIDEOMOTION_CONFIG_NEW
        Public dwSize As UInt32
        Public DetectLevel As UInt32      '1--9级
        Public DetectOpen As UInt32       '0:关闭侦测 1:开启侦测

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)> Public DetectArea() As AREA_RECT
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable1() As TIME_SEGMENT_NEW
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable2() As TIME_SEGMENT_NEW
        Public stAlarmLink As ALARM_LINKAGE
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=128)> Public reseved() As Byte

    End Structure

    ''' <summary>
    ''' TIME_SEGMENT is five single bytes with no padding. Eight of them take 40 bytes.
    ''' </summary>
    Public Structure TIME_SEGMENT

        Public bDetectOpen As Byte
        Public nBgnHour As Byte
        Public nBgnMinute As Byte
        Public nEndHour As Byte
        Public nEndMinute As Byte

    End Structure
    ''' <summary>
    ''' TIME_SEGMENT_NEW widens the switch to a UInt32, making each entry 8 bytes and an eight-entry
    ''' table 64 bytes. TIME_SEGMENT and TIME_SEGMENT_NEW tables cannot be swapped for each other.
    ''' </summary>
    Public Structure TIME_SEGMENT_NEW

        Public bDetectOpen As UInt32
        Public nBgnHour As Byte
        Public nBgnMinute As Byte
        Public nEndHour As Byte
        Public nEndMinute As Byte
    End Structure

    ''' <summary>
    ''' COM_CONFIG is a UInt32 followed by four bytes, 8 bytes in all. DD_COM_CONFIG has the
    ''' identical layout.
    ''' </summary>
    Public Structure COM_CONFIG

        Public Baudrate As UInt32
        Public Databit As Byte       '7 OR 8
        Public Stopbit As Byte       '1 OR 2
        Public CheckType As Byte     '0:没有校验; 1:奇校验; 2: 偶校验
        Public Flowctrl As Byte      '0: 没有流控; 1:有流控

    End Structure

    ''' <summary>
    ''' YUNTAI_INFO is a 33-character Name, 3 padding bytes so ComSet starts at 36, then the 8-byte
    ''' COM_CONFIG, 44 bytes in total.
    ''' </summary>
    Public Structure YUNTAI_INFO
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=YUNTAI_NAME_LEN + 1)> Public Name() As Char
        Public ComSet As COM_CONFIG
    End Structure

    ''' <summary>
    ''' DDNS_SET takes 88 bytes: bDdnsStart 0, szDdnsIP 4 to 36, padding to 40, dwDdnsPort 40,
    ''' szDdnsName 44 to 76, padding to 80, dwMapWebPort 80 and dwMapDataPort 84.
    ''' </summary>
    Public Structure DDNS_SET
        Public bDdnsStart As Integer
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public szDdnsIP() As Char
        Public dwDdnsPort As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public szDdnsName() As Char
        Public dwMapWebPort As UInt32
        Public dwMapDataPort As UInt32
    End Structure

    ''' <summary>
    ''' The computed offsets include RT8139MAC at 22, PppoeName at 30, PppoePass at 63 and
    ''' PppoeTimes at 80. Later come DdnsIP at 142, DNSHostIP at 184, ConnectCenterIP at 192, dn at
    ''' 240 and sysByname at 246. The total is 280 bytes. Changing any of the Char lengths moves
    ''' every field after it.
    ''' </summary>
    Public Structure NET_CONFIG

        Public IPAddr As UInt32
        Public SubNetMask As UInt32
        Public GateWay As UInt32
        Public ComPortNo As UInt16
        Public WebPortNo As UInt16
        Public MultiCastIPAddr As UInt32
        Public MultiCastPortNo As UInt16
        ''' <summary>
        ''' RT8139MAC holds the six bytes of the adapter's MAC address.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)> Public RT8139MAC() As Byte
        Public DHCP As Byte
        Public PppoeOpen As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=PPPPOE_NAME_LEN + 1)> Public PppoeName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=PPPPOE_PASSWD_LEN + 1)> Public PppoePass() As Char
        Public PppoeTimes As UInt32
        Public PppoeIPAddr As UInt32
        Public DdnsOpen As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public DdnsName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_PASS_LEN + 1)> Public DdnsPass() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public DdnsIP() As Char
        Public DdnsPortNo As UInt16
        Public DdnsMapWebPort As UInt16
        Public DdnsMapDataPort As UInt16
        Public DNSHostIP As UInt32        'SERVER 地址,可以为DDNS地址或中转地址
        Public ConnectCenter As Integer   '0--不使用连接中心; 1--使用连接中心
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public ConnectCenterIP() As Char
        Public ConnectCenterPort As UInt16
        Public appFunction As UInt16
        Public tcpSendInterval As Byte     '0~255秒,0为不发送,缺省为0
        Public udpSendInterval As Byte     '0~255秒,0为不发送,缺省为0
        Public PacketMTU As UInt16         '包大小 (200--1400)
        Public CaptureMode As Byte '0不用抓包 1用本端口抓包 2 用别的端口
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public CapturePort() As Byte
        Public dn As UInt32
        Public DdnsPortNo2 As UInt16
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public sysByname() As Char

        Public domainSetState As Byte                      '0--不用域名

    End Structure

    ''' <summary>
    ''' VIDEO_CONFIG takes 48 bytes. Quality ends at offset 8, three padding bytes put the Single
    ''' FrameRate at 12, the OSD bytes fill 16 to 21, and the 17-character Title fills 22 to 38. The
    ''' two trailing bytes end at 44, and the structure is padded to 48.
    ''' </summary>
    Public Structure VIDEO_CONFIG

        Public KeyInterval As UInt32
        Public Bitrate As UInt32
        Public Quality As Byte
        Public FrameRate As Single
        Public BitflowType As Byte     '码流类型,1为H264/0为标准码流
        Public DateOSD As Byte         '0:不输出 1:输出
        Public TimeOSD As Byte         '0:不输出 1:输出
        Public WeekOSD As Byte         '0:不输出 1:输出
        Public TitleOSD As Byte        '0:不输出 1:输出
        Public BitrateOSD As Byte      '0:不输出 1:输出
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=CAM_TITLE_LEN + 1)> Public Title() As Char
        Public Brightness As Byte
        Public Hue As Byte
        Public Saturation As Byte
        Public Contrast As Byte

        Public Protocol As Byte        '0--255
        Public YTAddr As Byte

    End Structure

    ''' <summary>
    ''' VIDEO_SIGNAL_CONFIG is six single bytes with no padding.
    ''' </summary>
    Public Structure VIDEO_SIGNAL_CONFIG
        Public ChannelNo As Byte
        Public ChannelNum As Byte
        Public Brightness As Byte
        Public Hue As Byte
        Public Saturation As Byte
        Public Contrast As Byte
    End Structure

    ''' <summary>
    ''' PICTURE_CONFIG is five UInt32 values plus 44 reserved bytes, 64 bytes in all.
    ''' </summary>
    Public Structure PICTURE_CONFIG
        Public dwSize As UInt32
        Public EncType As UInt32   '编码方式
        Public EncFormat As UInt32 '编码格式
        Public Width As UInt32    '宽度
        Public Height As UInt32  '长度
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=44)> Public Reserved() As Byte

    End Structure

    ''' <summary>
    ''' HH_VENC_CTRL_ST is ten 4-byte fields plus eight reserved UInt32 values, 72 bytes in all.
    ''' FrameRate is a Single, while VIDEO_CONFIG holds it the same way but next to a Byte.
    ''' </summary>
    Public Structure HH_VENC_CTRL_ST
        Public Open As UInt32  '打开标志
        Public EncType As UInt32   '编码方式
        Public EncFormat As UInt32 '编码格式
        Public Width As UInt32    '宽度
        Public Height As UInt32  '长度
        Public KeyInterval As UInt32  '关键帧间隔
        Public Bitrate As UInt32  '码率
        Public FrameRate As Single  '帧率
        Public BitflowType As UInt32  '码流类型,1为H264/0为标准码流
        Public Quality As UInt32  '质量
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public Reserved() As UInt32
    End Structure

    ''' <summary>
    ''' HH_OSD_CTRL_ST is a UInt32 and two UInt16 values, 8 bytes in all.
    ''' </summary>
    Public Structure HH_OSD_CTRL_ST
        Public Show As UInt32  'osd是否叠加, 0不叠加, 1叠加
        Public X As UInt16   'x标,参照分辨率1280*720
        Public Y As UInt16   'Y坐标,参照分辨率1280*720

    End Structure

    ''' <summary>
    ''' VIDEO_CONFIG_NEW totals 356 bytes. dwSize and the two encoder blocks end at 148, the picture
    ''' block at 212, and the five OSD blocks at 252. Title then fills 252 to 315, the four colour
    ''' bytes take 316 to 319, Protocol and YTAddr take 320 to 323, the four mt bytes take 324 to
    ''' 327, and 28 reserved bytes finish it.
    ''' </summary>
    Public Structure VIDEO_CONFIG_NEW

        Public dwSize As UInt32
        Public stMainVEncCtrl As HH_VENC_CTRL_ST   '主码流编码控制
        Public stMinVEncCtrl As HH_VENC_CTRL_ST   '子码流编码控制
        Public stPictureCfg As PICTURE_CONFIG '抓拍图片配置
        Public stDateOSD As HH_OSD_CTRL_ST    '日期
        Public stTimeOSD As HH_OSD_CTRL_ST    '时间
        Public stWeekOSD As HH_OSD_CTRL_ST    '星期
        Public stTitleOSD As HH_OSD_CTRL_ST    '标题
        Public stBitrateOSD As HH_OSD_CTRL_ST   '码率
        ''' <summary>
        ''' Title is a Byte array, not a Char array, so the marshaler copies it unchanged. The
        ''' caller does its own text encoding, for example with Encoding.GetBytes, and pads the
        ''' array to 64 entries.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=CAM_TITLE_LEN_NEW)> Public Title() As Byte

        Public Brightness As Byte   '亮度,0~255
        Public Hue As Byte   '色调,0~255
        Public Saturation As Byte   '照饱和度,0~255
        Public Contrast As Byte   '对比度,0~255

        ''' <summary>
        ''' Protocol and YTAddr are UInt16 here but Byte in VIDEO_CONFIG. Copying between the two
        ''' structures needs an explicit conversion.
        ''' </summary>
        Public Protocol As UInt16     '0--255
        Public YTAddr As UInt16      '0--255
        Public mtClear As Byte
        Public mtRed As Byte
        Public mtBlue As Byte
        Public mtGamma As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=28)> Public reseved() As Byte
    End Structure

    ''' <summary>
    ''' PAN_CTRL is six single bytes. PanCmd takes one of the YT_ values above.
    ''' </summary>
    Public Structure PAN_CTRL
        Public ChannelNo As Byte
        Public COMMNo As Byte
        Public PanType As Byte
        Public PanCmd As Byte
        Public Data1 As Byte
        Public Data2 As Byte

    End Structure

    ''' <summary>
    ''' COMM_CTRL takes 272 bytes: COMMNo, 3 padding bytes, COM_CONFIG at 4 to 11, DataLength at 12,
    ''' Data at 14 to 269, and 2 trailing padding bytes. Data always marshals all 256 bytes, and
    ''' DataLength says how many of them count, so it stays at or below 256.
    ''' </summary>
    Public Structure COMM_CTRL

        Public COMMNo As Byte
        Public COMConfig As COM_CONFIG
        Public DataLength As UInt16
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=256)> Public Data() As Byte

    End Structure

    ''' <summary>
    ''' COMM_DATA_NOTIFY uses the same pointer-sized header as the alarm notifications, followed by
    ''' the 272-byte COMM_CTRL.
    ''' </summary>
    Public Structure COMM_DATA_NOTIFY

        Public hLogonServer As IntPtr
        Public dwClientID As UInt32
        Public dwServerIP As UInt32
        Public dwServerPort As UInt32
        Public commCtrl As COMM_CTRL

    End Structure

    ''' <summary>
    ''' OUTPUT_CTRL is two single bytes, 2 bytes in all.
    ''' </summary>
    Public Structure OUTPUT_CTRL
        Public ChannelNo As Byte    '------输出口号
        Public Status As Byte       '------0截止,1导通

    End Structure

    Public Structure DEBUG_CONFIG
        Public Status As Byte

    End Structure

    ''' <summary>
    ''' TW2824_CTRL takes 36 bytes: three bytes, one padding byte, then eight reserved UInt32
    ''' values.
    ''' </summary>
    Public Structure TW2824_CTRL

        Public Page As Byte
        Public RegNo As Byte
        Public Data As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public nReserved() As UInt32

    End Structure

    ''' <summary>
    ''' DVS_DATE is seven single bytes. DVS_TIME adds millisecond for 8 bytes and is the one
    ''' embedded in LOG_ITEM_S and FIND_LOG_S.
    ''' </summary>
    Public Structure DVS_DATE

        Public year As Byte
        Public month As Byte
        Public day As Byte
        Public week As Byte
        Public hour As Byte
        Public minute As Byte
        Public second As Byte

    End Structure

    Public Structure DVS_TIME

        Public year As Byte
        Public month As Byte
        Public day As Byte
        Public week As Byte
        Public hour As Byte
        Public minute As Byte
        Public second As Byte
        Public millisecond As Byte
    End Structure

    ''' <summary>
    ''' DVS_CONFIG takes 48 bytes: the 33-character sysName and five bytes reach offset 38, and
    ''' padding puts sysID at 40 and sysVer at 44.
    ''' </summary>
    Public Structure DVS_CONFIG

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DVS_NAME_LEN + 1)> Public sysName() As Char
        Public sysInputNum As Byte
        Public sysType As Byte
        Public sysVideoFormat As Byte '0:QCIF 1:CIF 2:HD1
        Public sysLanguage As Byte
        Public sysStandard As Byte     '0:PAL制 1:NTSC制
        Public sysID As UInt32
        Public sysVer As UInt32
    End Structure

    ''' <summary>
    ''' Every array count here is a literal (4, 2, 5 and 36) rather than a MAX_ constant, so
    ''' changing those constants leaves DVS_Parameter unchanged.
    ''' </summary>
    Public Structure DVS_Parameter

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=33)> Public sysName() As Char
        Public sysInputNum As Byte
        Public sysType As Byte
        Public sysVideoFormat As Byte '0:QCIF 1:CIF 2:HD1
        Public sysLanguage As Byte
        Public sysStandard As Byte     '0:PAL制 1:NTSC制
        Public sysID As UInt32
        Public sysVer As UInt32

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sysVideo() As VIDEO_CONFIG
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sysVideoMotion() As VIDEO_MOTION_CONFIG
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sysVideoMask() As VIDEOMASK_CONFIG
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sysVideoLose() As VIDEOLOSE_CONFIG

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sysAudio() As AUDIO_CONFIG
        Public sysNet As NET_CONFIG
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)> Public sysCom() As COM_CONFIG
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sysSensor() As SENSOR_CONFIG
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)> Public sysUser() As USER_CONFIG

        Public YunTaiProtocolNum As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=36)> Public YunTaiInfo() As YUNTAI_INFO
    End Structure


    ''' <summary>
    ''' dwSize comes first. With the 36-character sysName at 4 to 39 and four Byte fields at 40 to
    ''' 43, sysStandard starts at 44 and needs no padding. Every nested structure follows in order,
    ''' so an error in any of them shifts userData, YunTaiInfo and reserved at the end.
    ''' </summary>
    Public Structure DVS_Parameter_New

        Public dwSize As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DVS_NAME_LEN + 4)> Public sysName() As Char

        Public sysInputNum As Byte
        Public sysType As Byte
        Public sysVideoFormat As Byte '0:QCIF 1:CIF 2:HD1
        Public sysLanguage As Byte
        Public sysStandard As UInt32     '0:PAL制 1:NTSC制
        Public sysID As UInt32
        Public sysVer As UInt32

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sysVideo() As VIDEO_CONFIG_NEW
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sysVideoMotion() As VIDEOMOTION_CONFIG_NEW
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sysVideoMask() As VIDEOMASK_CONFIG_NEW
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sysVideoLose() As VIDEOLOSE_CONFIG_NEW

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sysAudio() As AUDIO_CONFIG
        Public sysNet As NET_CONFIG
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)> Public sysCom() As COM_CONFIG
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sysSensor() As SENSOR_CONFIG_NEW
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)> Public sysUser() As USER_CONFIG


        '新增扩展信息
        Public sysExtConfig As EXTINFO_CONFIG_NEW

        '-----新增磁盘信息
        Public DiskInfo As DISK_INFO

        '新增定时录像信息
        Public TimerRecordCfg As TIMER_RECORD_CONFIG
        '-新增定时抓拍信息
        Public TimerShootCfg As TIMER_SHOOT_CONFIG
        '新增远红外配置信息
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public rfAlarmCfg() As RF_ALARM_CONFIG '先定8个
        '新增网络报警
        Public netAlarmCfg As NET_ALARM_CONFIG
        Public userData As USERDATA_CONFIG

        ''' <summary>
        ''' YunTaiProtocolNum is a UInt32 here but a Byte in DVS_Parameter, and YunTaiInfo holds 4
        ''' entries instead of 36.
        ''' </summary>
        Public YunTaiProtocolNum As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public YunTaiInfo() As YUNTAI_INFO
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=256)> Public reserved() As Byte
    End Structure

    ''' <summary>
    ''' USER_CONFIG is Level followed by two 17-character arrays, 38 bytes padded to 40.
    ''' </summary>
    Public Structure USER_CONFIG

        Public Level As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=USER_NAME_LEN + 1)> Public Name() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=USER_PASSWD_LEN + 1)> Public Password() As Char
    End Structure

    ''' <summary>
    ''' USER_DETAIL takes 56 bytes. The two names end at offset 42, two padding bytes put
    ''' protocolType at 44, and clientIP and clientPort follow at 48 and 52.
    ''' </summary>
    Public Structure USER_DETAIL

        Public bLogon As Integer
        Public Level As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=USER_NAME_LEN + 1)> Public Name() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=USER_PASSWD_LEN + 1)> Public Password() As Char
        Public protocolType As NET_PROTOCOL_TYPE
        Public clientIP As UInt32
        Public clientPort As UInt32
    End Structure

    ''' <summary>
    ''' USER_INFO totals 8 + 86 × 56 = 4824 bytes. The 86 is a literal, not tied to MAX_USER_NUM or
    ''' MAX_LOGON_NUM.
    ''' </summary>
    Public Structure USER_INFO

        Public dwLogonNum As UInt32
        Public dwPreviewNum As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=86)> Public userDetail() As USER_DETAIL
    End Structure

    '20110314 新增扩展信息

    Public Structure NTP_CONFIG
        ''' <summary>
        ''' ntpTimeZone is unsigned but documented as -12 to +12. A negative zone has to be stored
        ''' as its bit pattern: for example, -8 becomes 4294967288 (&amp;HFFFFFFF8). CUInt(-8)
        ''' throws an OverflowException, so the conversion has to go through the bits, for example
        ''' with BitConverter. NTP_CONFIG totals 40 bytes.
        ''' </summary>
        Public ntpOpen As UInt32        '是否打开
        Public ntpTimeZone As UInt32    '时区 (-12--- +12)
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DOMAIN_NAME_LEN)> Public ntpHost() As Char
    End Structure

    ''' <summary>
    ''' UPNP_CONFIG takes 16 bytes. upnpHost is a UInt32 at offset 8, after two UInt16 values and
    ''' two bytes.
    ''' </summary>
    Public Structure UPNP_CONFIG
        Public upnpOpen As UInt16       '0不打开1打开
        Public upnpEthNo As Byte       '0有线网络1无线网络
        Public upnpMode As Byte        '0自动设置1手动设置
        Public upnpPortWeb As UInt16     '设置工作时WEB端口(手动时有效)
        Public upnpPortData As UInt16    '设置工作时DATA端口(手动时有效) 
        Public upnpHost As UInt32        '名字
        Public upnpStatusWeb As UInt16   '连接请求(WEB端口) (读)
        Public upnpStatusData As UInt16  '连接请求(data端口) （读)
    End Structure
    ''' <summary>
    ''' MEDIA_SERVER is two bytes followed by three UInt16 values, 8 bytes in all.
    ''' </summary>
    Public Structure MEDIA_SERVER

        Public bRtspOpen As Byte '0关闭 1打开
        Public bMmsOpen As Byte '0关闭 1打开
        Public rtspPort As UInt16
        Public mmsPort As UInt16
        Public res As UInt16
    End Structure


    ''' <summary>
    ''' GPS_INFO takes 24 bytes. serverIP lands at offset 4, and phoneNum's 11 bytes plus res's 3
    ''' fill 10 to 23.
    ''' </summary>
    Public Structure GPS_INFO
        Public bGpsOpen As Byte
        Public gpsStatus As Byte
        Public serverPort As UInt16
        Public serverIP As UInt32
        Public bGpsOSD As Byte
        Public gpsPlatform As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=11)> Public phoneNum() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=3)> Public res() As Byte
    End Structure

    ''' <summary>
    ''' FTP_CONFIG holds two identical server entries of 196 bytes each, plus 32 reserved bytes, 424
    ''' bytes in all.
    ''' </summary>
    Public Structure FTP_CONFIG
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=64)> Public ftpURL() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=64)> Public ftpPath() As Char
        Public ftpPort As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public ftpUser() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public ftpPsw() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=64)> Public ftpURL2() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=64)> Public ftpPath2() As Char
        Public ftpPort2 As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public ftpUser2() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public ftpPsw2() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public res() As Byte
    End Structure

    ''' <summary>
    ''' MAIL_CONFIG totals 436 bytes: nine 32-character fields (288), the mail switches and arrays
    ''' ending at 352, subject and text ending at 416, two UInt32 values, three UInt16 values and 6
    ''' reserved bytes.
    ''' </summary>
    Public Structure MAIL_CONFIG
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public smtpServer() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public pop3Server() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public fromMailAddr() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public toMailAddr() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public ccMailAddr() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public smtpUser() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public smtpPassword() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public pop3User() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public pop3Password() As Char
        Public motionMailOpen As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public motionMail() As UInt32
        Public sensorMailOpen As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public sensorMail() As UInt32
        Public viloseMailOpen As UInt32
        Public timeMailOpen As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public timeVideoMail() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public subjectMail() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public textMail() As Char
        Public sendMailCount As UInt32
        Public sendNow As UInt32
        Public smtpPort As UInt16
        Public popPort As UInt16
        Public protocolType As UInt16
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)> Public res() As Byte
    End Structure

    ''' <summary>
    ''' Each array is MAX_OUTPUT_NUM × 18 = 72 bytes, which makes four 18-byte names. The names are
    ''' raw bytes, so the caller encodes and decodes the text.
    ''' </summary>
    Public Structure ALARM_INOUT_NAME
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_OUTPUT_NUM * 18)> Public alarmInName As Byte()
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_OUTPUT_NUM * 18)> Public alarmOutName As Byte()
    End Structure

    ''' <summary>
    ''' WF_NET_CONFIG totals 128 bytes. macAddress sits at 28, the two length bytes at 34 and 35,
    ''' the two 34-character arrays at 36 and 70, the three UInt32 values at 104, and the type bytes
    ''' and reserve fill 116 to 127. ssidLen and pswLen give how many characters of the 34-slot
    ''' arrays are in use.
    ''' </summary>
    Public Structure WF_NET_CONFIG

        Public dwSize As UInt32
        Public wfOpen As UInt16       '无线网络配置开关 0关闭，1开启
        Public dhcpOpen As UInt16     'DHCP开关 1打开
        Public ipAddress As UInt32      '无线网络地址
        Public subMask As UInt32
        Public gateWay As UInt32
        Public dnsIP1 As UInt32
        Public dnsIP2 As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)> Public macAddress() As Byte
        Public ssidLen As Byte    'ssid长度
        Public pswLen As Byte     'psw长度
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=34)> Public ssidName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=34)> Public pswText() As Char
        Public channel As UInt32  'DVS保存信道用
        Public bps As UInt32      'DVS保存速率用
        Public type As UInt32     'DVS保存wextype用
        Public wfAuthType As Byte
        Public wfEncType As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=10)> Public reserve() As Byte
    End Structure


    ''' <summary>
    ''' The four arrays are parallel, so index i describes the same destination in each. SEND_DEST
    ''' totals 4 × 16 + 16 = 80 bytes.
    ''' </summary>
    Public Structure SEND_DEST

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public dwSet() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public dwStreamSend() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public dwStreamDestIP() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public dwStreamDestPort() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=16)> Public res() As Byte
    End Structure


    ''' <summary>
    ''' EXTINFO_CONFIG ends with recordConfig and diskInfo, while EXTINFO_CONFIG_NEW puts ftpCfg,
    ''' mediaServer and gpsInfo in their place. The two share only their first eight fields and
    ''' cannot be read as each other.
    ''' </summary>
    Public Structure EXTINFO_CONFIG
        Public nSize As UInt32
        Public ntpConfig As NTP_CONFIG
        Public upnpConfig As UPNP_CONFIG
        Public mailConfig As MAIL_CONFIG
        Public alarmInOutName As ALARM_INOUT_NAME
        Public wfConfig As WF_NET_CONFIG
        Public sendDest As SEND_DEST
        Public autoResetTime As AUTO_RESET_TIME
        Public recordConfig As RECORD_CONFIG
        Public diskInfo As DISK_INFO
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=28)> Public reserve() As Byte
    End Structure

    ''' <summary>
    ''' EXTINFO_CONFIG_NEW totals 1328 bytes. The eight shared fields end at offset 856, the
    ''' 424-byte FTP block follows, then the 8-byte media and 24-byte GPS blocks, and 16 reserved
    ''' bytes finish it.
    ''' </summary>
    Public Structure EXTINFO_CONFIG_NEW
        Public nSize As UInt32
        Public ntpConfig As NTP_CONFIG
        Public upnpConfig As UPNP_CONFIG
        Public mailConfig As MAIL_CONFIG
        Public alarmInOutName As ALARM_INOUT_NAME
        Public wfConfig As WF_NET_CONFIG
        Public sendDest As SEND_DEST

        Public autoResetTime As AUTO_RESET_TIME

        Public ftpCfg As FTP_CONFIG
        Public mediaServer As MEDIA_SERVER
        Public gpsInfo As GPS_INFO

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=16)> Public reserve() As Byte
    End Structure


    ''' <summary>
    ''' AUTO_RESET_TIME is five bytes plus three reserved, 8 bytes in all.
    ''' </summary>
    Public Structure AUTO_RESET_TIME
        Public open As Byte
        Public second As Byte
        Public minute As Byte
        Public hour As Byte
        Public week As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=3)> Public res() As Byte
    End Structure

    ''' <summary>
    ''' CH_RECORD_CONFIG is two UInt16 values plus two 40-byte TIME_SEGMENT tables, 84 bytes in all.
    ''' </summary>
    Public Structure CH_RECORD_CONFIG
        Public KeepTime As UInt16
        Public reserve As UInt16
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable1() As TIME_SEGMENT
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable2() As TIME_SEGMENT
    End Structure
    '新增定时录像
    Public Structure CH_TIMER_RECORD_CONFIG
        ''' <summary>
        ''' CH_TIMER_RECORD_CONFIG takes 140 bytes. The two UInt16 values and two reserved UInt32
        ''' values place the first TIME_SEGMENT_NEW table at offset 12.
        ''' </summary>
        Public KeepTime As UInt16
        Public RecordSvaeMode As UInt16 '存储方式, 0自动 1手动  (如果录像文件过大, 使用手动方式会自动分文件)

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)> Public reserve() As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable1() As TIME_SEGMENT_NEW
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable2() As TIME_SEGMENT_NEW
    End Structure

    '新增定时抓拍
    Public Structure CH_TIMER_SHOOT_CONFIG
        ''' <summary>
        ''' CH_TIMER_SHOOT_CONFIG also takes 140 bytes: 12 bytes of settings, including the Single
        ''' ShootInterval, then two 64-byte tables.
        ''' </summary>
        Public KeepTime As UInt16
        Public ShootSaveMode As UInt16    '0 ftp 1 pic 2 双

        Public ShootNum As UInt32    '拍照的张数
        Public ShootInterval As Single   'A拍照间隔--单位秒(以小数形式出现), 0表示不隔

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable1() As TIME_SEGMENT_NEW
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable2() As TIME_SEGMENT_NEW
    End Structure

    ''' <summary>
    ''' RECORD_CONFIG totals 2 + 22 + 4 × 84 = 360 bytes. ChRecordCfg is sized by MAX_AUDIO_NUM, so
    ''' changing the audio count also changes this recording array.
    ''' </summary>
    Public Structure RECORD_CONFIG
        Public PackageTime As Byte
        Public OverWrite As Byte  '是否覆盖  0覆盖 1不覆盖
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=22)> Public reserve() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_AUDIO_NUM)> Public ChRecordCfg() As CH_RECORD_CONFIG
    End Structure

    '新增定时录像
    Public Structure TIMER_RECORD_CONFIG
        ''' <summary>
        ''' TIMER_RECORD_CONFIG is a 32-byte header plus four 140-byte channel entries, 592 bytes in
        ''' all. Its channel count is also tied to MAX_AUDIO_NUM.
        ''' </summary>
        Public PackageTime As Byte
        Public OverWrite As Byte  '是否覆盖  0覆盖 1不覆盖
        Public MainVEnc As Byte  '0:子码流; 1:主码流
        Public CheckDisk As Byte  '0:不检查; 1:检查
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=28)> Public reserve() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_AUDIO_NUM)> Public ChRecordCfg() As CH_TIMER_RECORD_CONFIG
    End Structure

    '新增定时抓拍
    Public Structure TIMER_SHOOT_CONFIG
        ''' <summary>
        ''' TIMER_SHOOT_CONFIG is one byte plus 31 reserved, then four 140-byte entries, for the
        ''' same 592 bytes as TIMER_RECORD_CONFIG.
        ''' </summary>
        Public OverWrite As Byte  '是否覆盖  0覆盖 1不覆盖
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=31)> Public reserve() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_AUDIO_NUM)> Public ChShootCfg() As CH_TIMER_SHOOT_CONFIG
    End Structure

    'DVS磁盘定义----------------------------------------------------------------------------------------------------------------
    Public Structure DISK_INFO

        ''' <summary>
        ''' DISK_INFO totals 84 bytes. Only the first DiskNum of the eight per-disk entries carry
        ''' data.
        ''' </summary>
        Public DiskNum As UInt32 ' 硬盘的个数
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public DiskType() As Byte ' 硬盘类型（1: IDE 2: SATA）
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public TotalSize() As UInt32 ' 硬盘大小：M Bytes
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public FreeSize() As UInt32 ' 硬盘空间大小：M Bytes
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public Reserved() As Byte
    End Structure

    ' 磁盘管理
    Public Structure DISK_MANAGE

        ''' <summary>
        ''' DISK_MANAGE is 128 bytes, Cmd and Data followed by 126 reserved bytes.
        ''' </summary>
        Public Cmd As Byte ' 命令（0xA5: 保留所有录象并自动覆盖 0x5A: 禁止所有录象 0x00: 恢复录象 0x01: 保留最新的七天录象 0x02: 保留最新的十五天录象 0x03:  保留最新的三十天录象）
        Public Data As Byte ' 不用
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=126)> Public Reserved() As Byte
    End Structure

    ''' <summary>
    ''' DISK_FORMAT_PROCESS is eight UInt32 values, 32 bytes in all.
    ''' </summary>
    Public Structure DISK_FORMAT_PROCESS

        Public DiskType As UInt32
        Public Status As UInt32 ' 格式化状态
        Public Process As UInt32 ' 格式化进程（百分比）
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)> Public Reserved() As UInt32
    End Structure

    '------------------------------纯视频支持状态--------------------------------------------------
    Public Structure AUDIO_CONFIG

        ''' <summary>
        ''' AUDIO_CONFIG is four bytes followed by two UInt32 values, 12 bytes in all.
        ''' </summary>
        Public Open As Byte 'BOOL
        Public MicOrLine As Byte ' 0:MIC; 1:Line-in
        Public resver As Byte
        Public Type As Byte '0:g723，1:g726
        Public Bitrate As UInt32
        Public SampleBitrate As UInt32
    End Structure

    ''' <summary>
    ''' VIDEOLOSE_CONFIG takes 6 bytes: three bytes, one padding byte, then AutoClearTime at offset
    ''' 4.
    ''' </summary>
    Public Structure VIDEOLOSE_CONFIG
        Public DetectOpen As Byte '0:关闭侦侧 1:开启侦测 
        Public Output As Byte '0:不输出 1:输出 
        Public Record As Byte '0:不录像 1:录像 
        Public AutoClearTime As UInt16
    End Structure

    ''' <summary>
    ''' VIDEOLOSE_CONFIG_NEW is 8 + 48 + 32 = 88 bytes. NET_ALARM_CONFIG has the same field sizes in
    ''' the same order.
    ''' </summary>
    Public Structure VIDEOLOSE_CONFIG_NEW

        Public dwSize As UInt32
        Public DetectOpen As UInt32   '0:关闭侦侧 1:开启侦测 

        Public stAlarmLink As ALARM_LINKAGE
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public reseved() As Byte
    End Structure


    ''' <summary>
    ''' VIDEOMASK_CONFIG takes 76 bytes. MaskOpen is followed by 3 padding bytes so the UInt32
    ''' MaskArea starts at offset 4.
    ''' </summary>
    Public Structure VIDEOMASK_CONFIG
        Public MaskOpen As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=18)> Public MaskArea() As UInt32
    End Structure

    ''' <summary>
    ''' AA fills bytes 1 to 3, so MaskArea starts at offset 4 and the total is 76 bytes, the same as
    ''' VIDEOMASK_CONFIG. Without AA, the 2-byte alignment of AREA_RECT would place MaskArea at
    ''' offset 2 instead.
    ''' </summary>
    Public Structure VIDEOMASK_CONFIG_NEW
        Public MaskOpen As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=3)> Public AA() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)> Public MaskArea As AREA_RECT()
    End Structure

    '远红外传感器
    Public Structure RF_KEY_CONFIG
        ''' <summary>
        ''' RF_KEY_CONFIG is four signed bytes plus 32 reserved signed bytes, 36 bytes in all.
        ''' </summary>
        Public rf_close As SByte
        Public rf_help_key As SByte
        Public rf_alarm_noset As SByte
        Public rf_disconnect_vidio As SByte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public rf_res As SByte()
    End Structure

    ''' <summary>
    ''' Each schedule table has eight TIME_SEGMENT_NEW entries, and the total matches
    ''' SENSOR_CONFIG_NEW at 220 bytes.
    ''' </summary>
    Public Structure RF_ALARM_CONFIG

        Public dwSize As UInt32
        Public SensorType As UInt32    'BOOL 0低动作 0 1高动作 1
        Public DetectOpen As UInt32      '0:关闭侦测 1:开启侦测
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable1() As TIME_SEGMENT_NEW
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public tSchTable2() As TIME_SEGMENT_NEW

        Public stAlarmLink As ALARM_LINKAGE

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public reseved() As Byte
    End Structure

    '网络报警
    Public Structure NET_ALARM_CONFIG
        ''' <summary>
        ''' NET_ALARM_CONFIG has no schedule tables, only the switch, the 48-byte linkage and 32
        ''' reserved bytes, 88 bytes in all.
        ''' </summary>
        Public dwSize As UInt32
        Public DetectOpen As UInt32 '0:关闭侦测 1:开启侦测

        Public stAlarmLink As ALARM_LINKAGE
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32)> Public reseved() As Byte
    End Structure

    '新增PING服务器检测
    Public Structure PING_CONFIG
        ''' <summary>
        ''' The three switches are four-byte Integers holding 0 or 1. PING_CONFIG totals 20 + 64 =
        ''' 84 bytes.
        ''' </summary>
        Public bPingOpen As Integer '0:关闭检测 1:打开检测
        Public bDisconnectReboot As Integer ' 0: 检测不到不重新启动 1: 检测不到重新启动
        Public bDisconnectAlarm As Integer ' 0: 检测不到不报警 1: 检测不到报警

        Public dwPingNum As UInt32 ' Ping的次数, 2---5
        Public dwPingPeriod As UInt32 ' Ping的时间间隔, 1, 2, 5, 10, 30, 60分钟或60的倍数, 单位秒
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=64)> Public szPingServer() As Char ' PING的目标服务器
    End Structure

    ''' <summary>
    ''' LOG_ITEM_S is three UInt32 values, the 8-byte DVS_TIME and a 12-character note, 32 bytes in
    ''' all.
    ''' </summary>
    Public Structure LOG_ITEM_S
        Public nSize As UInt32
        Public nAlarmType As UInt32  '报警类型
        Public nChn As UInt32
        Public tAlarmTime As DVS_TIME  '报警时间
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=12)> Public szNote() As Char '报警信息
    End Structure

    ''' <summary>
    ''' FIND_LOG_S is three UInt32 values and two 8-byte DVS_TIME values, 28 bytes in all.
    ''' </summary>
    Public Structure FIND_LOG_S
        Public nSize As UInt32
        Public nSelectMode As UInt32  '查询方式   1:按时间方式选择  2:按报警信息选择
        Public nType As UInt32 '配合模式:
        Public stStartTime As DVS_TIME  '开始时间
        Public stEndTime As DVS_TIME    '结束时间
    End Structure

    ''' <summary>
    ''' USERDATA_CONFIG totals 256 bytes. nDataLen counts the used part of the 252-byte array, so it
    ''' stays between 0 and 252.
    ''' </summary>
    Public Structure USERDATA_CONFIG
        Public nDataLen As Int32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=252)> Public userData As Byte()
    End Structure

    ''' <summary>
    ''' EXT_DATA_CONFIG is three UInt32 values plus 512 characters, 524 bytes in all. nDataLen
    ''' counts the used part of szData.
    ''' </summary>
    Public Structure EXT_DATA_CONFIG
        Public nSize As UInt32
        Public nType As UInt32
        Public nDataLen As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=512)> Public szData() As Char
    End Structure

    ''' <summary>
    ''' HH_DOOM_AUTOSCAN is 16 preset bytes, 16 UInt16 keep times and 8 characters, 56 bytes in all.
    ''' </summary>
    Public Structure HH_DOOM_AUTOSCAN
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=16)> Public nPresetNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=16)> Public nKeepTime() As UInt16
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public szReserved() As Char
    End Structure

    ''' <summary>
    ''' HH_DOOM_CONFIG totals 248 bytes. The three UInt32 priority values sit at 20 to 31, twelve
    ''' single bytes fill 32 to 43, the two 56-byte scans fill 44 to 155, the five 8-byte schedule
    ''' entries fill 156 to 195, and 52 reserved characters finish it.
    ''' </summary>
    Public Structure HH_DOOM_CONFIG
        Public dwSize As UInt32
        Public bZoomSpeed As Byte
        Public bFocusManl As Byte
        Public bIrisCtrl As Byte
        Public bAWB As Byte
        Public nAWBRed As UInt16
        Public nAWBBlue As UInt16
        Public bBLC As Byte
        Public nBLCValue As Byte
        Public bWDRMode As Byte
        Public bMirror As Byte
        Public bImageMode As Byte
        Public bIRCFMode As Byte
        Public bIRLight As Byte
        Public nPgmAE As Byte
        Public nShutterPriValue As UInt32
        Public nExposurePriValue As UInt32
        Public nAGCPriValue As UInt32
        Public nVideoHZ As Byte
        Public bAutoFlip As Byte
        Public bAutoSpeed As Byte
        Public bManualLimit As Byte
        Public bScanLimit As Byte
        Public bAux1 As Byte
        Public bAux2 As Byte
        Public nHSpeed As Byte
        Public nVSpeed As Byte
        Public nWatchMode As Byte
        Public nWatchTime As Byte
        Public nReserved As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)> Public szDoomAutoScan() As HH_DOOM_AUTOSCAN
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)> Public tSchTable() As TIME_SEGMENT_NEW
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=52)> Public szReserved() As Char
    End Structure

    ''' <summary>
    ''' HH_SERVER_INFO starts with a pointer-sized hServer, so every later offset depends on process
    ''' bitness. HHNET_ReadServerInfo fills it in place through ByRef.
    ''' </summary>
    Public Structure HH_SERVER_INFO

        Public hServer As IntPtr '//server handle
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_IP_NAME_LEN + 1)> Public szServerIP() As Char
        Public nServerPort As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DVS_NAME_LEN + 1)> Public szDeviceName() As Char
        Public nDeviceID As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserPassword() As Char
        Public dwClientID As UInt32
        Public logonStatus As CONNECT_STATUS
        Public nVersion As UInt32      '//预留,目前未用
        Public nLogonID As UInt32
        Public nPriority As UInt32     '//登录顺序号
        Public nServerChannelNum As UInt32  '//视频通道
        Public nLanguageNo As UInt32
        Public nMachineType As DVS_MACHINE_TYPE '//1:NVS1; 2:NVS2
        Public bPalStandard As Integer    '//0:PAL; 1:NTSC
        Public nMulticastAddr As UInt32
        Public nMulticastPort As UInt32


        ''' <summary>
        ''' avInformation holds MAX_AUDIO_NUM HHAV_INFO entries.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_AUDIO_NUM)> Public avInformation() As HHAVDefine.HHAV_INFO
    End Structure

    ''' <summary>
    ''' HHNET_ReadChannelInfo fills this structure through ByRef, so every field is copied back from
    ''' native memory, including the delegate field funcStreamCallback and the context pointer.
    ''' </summary>
    Public Structure HH_CHANNEL_INFO
        Public hOpenChannel As IntPtr '//channel handle
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_IP_NAME_LEN + 1)> Public szServerIP() As Char
        Public nServerPort As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DVS_NAME_LEN + 1)> Public szDeviceName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserPassword() As Char
        '//logon information
        Public dwClientID As UInt32
        Public openStatus As CONNECT_STATUS
        Public nVersion As UInt32
        Public nOpenID As UInt32
        Public nPriority As UInt32
        '//open information
        Public nOpenChannelNo As UInt32

        Public nMulticastAddr As UInt32
        Public nMulticastPort As UInt32
        Public avInformation As HHAVDefine.HHAV_INFO
        Public encodeVideoType As HHAVDefine.ENCODE_VIDEO_TYPE


        Public protocolType As NET_PROTOCOL_TYPE
        Public funcStreamCallback As ChannelStreamCallback
        Public pCallbackContext As IntPtr

        Public dwDeviceID As UInt32

    End Structure

    ''' <summary>
    ''' HH_PICTURE_INFO follows HH_CHANNEL_INFO up to nMulticastPort. The stream fields are then
    ''' replaced by picture width, height, bit depth and format, and the delegate field is a
    ''' PictureCallback.
    ''' </summary>
    Public Structure HH_PICTURE_INFO
        Public hOpenChannel As IntPtr '//channel handle
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_IP_NAME_LEN + 1)> Public szServerIP() As Char
        Public nServerPort As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DVS_NAME_LEN + 1)> Public szDeviceName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserPassword() As Char
        '//logon information
        Public dwClientID As UInt32
        Public openStatus As CONNECT_STATUS
        Public nVersion As UInt32
        Public nOpenID As UInt32
        Public nPriority As UInt32
        '//open information
        Public nOpenChannelNo As UInt32

        Public nMulticastAddr As UInt32
        Public nMulticastPort As UInt32

        Public nPicWidth As UInt32
        Public nPicHeight As UInt32
        Public nPicBits As UInt32
        Public picFormatType As Integer '//0:JPEG 1:BMP

        Public protocolType As NET_PROTOCOL_TYPE
        Public funcStreamCallback As PictureCallback
        Public pCallbackContext As IntPtr

        Public dwDeviceID As UInt32
    End Structure

    ''' <summary>
    ''' HH_TALK_INFO is filled by HHNET_TalkReadInfo. Its four trailing UInt32 values describe the
    ''' talk audio's encoding, channels, bit depth and sample rate.
    ''' </summary>
    Public Structure HH_TALK_INFO

        Public hServer As IntPtr   '//server handle
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_IP_NAME_LEN + 1)> Public szServerIP() As Char
        Public nServerPort As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DVS_NAME_LEN + 1)> Public szDeviceName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserPassword() As Char
        '//logon information
        Public version As UInt32         '//预留,目前未用
        Public pTalkContext As IntPtr
        Public nMachineType As UInt32 '//1:NVS1; 2:NVS2
        Public logonStatus As CONNECT_STATUS
        Public nAudioEncodeType As UInt32
        Public nAudioChannels As UInt32
        Public nAudioBits As UInt32
        Public nAudioSamples As UInt32
    End Structure

    ''' <summary>
    ''' HH_BROADCAST_USER holds several native handles (hBroadcastUser, hSock, pPar and
    ''' hEventSigExist). Each is pointer-sized, so this layout also depends on bitness.
    ''' </summary>
    Public Structure HH_BROADCAST_USER
        Public hBroadcastUser As IntPtr
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_IP_NAME_LEN + 1)> Public szServerIP() As Char
        Public port As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DVS_NAME_LEN + 1)> Public szDeviceName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserPassword() As Char
        Public bConnect As Integer   '0 NO , 1 connect
        Public hSock As IntPtr
        Public pPar As IntPtr

        Public machineType As UInt32
        Public audioType As HHAVDefine.ENCODE_VIDEO_TYPE
        Public hEventSigExist As IntPtr    '退出的信号
    End Structure

    ''' <summary>
    ''' HH_PERCENT_NOTIFY is a pointer-sized handle followed by two UInt32 values.
    ''' </summary>
    Public Structure HH_PERCENT_NOTIFY
        Public hLogon As IntPtr
        Public dwClientID As UInt32
        Public dwPercent As UInt32
    End Structure

    ''' <summary>
    ''' HH_FILE_INFO takes 432 bytes. The 260-character name and 129-character address end at 388, a
    ''' padding byte puts wServerPort at 390, and the names follow at 392. Three padding bytes then
    ''' place bRelay at 428.
    ''' </summary>
    Public Structure HH_FILE_INFO

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_PATH)> Public szFileName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_IP_NAME_LEN + 1)> Public szServerIP() As Char
        Public wServerPort As UInt16
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserPassword() As Char

        Public bRelay As Integer
    End Structure

    ''' <summary>
    ''' HHNET_SearchRecNVS takes this structure ByVal, so a copy is marshaled for the call and
    ''' nothing is written back. The delegate still has to stay referenced for as long as results
    ''' may arrive.
    ''' </summary>
    Public Structure HH_SEARCH_REC_NVS
        Public dwClientID As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=11)> Public [Date]() As Byte
        Public recType As Byte
        Public funcSearchRecNvsCallback As SearchRecNVSCallback
    End Structure

    ''' <summary>
    ''' HHNET_SearchRecFile also takes this structure ByVal. szDir and the two 6-byte times are raw
    ''' bytes, so the caller fills them directly.
    ''' </summary>
    Public Structure HH_SEARCH_REC_FILE
        Public dwClientID As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_PATH)> Public szDir() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)> Public szTime1() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)> Public szTime2() As Byte
        Public recType As Byte
        Public funcSearchRecFileCallback As SearchRecFileCallback
    End Structure

    ''' <summary>
    ''' In HHOPEN_CHANNEL_INFO, protocolType lands at offset 8 after two UInt32 values.
    ''' HHOPEN_CHANNEL_INFO_EX keeps it at offset 8 with two bytes and a UInt16.
    ''' </summary>
    Public Structure HHOPEN_CHANNEL_INFO
        Public dwClientID As UInt32
        Public nOpenChannel As UInt32


        Public protocolType As NET_PROTOCOL_TYPE
        Public funcStreamCallback As ChannelStreamCallback
        Public pCallbackContext As IntPtr

    End Structure

    ''' <summary>
    ''' nOpenChannel, nSubChannel and res together take four bytes, matching the single UInt32
    ''' channel field of HHOPEN_CHANNEL_INFO.
    ''' </summary>
    Public Structure HHOPEN_CHANNEL_INFO_EX
        Public dwClientID As UInt32
        Public nOpenChannel As Byte
        Public nSubChannel As Byte
        Public res As UInt16
        Public protocolType As NET_PROTOCOL_TYPE
        Public funcStreamCallback As ChannelStreamCallback
        Public pCallbackContext As IntPtr

    End Structure

    ''' <summary>
    ''' HHNET_OpenPicture takes this structure ByVal. funcPictureCallback still has to stay
    ''' referenced for as long as the picture channel is open.
    ''' </summary>
    Public Structure HHOPEN_PICTURE_INFO
        Public dwClientID As UInt32
        Public nOpenChannel As UInt32

        Public protocolType As NET_PROTOCOL_TYPE
        Public funcPictureCallback As PictureCallback
        Public pCallbackContext As IntPtr

    End Structure

    ''' <summary>
    ''' HHOPEN_FILE_INFO embeds the 432-byte HH_FILE_INFO after the 33-character device name.
    ''' szOpenMode is five raw bytes.
    ''' </summary>
    Public Structure HHOPEN_FILE_INFO
        Public dwClientID As UInt32
        Public nOpenChannel As UInt32
        Public protocolType As NET_PROTOCOL_TYPE
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=32 + 1)> Public szDeviceName() As Char
        Public hhFile As HH_FILE_INFO
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)> Public szOpenMode() As Byte
        Public dwSocketTimeOut As UInt32
        Public dwFileSize As UInt32
        Public dwStartTime As UInt32
        Public dwEndTime As UInt32
        Public nVideoEncodeType As UInt32
        Public nAudioEncodeType As UInt32
    End Structure

    ''' <summary>
    ''' INNER_OPEN_FILE_INFO_EX is four bytes followed by three Integer values, 16 bytes in all. The
    ''' times here are 32-bit, while HH_FILE_INFO_EX stores them as UInt64.
    ''' </summary>
    Public Structure INNER_OPEN_FILE_INFO_EX
        Public nOpenChannel As Byte
        Public nSubChannel As Byte
        Public nPlayMode As Byte
        Public nPlaySpeed As Byte
        Public nRecType As Integer
        Public tmStart As Integer
        Public tmEnd As Integer
    End Structure

    ''' <summary>
    ''' HHNET_OpenFileEx passes this structure ByRef. The embedded inner_ofi comes first, followed
    ''' by the client ID and the replay callback.
    ''' </summary>
    Public Structure HHOPEN_FILE_INFO_EX
        Public inner_ofi As INNER_OPEN_FILE_INFO_EX
        Public dwClientID As UInt32
        Public funcNetRePlayCallback As NetPlayCallback
        Public pCallbackContext As IntPtr
    End Structure

    ''' <summary>
    ''' HH_FILE_INFO_EX totals 288 bytes. mark and rsvd make the header 8 bytes, so the UInt64
    ''' tmStart and tmEnd sit at 8 and 16, and nRecSize sits at 24. The 260-character szFileName
    ''' fills 28 to 287.
    ''' </summary>
    Public Structure HH_FILE_INFO_EX

        Public nRecType As HIDISK_RECTYPE_E  '/* 1(0x01):  外部传感器 2(0x02):  运动传感器 4(0x04):  视频丢失传感器 16(0x10):  网络传感器 32(0x20):  定时录象 64(0x40):  手动录象 0x40000000:  预录事件发生录象 0x80000000:  图片 */
        Public nOpenChannel As Byte
        Public nSubChannel As Byte
        Public mark As Byte
        Public rsvd As Byte
        Public tmStart As UInt64
        Public tmEnd As UInt64
        Public nRecSize As Integer
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_PATH)> Public szFileName() As Char

    End Structure

    ''' <summary>
    ''' HH_VIEWPUSH_INFO is filled by HHNET_ViewPushReadInfo through ByRef. nMachineType marshals as
    ''' a four-byte DVS_MACHINE_TYPE.
    ''' </summary>
    Public Structure HH_VIEWPUSH_INFO

        Public hOpenChannel As IntPtr '//channel handle
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_IP_NAME_LEN + 1)> Public szServerIP() As Char
        Public nServerPort As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DVS_NAME_LEN + 1)> Public szDeviceName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=17)> Public szUserPassword() As Char
        '//logon information
        Public dwClientID As UInt32
        Public openStatus As CONNECT_STATUS
        Public nVersion As UInt32
        Public nOpenID As UInt32
        Public nPriority As UInt32
        '//open information
        Public nOpenChannelNo As UInt32
        Public nMulticastAddr As UInt32
        Public nMulticastPort As UInt32
        Public avInformation As HHAVDefine.HHAV_INFO
        Public encodeVideoType As HHAVDefine.ENCODE_VIDEO_TYPE

        Public protocolType As NET_PROTOCOL_TYPE
        Public nMachineType As DVS_MACHINE_TYPE '//1:NVS1; 2:NVS2
        Public dwChannelNum As UInt32
    End Structure

    Public Structure INNER_SEARCH_REC_FILE_EX
        ''' <summary>
        ''' nRecType can be a combination of HIDISK_RECTYPE_E flags, such as 3 for sensor plus
        ''' motion. INNER_SEARCH_REC_FILE_EX is 16 bytes, with the two Integer times at 8 and 12.
        ''' </summary>
        Public nRecType As HIDISK_RECTYPE_E  '/* 1(0x01):  外部传感器 2(0x02):  运动传感器 4(0x04):  视频丢失传感器 16(0x10):  网络传感器 32(0x20):  定时录象 64(0x40):  手动录象 0x40000000:  预录事件发生录象 0x80000000:  图片 */
        Public nOpenChannel As Byte
        Public nSubChannel As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)> Public rsvd() As Byte
        Public tmStart As Integer
        Public tmEnd As Integer

    End Structure

    ''' <summary>
    ''' HHNET_SearchRecFileEX takes this structure ByVal, so only the copy travels to native code.
    ''' funcSearchRecFileCallback still has to stay referenced for as long as results may arrive.
    ''' </summary>
    Public Structure HH_SEARCH_REC_FILE_EX
        Public inner_srf As INNER_SEARCH_REC_FILE_EX
        Public dwClientID As UInt32
        Public dwSocketTimeOut As UInt32
        Public funcSearchRecFileCallback As SearchRecFileCallbackEx
    End Structure


    ''' <summary>
    ''' HHNET_ViewPushRequest takes this structure ByVal. Once the view push is open, the screen
    ''' count and index can be changed again through HHNET_ViewPushScreenMode.
    ''' </summary>
    Public Structure HHOPEN_VIEWPUSH_INFO

        Public dwClientID As UInt32
        Public nViewPushChannel As UInt32
        Public protocolType As NET_PROTOCOL_TYPE
        Public avInformation As HHAVDefine.HHAV_INFO
        Public nMulticastAddr As UInt32
        Public nMulticastPort As UInt32
        Public nScreenCount As UInt32
        Public nScreenIndex As UInt32
    End Structure

    ''' <summary>
    ''' HH_RELAY_NVS is filled through ByRef by HHNET_RelayGetNVS, together with a ByRef size.
    ''' </summary>
    Public Structure HH_RELAY_NVS

        Public relayType As RELAY_TYPE
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=MAX_IP_NAME_LEN + 1)> Public szServerIP() As Char
        Public wServerPort As UInt16
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DVS_NAME_LEN + 1)> Public szDeviceName() As Char
        Public dwChannelNo As UInt32
        Public dwCount As UInt32
    End Structure

    ''' <summary>
    ''' RELAY_QUERY_INFO is nine UInt32 values plus 16 reserved bytes, 52 bytes in all.
    ''' HHNET_RelayServerQuery takes a separate ByRef dwSize alongside it.
    ''' </summary>
    Public Structure RELAY_QUERY_INFO

        Public dwSize As UInt32
        Public dwServerLogonNum As UInt32
        Public dwServerPreviewNum As UInt32
        Public dwServerTalkNum As UInt32
        Public dwServerBrdNum As UInt32
        Public dwClientLogonNum As UInt32
        Public dwClientPreviewNum As UInt32
        Public dwClientTalkNum As UInt32
        Public dwClientBrdNum As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=16)> Public reserve() As Byte
    End Structure

    ''' <summary>
    ''' CONFIG_ENCPAR is thirteen UInt32 values, 52 bytes in all.
    ''' </summary>
    Public Structure CONFIG_ENCPAR
        Public u32PicWidth As UInt32
        Public u32PicHeight As UInt32
        Public u32CapSel As UInt32
        Public u32StaticParam As UInt32
        Public u32TargetBitrate As UInt32
        Public u32TargetFramerate As UInt32
        Public u32Gop As UInt32
        Public u32MaxQP As UInt32
        Public u32PreferFrameRate As UInt32
        Public u32Strategy As UInt32
        Public u32VencMode As UInt32
        Public u32BaseQP As UInt32
        Public u32MaxBitRate As UInt32
    End Structure

    ''' <summary>
    ''' DD_PROTOCOL_INFO is a 33-character name, one byte and 8 reserved bytes, 42 bytes in all.
    ''' </summary>
    Public Structure DD_PROTOCOL_INFO

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public Name() As Char
        Public Exist As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public nReserved() As Byte

    End Structure


    ''' <summary>
    ''' DD_COM_CONFIG has exactly the byte layout of COM_CONFIG, yet DD_YUNTAI_SET and DD_COMM_CTRL
    ''' embed COM_CONFIG itself.
    ''' </summary>
    Public Structure DD_COM_CONFIG
        Public Baudrate As UInt32
        Public Databit As Byte      '7 or 8
        Public Stopbit As Byte      '1 or 2
        Public CheckType As Byte    '0:没有效验 1:奇效验 2:偶效验
        Public Flowctrl As Byte     '0:没有流控 1:流控
    End Structure

    ''' <summary>
    ''' DD_YUNTAI_SET takes 52 bytes. The name and YTAddr end at 34, two padding bytes put ComSet at
    ''' 36, and 8 reserved bytes follow at 44.
    ''' </summary>
    Public Structure DD_YUNTAI_SET

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public Name() As Char
        Public YTAddr As Byte
        Public ComSet As COM_CONFIG
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public nReserved() As Byte
    End Structure

    ''' <summary>
    ''' DD_SYSTEM_PARAM takes 92 bytes. The name and three bytes fill 0 to 35, the five UInt32
    ''' values fill 36 to 55, five bytes fill 56 to 60, and Reserve fills 61 to 91.
    ''' </summary>
    Public Structure DD_SYSTEM_PARAM

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public Name() As Char
        Public Type As Byte 'DVS类型 0.5001C
        Public Language As Byte
        Public Standard As Byte 'PAL或者NTSC
        Public ID As UInt32 'dvs编号
        Public RS485Addr As UInt32
        Public RS485Func As UInt32
        Public RS485Baud As UInt32
        Public Version As UInt32
        Public RemoteID As Byte '遥控器编号
        Public Audio As Byte 'B 是否允许视频同时传输音频
        Public TimeOn As Byte 'B 是否记录连续运行时间
        Public DispMode As Byte '分割模式(单画面、分画面)或者画面切换
        Public ImageQuality As Byte '0--2,0:最好,1--中间;2:最坏
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=31)> Public Reserve() As Byte
    End Structure

    ''' <summary>
    ''' DD_USER_CONFIG has the same 40-byte layout as USER_CONFIG while both length constants stay
    ''' at 16.
    ''' </summary>
    Public Structure DD_USER_CONFIG
        Public Level As UInt32
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=USER_PASSWD_LEN + 1)> Public Name() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=USER_PASSWD_LEN + 1)> Public Password() As Char
    End Structure

    ''' <summary>
    ''' DD_ADDRBOOK_CONFIG takes 120 bytes. The two 33-character fields end at 66, ComPortNo sits at
    ''' 66, three bytes follow, and a padding byte puts StayTime at 72. The user name and password
    ''' fill 77 to 110, and Reserve runs to 118, followed by one padding byte.
    ''' </summary>
    Public Structure DD_ADDRBOOK_CONFIG

        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public Name() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DD_URL_ADDR_LEN + 1)> Public URL() As Char
        Public ComPortNo As UInt16
        Public ChannelNo As Byte
        Public Protocol As Byte
        Public DNSOpen As Byte
        Public StayTime As UInt16
        Public AutoLink As Byte
        Public AudioOpen As Byte
        Public TalkOpen As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=USER_NAME_LEN + 1)> Public UserName() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=USER_PASSWD_LEN + 1)> Public UserPass() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public Reserve() As Byte
    End Structure

    ''' <summary>
    ''' DD_IMAGE_CONFIG is five single bytes.
    ''' </summary>
    Public Structure DD_IMAGE_CONFIG

        Public Bright As Byte  'B 亮度值
        Public Shades As Byte  'B 色度值
        Public Contrast As Byte '对比度值
        Public Saturate As Byte 'B 饱和度值
        Public MenuBright As Byte 'B 菜单亮度(无效)
    End Structure

    ''' <summary>
    ''' This is not NET_CONFIG with a different name. PppoeOpen is a UInt16 here and comes before
    ''' PppoeIPAddr and the PPPoE strings, and the field after CapturePort holds a second DDNS
    ''' address. Data from one cannot be read through the other.
    ''' </summary>
    Public Structure DD_NET_CONFIG

        Public IPAddr As UInt32 'H IP地址
        Public SubNetMask As UInt32 'H IP地址子网掩码
        Public GateWay As UInt32 'H 网关地址
        Public ComPortNo As UInt16 'HH TCP/IP通信端口号
        Public WebPortNo As UInt16 'HH web服务器端口号
        Public MultiCastIPAddr As UInt32 'H 多播IP地址
        Public MultiCastPortNo As UInt16 'HH 多播端口号
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)> Public RT8139MAC() As Byte 'B--RT8139MAC[6] RT8139芯片MAC地址
        Public DHCP As Byte 'B 动态地址分配
        Public PppoeOpen As UInt16 'H adsl连接开关
        Public PppoeIPAddr As UInt32 'H adsl连接地址
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=PPPPOE_NAME_LEN + 1)> Public PppoeName() As Char 'ADSL用户名
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=PPPPOE_PASSWD_LEN + 1)> Public PppoePass() As Char 'ADSL密码
        Public DdnsOpen As UInt32 '动态域名解析开关
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public DdnsName() As Char '动态域名客户端名
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_PASS_LEN + 1)> Public DdnsPass() As Char '动态域名客户端密码
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public DdnsIP() As Char '动态域名解析ip
        Public DdnsPortNo As UInt16   '动态域名解析域名端口
        Public DdnsMapWebPort As UInt16  '动态域名解析域名Web服务器映射端口
        Public DdnsMapDataPort As UInt16  '动态域名解析域名数据服务器映射端口
        Public DNSHostIP As UInt32       'DNS主机IP地址
        Public ConnectCenter As Integer    '0--不使用连接中心; 1--使用连接中心
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public ConnectCenterIP() As Char
        Public ConnectCenterPort As UInt16
        Public appFunction As UInt16     '是否使用中转服务等.
        Public tcpSendInterval As Byte     '0~255秒,0为不发送,缺省为0
        Public udpSendInterval As Byte     '0~255秒,0为不发送,缺省为0
        Public PacketMTU As UInt16     '包大小 (200--1400)
        Public CaptureMode As Byte '0不用抓包 1用本端口抓包 2 用别的端口
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public CapturePort() As Byte
        Public DdnsIP2 As UInt32 '动态域名解析ip 第二个
        Public DdnsPortNo2 As UInt16   '动态域名解析域名端口
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DDNS_NAME_LEN + 1)> Public sysByname() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=1)> Public NetReserve() As Byte '保留
    End Structure

    ''' <summary>
    ''' DD_NVD_CONFIG concatenates the DD_ blocks in the order the native side expects. Two COM,
    ''' five user, four protocol and four yuntai entries are fixed by literals.
    ''' </summary>
    Public Structure DD_NVD_CONFIG

        Public sysParam As DD_SYSTEM_PARAM '系统参数
        Public sysNet As DD_NET_CONFIG '网络参数
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)> Public sysCom() As DD_COM_CONFIG '串口参数
        Public sysImage As DD_IMAGE_CONFIG '图像通道
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)> Public sysUser() As DD_USER_CONFIG '用户参数
        Public sysAlarmOut As DD_ALARMOUT_CONFIG '报警输出参数
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public YunTaiInfo() As DD_PROTOCOL_INFO '云台信息
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public YunTaiSet() As DD_YUNTAI_SET  '云台配置

    End Structure


    ''' <summary>
    ''' DD_ALARMOUT_CONFIG is one byte, three 4-byte maps and 8 reserved bytes, 21 bytes with no
    ''' padding.
    ''' </summary>
    Public Structure DD_ALARMOUT_CONFIG

        Public Open As Byte  'B 是否打开
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public SensorAlarm() As Byte 'B 外部传感0--3的报警输出0--3
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public MotionAlarm() As Byte 'B 移动报警0__3的报警输出0--3 video motion alarm
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Public ViLoseAlarm() As Byte 'B 视频丢失0__3的报警输出0--3 video lose alarm    
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public Reserve() As Byte 'B--保留

    End Structure

    ''' <summary>
    ''' DD_COMM_CTRL has the same 272-byte layout as COMM_CTRL, with the same rule that DataLength
    ''' stays within the 256-byte Data array.
    ''' </summary>
    Public Structure DD_COMM_CTRL

        Public COMMNo As Byte
        Public COMConfig As COM_CONFIG
        Public DataLength As UInt16
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=256)> Public Data() As Byte       'length of send data

    End Structure

    ''' <summary>
    ''' DD_DEVICE_CTRL is three bytes, one padding byte and eight reserved UInt32 values, 36 bytes
    ''' in all.
    ''' </summary>
    Public Structure DD_DEVICE_CTRL

        Public CMD As Byte '命令码
        Public Data1 As Byte '数据1
        Public Data2 As Byte '数据2
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public nReserved() As UInt32

    End Structure

    ''' <summary>
    ''' The first seven fields match EXTINFO_CONFIG_NEW and end at offset 848. The 480-character
    ''' reserve then brings the total to 1328 bytes, the same size as EXTINFO_CONFIG_NEW.
    ''' </summary>
    Public Structure DD_EXTINFO_CONFIG
        Public nSize As UInt32
        Public ntpConfig As NTP_CONFIG
        Public upnpConfig As UPNP_CONFIG
        Public mailConfig As MAIL_CONFIG
        Public alarmInOutName As ALARM_INOUT_NAME
        Public wfConfig As WF_NET_CONFIG
        Public sendDest As SEND_DEST
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=480)> Public reserve() As Char
    End Structure

    ''' <summary>
    ''' DD_ALARM_INFO takes 4100 bytes: Count, two padding bytes, then 64 entries of 64 bytes each.
    ''' Only the first Count entries hold records.
    ''' </summary>
    Public Structure DD_ALARM_INFO

        Public Count As UInt16 'H 报警记录个数
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DD_MAX_ALARMINFO_NUM)> Public Alarms() As DD_ALARM_ITEM '报警记录
    End Structure


    ''' <summary>
    ''' DD_ALARM_ITEM takes 64 bytes. IPAddr and the 33-character URL end at 37, and padding puts
    ''' ComPortNo at 40. The 7-byte date and three alarm bytes run to 53, and Reserve fills 54 to
    ''' 61, followed by two padding bytes.
    ''' </summary>
    Public Structure DD_ALARM_ITEM

        Public IPAddr As UInt32 'H IP地址
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=DD_URL_ADDR_LEN + 1)> Public URL() As Char 'url地址
        Public ComPortNo As UInt32 '端口号
        Public AlarmTime As DD_NVD_DATE 'S 报警时间
        Public SensorAlarm As Byte 'B 外部报警
        Public MotionAlarm As Byte 'B 移动报警
        Public ViLoseAlarm As Byte 'B 信号丢失
        <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Public Reserve() As Byte 'B--保留
    End Structure

    ''' <summary>
    ''' DD_NVD_DATE has the same seven single-byte fields as DVS_DATE.
    ''' </summary>
    Public Structure DD_NVD_DATE
        Public year As Byte
        Public month As Byte
        Public day As Byte
        Public week As Byte
        Public hour As Byte
        Public minute As Byte
        Public second As Byte
    End Structure


End Class
