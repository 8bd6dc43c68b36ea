' Provides a camera provider that creates IP camera objects, caches them by device id and starts
' each new one on a background thread. It also builds the settings and PTZ panels and discovers
' cameras on the network, turning each search result into a hashtable of named fields. GetString
' turns the search results' fixed byte buffers into text. MulticastConnection is a UDP socket
' wrapper bound to a local port: Connect must run before the other calls, because they all use the
' socket it creates.
Imports Dalvidor.SorgenteVideo
Imports Dalvidor.DB
Imports Dalvidor.DB.Globali
Imports System.Threading
Imports System.Windows.Forms
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Text


Public Class ZalvaRelProvider
    Implements IVideoProvider

#Region " Field: IpCamere "

    ''' <summary>
    ''' Lista Delle Ip Camere Configurate
    ''' </summary>
    ''' <remarks>deve essere Inizializzata nel costruttore.</remarks>
    Private IpCamere As Hashtable

#End Region

#Region " Costruttore "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Costruttore della classe che provvede ad inizializzare le liste interne
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Sub New()
        ' The cache must exist before CreateVideoSource indexes it, or every lookup would throw
        ' and be logged, and the caller would get Nothing.
        IpCamere = New Hashtable
    End Sub

#End Region

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Crea La telecamera Richiesta
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function CreateVideoSource(ByVal pms As Params) As ICameraIP Implements IVideoProvider.CreateVideoSource
        ' Stays Nothing if anything below throws; the exception is logged and Nothing is returned.
        Dim IPCam As ICameraIP = Nothing
        Dim startCam As Boolean = True
        Try

            ' Case Else is the only branch, so every request value takes the same path.
            Select Case pms.ric

            Case Else
                ' A missing key makes Item return Nothing, and TypeOf Nothing is False, so an
                ' unknown DeviceID creates a new camera. A cached camera is returned as it is and
                ' not started again.
                If TypeOf (IpCamere.Item(pms.DeviceID)) Is ICameraIP Then
                    IPCam = CType(IpCamere.Item(pms.DeviceID), ICameraIP)
                    startCam = False
                Else
                    IPCam = New ZalvaRelIPCamera(pms.index, pms.cameraInfo, pms.Altro)
                    ' The camera is cached before its start is queued, so a repeated request for
                    ' the same DeviceID gets this instance even while Avvia is still running.
                    IpCamere.Item(pms.DeviceID) = IPCam
                End If
                If startCam = True Then
                    ' Avvia runs off the caller's thread at lowest priority; IsBackground lets the
                    ' process exit without waiting for it.
                    Dim checkThread As New Thread(AddressOf IPCam.Avvia)
                    checkThread.Name = "ZalvaRelProvider-Avvia"
                    checkThread.IsBackground = True
                    checkThread.Priority = ThreadPriority.Lowest
                    checkThread.Start()
                End If


            End Select
        Catch ex As Exception
            ShowInLog("ZalvaRelProvider-CreateVideoSource", ex, "Sistema", "ZalvaRel")
        End Try
        Return IPCam
    End Function

    Public Function CreateVideoSource(ByVal pms As ParamsPB) As IPlayback Implements IVideoProvider.CreateVideoSource
        Dim IPCam As IPlayback = Nothing
        Try
            Select Case pms.ric

            End Select
        Catch ex As Exception
            ShowInLog("ZalvaRelProvider-CreateVideoSource", ex, "Sistema", "ZalvaRel")
        End Try
        Return IPCam
    End Function

    Public ReadOnly Property Description() As String Implements IVideoProvider.Description
        Get
            Return "ZalvaRel IP Camera"
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements IVideoProvider.Name
        Get
            Return "ZalvaRel IP Camera"
        End Get
    End Property


    Public Function GetPnlSett(ByVal dati As Hashtable, ByVal rw As DataRow) As System.Windows.Forms.Control Implements IVideoProvider.GetPnlSett
        Dim pnl As pnlImpostazioni
        Try
            ' Initial data from another brand is discarded. A missing "Marca" compares as an empty
            ' string, so it is discarded too, and the panel opens without initial values.
            If Not dati Is Nothing Then
                If Not dati.Item("Marca") = "ZalvaRel" Then
                    dati = Nothing
                End If
            End If

            pnl = New pnlImpostazioni
            pnl.DatiIniziali = dati
            pnl.CameraRow = rw

        Catch ex As Exception
            ShowInLog("ZalvaRelProvider-GetPnlSett", ex, "Sistema", "ZalvaRel")
            ' A failure while building the panel returns Nothing instead of a half-built panel.
            pnl = Nothing
        End Try

        Return pnl
    End Function
    Public Function GetPnlPTZ(ByVal dati As Hashtable, ByVal rw As System.Data.DataRow) As System.Windows.Forms.Control Implements IVideoProvider.GetPnlPTZ
        Dim pnlPTZcar As pnlPTZ = Nothing
        Try
            ' Without a camera row no panel is built, and Nothing is returned.
            If Not rw Is Nothing Then
                pnlPTZcar = New pnlPTZ
                pnlPTZcar.setPnlPTZ()
                pnlPTZcar.h = IntPtr.Zero
                pnlPTZcar.CameraID = TypeCheck.CNullI(rw("CAMERA_ID"))
                pnlPTZcar.link = String.Empty
            End If
        Catch ex As Exception
            ShowInLog("ZalvaRelProvider-GetPnlPTZ", ex, "Sistema", "ZalvaRel")
        End Try

        Return pnlPTZcar
    End Function

    Public Function FoundCameras() As System.Collections.ArrayList Implements IVideoProvider.FoundCameras
        Try
            Dim ZALVAREL As New ServerSearchV2
            Dim addZalvaRel As New Hashtable
            Dim aryList As ServerSearchV2.NET_SEARCHSERVER_V2() = New ServerSearchV2.NET_SEARCHSERVER_V2() {}
            Dim num As Integer = 0
            ' The helper gets an empty array and a zero counter, and the loop walks whatever array
            ' is left in aryList afterwards.
            ZALVAREL.netSearchServer_V2(aryList, num)
            Dim ret As New ArrayList
            For Each netServer As ServerSearchV2.NET_SEARCHSERVER_V2 In aryList
                Dim h As New Hashtable()
                ' The WAN address is preferred; the LAN address is used only when the WAN field is
                ' empty or all zero bytes.
                h("IP") = GetString(netServer.szWanIp)
                If String.IsNullOrEmpty(h("IP")) Then
                    h("IP") = GetString(netServer.szLanIp)
                End If

                h("ModelName") = GetString(netServer.szModelName)
                If String.IsNullOrEmpty(h("ModelName")) Then
                    h("ModelName") = GetString(netServer.szProductID)
                End If

                ' A single-channel device is identified by its IP alone. With more than one
                ' channel, the id becomes IP:HPort:Channel, so HPort 80 and 4 channels gives
                ' "IP:80:4".
                h("VideoServerID") = h("IP")
                If netServer.szChannel > 1 Then
                    h("VideoServerID") = h("IP") & ":" & netServer.wHPort & ":" & netServer.szChannel
                End If

                h("ProductID") = GetString(netServer.szProductID)
                ' AndAlso binds tighter than OrElse, so this reads as (starts with "acd2" but not
                ' "acd20") or starts with "tcd". "ACD2100" and "TCD1" match, while "ACD2000" does
                ' not.
                If h("ProductID").ToString.ToLower.StartsWith("acd2") AndAlso Not h("ProductID").ToString.ToLower.StartsWith("acd20") OrElse _
                    h("ProductID").ToString.ToLower.StartsWith("tcd") Then
                    ' For these products even one channel puts the port and channel in the id.
                    ' With zero channels the model name is cleared, so the check below drops the
                    ' device.
                    If netServer.szChannel > 0 Then
                        h("VideoServerID") = h("IP") & ":" & netServer.wHPort & ":" & netServer.szChannel
                    Else
                        h("ModelName") = Nothing
                    End If
                End If


                ' addZalvaRel records ids already returned, so a device answering more than once
                ' is listed once. Entries without a model name are skipped.
                If addZalvaRel(h("VideoServerID")) Is Nothing AndAlso Not String.IsNullOrEmpty(h("ModelName")) Then
                    addZalvaRel(h("VideoServerID")) = h("VideoServerID")
                    ' This is the brand value that GetPnlSett checks before it accepts initial
                    ' data.
                    h("Marca") = "ZalvaRel"

                    h("AnalogVideo") = netServer.szAnalogVideo
                    h("AudioType") = netServer.szAudioType
                    h("AudioWay") = netServer.szAudioWay
                    h("Bitrate") = netServer.szBitrate
                    h("Channel") = netServer.szChannel
                    h("FrameRateMode") = netServer.szFrameRateMode
                    h("FrameRateNum") = netServer.szFrameRateNum
                    h("HostName") = GetString(netServer.szHostName)
                    h("Mac") = GetString(netServer.szMac)
                    h("MotionType") = netServer.szMotionType
                    h("MultiCastIp") = GetString(netServer.szMultiCastIp)
                    h("Multiplexing") = netServer.szMultiplexing
                    h("Port") = GetString(netServer.szPort)
                    h("ProtocolMethod") = netServer.szProtocolMethod
                    h("ProtocolType") = netServer.szProtocolType
                    h("Resolution") = netServer.szResolution
                    h("SearchVersion") = netServer.szSearchVersion
                    h("SerialNumber") = GetString(netServer.szSerialNumber)
                    h("System") = netServer.szSystem
                    h("Type") = netServer.szType
                    h("Version") = GetString(netServer.szVersion)
                    h("VideoType") = netServer.szVideoType

                    ' The port fields are stored as numbers, unlike "Port" above, which is decoded
                    ' from bytes.
                    h("CPort") = netServer.wCPort
                    h("HPort") = netServer.wHPort
                    h("MPort") = netServer.wMPort
                    h("RPort") = netServer.wRPort
                    h("SPortC2S") = netServer.wSPortC2S
                    h("SPortS2C") = netServer.wSPortS2C
                    h("VPort") = netServer.wVPort
                    ret.Add(h)
                End If
            Next



            Return ret
        Catch ex As Exception
            ShowInLog("ZalvaRelProvider-FoundCameras", ex, "Sistema", "ZalvaRel")
        End Try
        ' Reached only after a logged exception, so callers get Nothing rather than an empty list.
        Return Nothing
    End Function

    ''' <summary>
    ''' Every byte from the first zero onward becomes a space, and Trim removes those spaces along
    ''' with other edge spaces. {65,66,0,67} becomes "AB  " and then "AB". The passed array itself
    ''' is overwritten.
    ''' </summary>
    Private Function GetString(ByVal ba() As Byte) As String
        If ba Is Nothing Then
            Return String.Empty
        Else
            Dim _end As Boolean = False
            For D As Integer = 0 To ba.Length - 1
                If ba(D) = 0 Then
                    _end = True
                End If
                If _end Then
                    ba(D) = 32
                End If
            Next
            Return System.Text.Encoding.ASCII.GetString(ba).Trim()
        End If

    End Function
End Class

''' For Tag Based Search
Public Class MulticastConnection
    Implements IDisposable

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Binds a UDP socket to any local address on the given port. The result is always True, and a
    ''' failure in the port conversion or in Bind throws to the caller.
    ''' </summary>
    Public Function Connect(ByVal ulPortNum As UInt64, Optional ByVal ulConnectTimeout As UInt64 = 0) As Boolean
        Dim iRet As Integer = 0
        Dim RetBool As Boolean = True

        m_soMySocket = New Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Dgram, Net.Sockets.ProtocolType.Udp)
        m_stTarget_addr = New IPEndPoint(IPAddress.Any, CInt(ulPortNum))


        m_soMySocket.Bind(m_stTarget_addr)

        ' Without a timeout, ReceiveFrom could block forever while no datagram arrives. At 3000 ms
        ' it throws instead, and RecvData turns that into SOCKET_ERROR.
        Me.SetRecvTimeout(3000)

        Return True
    End Function

    ''' <summary>
    ''' Returns the byte count received, SOCKET_ERROR on any exception including a timeout, or 0
    ''' when Connect has not run. ReceiveFrom overwrites m_stTarget_addr with the sender, so a later
    ''' SendData goes to the last sender.
    ''' </summary>
    Public Function RecvData(ByRef cData() As Byte, ByVal start As Integer, ByVal nLength As Integer) As Integer
        Dim iRet As Integer = 0

        Try


            If IsConnected() Then
                iRet = m_soMySocket.ReceiveFrom(cData, start, nLength, SocketFlags.None, m_stTarget_addr)

                If iRet < 0 Then Return SOCKET_RECV_ERROR
                Return iRet
            End If
        Catch ex As System.Exception
            Return SOCKET_ERROR
        End Try
    End Function

    Public Sub Disconnect()
        If IsConnected() Then
            ' A bound UDP socket is normally not Connected, so usually only Close runs.
            If m_soMySocket.Connected Then m_soMySocket.Shutdown(SocketShutdown.Both)
            m_soMySocket.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only checks that Connect created a socket. The field is not cleared here, so this stays True
    ''' after Disconnect until Dispose sets it to Nothing.
    ''' </summary>
    Public Function IsConnected() As Boolean
        Return Not m_soMySocket Is Nothing

    End Function

    ''' <summary>
    ''' Returns False instead of throwing when the socket has not been created or is already closed.
    ''' </summary>
    Public Function SetRecvTimeout(ByVal milliseconds As Integer) As Boolean
        Try

            m_soMySocket.ReceiveTimeout = milliseconds

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function SendData(ByVal cData() As Byte, ByVal nLength As Integer) As Integer
        ' Before any receive, the target is the bound any-address endpoint; after one, it is the
        ' last sender. The result is 0 whatever SendTo actually sent.
        m_soMySocket.SendTo(cData, 0, nLength, SocketFlags.None, m_stTarget_addr)
        Return 0
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Makes a second Dispose call a no-op, so Disconnect runs at most once.
    ''' </summary>
    Private disposedValue As Boolean = False        ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The socket is closed only when called from Dispose() and is then dropped, so IsConnected
        ' becomes False.
        If Not Me.disposedValue Then
            If disposing Then
                ' 释放其他状态（托管对象）。
                If IsConnected() Then
                    Disconnect()
                End If
            End If
            ' 释放您自己的状态（非托管对象）。
            ' 将大型字段设置为 null。
            m_soMySocket = Nothing
        End If
        Me.disposedValue = True
    End Sub


#Region " IDisposable Support "
    ' Visual Basic 添加此代码是为了正确执行 Dispose 模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。请将清除代码放入上面的 Dispose(ByVal disposing As Boolean) 中。
        Dispose(True)
        ' The class has no finalizer of its own, so this only skips finalization of the object by
        ' the runtime.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region


    ''' <summary>
    ''' Created by Connect and shared by every other member.
    ''' </summary>
    Private m_soMySocket As Socket
    Private m_cSockErrorMessage As String
    ''' <summary>
    ''' Holds the bound local endpoint at first, then the sender of the last datagram received.
    ''' </summary>
    Private m_stTarget_addr As EndPoint


    ''' <summary>
    ''' RecvData returns this for an exception, timeouts included.
    ''' </summary>
    Private Const SOCKET_ERROR As Int32 = -1
    ''' <summary>
    ''' Returned when ReceiveFrom reports a negative count.
    ''' </summary>
    Private Const SOCKET_RECV_ERROR As Int32 = -2    '// Receive Fail

End Class
