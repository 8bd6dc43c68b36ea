Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Dalvidor.SorgenteVideo
Imports Dalvidor.DB.TypeCheck
Imports Sony.CALLALIO.CommonDef
Imports Sony.CALLALIO.Core
Imports Sony.CALLALIO.StreamLib

''' <summary>
''' Sony network camera over the CALLALIO stream library (013). Avvia opens a stream handle on the
''' camera of the row (SERVER_IP, HTTP_PORT, USERNAME, PASSWORD), starts it and reads the current
''' decoded picture (top-down BGR24) at the camera's frame rate, keeping a copy for LeggiImmagine.
''' Any call that fails raises OnError with its CALLALIO_ERROR, closes the stream and tries again
''' every RICONNESSIONE ms; OnLog tells when the camera is back.
''' </summary>
Public Class SonyIPCamera
    Implements ICameraIP

    Public Event OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs) Implements ICameraIP.OnError
    Public Event OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs) Implements ICameraIP.OnLog
    Public Event OnImgCallback(ByVal sender As Object, ByVal e As ImgCallbackEventArgs) Implements ICameraIP.OnImgCallback
    Public Event OnChangeState(ByVal sender As Object, ByVal e As CamCambiaStatoEventArgs) Implements ICameraIP.OnChangeState

    Private Const FRAMERATE As Integer = 10
    Private Const RICONNESSIONE As Integer = 5000

    Private _index As Integer
    Private _row As DataRow
    Private _altro As Object
    Private _camState As New CamStateStruct(enCamState.disconnesso, FRAMERATE, 1000 / FRAMERATE, 0)
    Private ReadOnly _rec As New Registrazione(Me)
    Private handle As Integer
    Private buffer As IntPtr
    Private lunghezza As UInteger
    Private immagine As Bitmap
    Private blocco As New Object
    Private fine As New ManualResetEvent(False)
    Private riavvio As Boolean
    Private lettore As Thread

    Public Sub New(ByVal index As Integer, ByVal row As DataRow, ByVal altro As Object)
        _index = index
        _row = row
        _altro = altro
    End Sub

    Public Sub Avvia() Implements ICameraIP.Avvia
        lettore = Thread.CurrentThread
        Dim ultimo As CALLALIO_ERROR = CALLALIO_ERROR.CALLALIO_ERR_NONE
        Dim attesa As Integer = 0
        Do Until fine.WaitOne(attesa)
            If riavvio Then riavvio = False : Chiudi()
            Dim rc As CALLALIO_ERROR = If(handle = 0, Collega(), Leggi())
            If rc <> CALLALIO_ERROR.CALLALIO_ERR_NONE Then
                Chiudi()
                If rc <> ultimo Then RaiseEvent OnError(Me, New CamErrorEventArgs(New Exception("Telecamera " & CameraName & " non raggiungibile: " & rc.ToString), "Sony", rc))
            ElseIf ultimo <> CALLALIO_ERROR.CALLALIO_ERR_NONE Then
                RaiseEvent OnLog(Me, New CamLogEventArgs("Sony", "Telecamera " & CameraName & " di nuovo collegata", 0, False, EventLogEntryType.Information))
            End If
            ultimo = rc
            Stato(If(rc = CALLALIO_ERROR.CALLALIO_ERR_NONE, enCamState.play, enCamState.disconnesso))
            attesa = If(rc = CALLALIO_ERROR.CALLALIO_ERR_NONE, CInt(_camState.msFrameEvery), RICONNESSIONE)
        Loop
        Chiudi()
        Stato(enCamState.disconnesso)
        If buffer <> IntPtr.Zero Then Marshal.FreeHGlobal(buffer) : buffer = IntPtr.Zero : lunghezza = 0
    End Sub

    ''' <summary>
    ''' Opens a stream handle, points it at the camera of the row and starts the stream.
    ''' </summary>
    Private Function Collega() As CALLALIO_ERROR
        handle = StreamLib.OpenHandle()
        Dim rc As CALLALIO_ERROR = StreamLib.Initialize(handle)
        If rc <> CALLALIO_ERROR.CALLALIO_ERR_NONE Then Return rc
        Dim net As New NETINFO
        net.CamIpAddr = CNullS(_row("SERVER_IP"))
        net.CamIpVersion = IPVERSION.CALLALIO_IPVER_IPV4
        net.CamPort = CUShort(CNullI(_row("HTTP_PORT")))
        net.ProxyIpAddr = ""
        net.User = CNullS(_row("USERNAME"))
        net.Password = CNullS(_row("PASSWORD"))
        net.AuthenticationFunc = net.User <> ""
        rc = StreamLib.SetNetwork(handle, net)
        If rc <> CALLALIO_ERROR.CALLALIO_ERR_NONE Then Return rc
        Return StreamLib.Start(handle)
    End Function

    ''' <summary>
    ''' Reads the current decoded picture; the first call, with no buffer, tells its size.
    ''' </summary>
    Private Function Leggi() As CALLALIO_ERROR
        Dim info As New VIDEOINFO
        info.pBuf = buffer
        info.BufLen = lunghezza
        Dim scritti As UInteger
        Dim rc As CALLALIO_ERROR = StreamLib.GetCurrentDecVideo(handle, info, scritti)
        If rc = CALLALIO_ERROR.SNCERR_INSUFFICIENT_BUFFER Then
            If buffer <> IntPtr.Zero Then Marshal.FreeHGlobal(buffer)
            buffer = Marshal.AllocHGlobal(CInt(scritti))
            lunghezza = scritti
            info.pBuf = buffer
            info.BufLen = lunghezza
            rc = StreamLib.GetCurrentDecVideo(handle, info, scritti)
        End If
        If rc <> CALLALIO_ERROR.CALLALIO_ERR_NONE Then Return rc
        Dim w As Integer = info.VideoCodecInfo.Width, h As Integer = info.VideoCodecInfo.Height
        Dim nuova As New Bitmap(w, h, PixelFormat.Format24bppRgb)
        Dim dati As BitmapData = nuova.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
        Dim riga(w * 3 - 1) As Byte
        For y As Integer = 0 To h - 1
            Marshal.Copy(buffer + y * w * 3, riga, 0, riga.Length)
            Marshal.Copy(riga, 0, dati.Scan0 + y * dati.Stride, riga.Length)
        Next
        nuova.UnlockBits(dati)
        SyncLock blocco
            If immagine IsNot Nothing Then immagine.Dispose()
            immagine = nuova
            _camState.ImmLength = scritti
            If info.UserData.FrmRate > 0 Then _camState.framerate = info.UserData.FrmRate : _camState.msFrameEvery = 1000 / info.UserData.FrmRate
        End SyncLock
        RaiseEvent OnImgCallback(Me, New ImgCallbackEventArgs)
        Return rc
    End Function

    Private Sub Chiudi()
        If handle = 0 Then Return
        StreamLib.Stop(handle)
        StreamLib.Finalize(handle)
        StreamLib.CloseHandle(handle)
        handle = 0
    End Sub

    Private Sub Stato(ByVal s As enCamState)
        If _camState.stato = s Then Return
        _camState.stato = s
        RaiseEvent OnChangeState(Me, New CamCambiaStatoEventArgs(CameraID, CameraName, s))
    End Sub

    Public Sub Riavvia() Implements ICameraIP.Riavvia
        riavvio = True
    End Sub

    ''' <summary>
    ''' A copy of the latest picture, Nothing before the first one.
    ''' </summary>
    Public Function LeggiImmagine() As Bitmap Implements ICameraIP.LeggiImmagine
        SyncLock blocco
            If immagine Is Nothing Then Return Nothing
            Return New Bitmap(immagine)
        End SyncLock
    End Function

    ''' <summary>
    ''' The latest picture scaled to size, or a picture saying the camera is not connected.
    ''' </summary>
    Public Function LeggiImmagine(ByVal size As Size) As Bitmap Implements ICameraIP.LeggiImmagine
        SyncLock blocco
            If immagine Is Nothing Then Return Utility.create_BMP(size, CameraName & " non collegata")
            Return Utility.ResizeImage(immagine, size.Width, size.Height, CameraName)
        End SyncLock
    End Function

    Public Function getFrame(ByRef i As Integer, ByRef serie As Guid) As SVGlobali.VideoFrame Implements ICameraIP.getFrame
        Return New SVGlobali.VideoFrame(LeggiImmagine())
    End Function

    Public Function DrawFrame(ByVal g As IntPtr, ByVal dimens As Size) As Boolean Implements ICameraIP.DrawFrame
        Return False
    End Function

    Public Function GetPnlSett() As Control Implements ICameraIP.GetPnlSett
        Return Nothing
    End Function

    Public Function GetPnlPTZ() As Control Implements ICameraIP.GetPnlPTZ
        Return Nothing
    End Function

    Public Function AvviaRec() As Boolean Implements ICameraIP.AvviaRec
        Return _rec.Avvia()
    End Function

    Public Function StopRec() As Object Implements ICameraIP.StopRec
        Return _rec.Ferma()
    End Function

    Public Function AvviaLive() As Boolean Implements ICameraIP.AvviaLive
        Return False
    End Function

    Public Function StopLive() As Boolean Implements ICameraIP.StopLive
        Return False
    End Function

    Public Sub ShowPropWindow() Implements ICameraIP.ShowPropWindow
    End Sub

    Public Sub Comando(ByVal cmd As Object) Implements ICameraIP.Comando
    End Sub

    Public Property camState() As CamStateStruct Implements ICameraIP.camState
        Get
            Return _rec.Stato(_camState)
        End Get
        Set(ByVal value As CamStateStruct)
            _camState = value
        End Set
    End Property

    Public ReadOnly Property CameraName() As String Implements ICameraIP.CameraName
        Get
            Return CNullS(_row("CAMERA_NAME"))
        End Get
    End Property

    Public ReadOnly Property CameraID() As Integer Implements ICameraIP.CameraID
        Get
            Return CNullI(_row("CAMERA_ID"))
        End Get
    End Property

    Public Property CameraRow() As DataRow Implements ICameraIP.CameraRow
        Get
            Return _row
        End Get
        Set(ByVal value As DataRow)
            _row = value
        End Set
    End Property

    Public Property TextEnable() As Boolean Implements ICameraIP.TextEnable

    Public Property Altro() As Object Implements ICameraIP.Altro
        Get
            Return _altro
        End Get
        Set(ByVal value As Object)
            _altro = value
        End Set
    End Property

    Public ReadOnly Property Index() As Integer Implements ICameraIP.Index
        Get
            Return _index
        End Get
    End Property

    Public Property RECORDING_ID() As Guid Implements ICameraIP.RECORDING_ID

    Public Property ShowOrigSize() As Boolean Implements ICameraIP.ShowOrigSize

    Public ReadOnly Property Width() As Integer Implements ICameraIP.Width
        Get
            SyncLock blocco
                Return If(immagine Is Nothing, 0, immagine.Width)
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property Height() As Integer Implements ICameraIP.Height
        Get
            SyncLock blocco
                Return If(immagine Is Nothing, 0, immagine.Height)
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property CodecID() As Integer Implements ICameraIP.CodecID
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property MAC_IP() As String Implements ICameraIP.MAC_IP
        Get
            Return CNullS(_row("MAC"))
        End Get
    End Property

    Public Property inCiclico() As Boolean Implements ICameraIP.inCiclico

    Public ReadOnly Property Caratteristiche() As CaratteristicheStruct Implements ICameraIP.Caratteristiche
        Get
            Return New CaratteristicheStruct(CNullS(_row("PRODUCT_ID")))
        End Get
    End Property

    ''' <summary>
    ''' Stops Avvia, which stops and closes the stream.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _rec.Ferma()
        fine.Set()
        If lettore IsNot Nothing AndAlso lettore IsNot Thread.CurrentThread Then lettore.Join(5000)
        SyncLock blocco
            If immagine IsNot Nothing Then immagine.Dispose() : immagine = Nothing
        End SyncLock
    End Sub
End Class
