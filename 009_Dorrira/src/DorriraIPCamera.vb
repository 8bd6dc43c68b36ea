Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports Dalvidor.SorgenteVideo
Imports Dalvidor.DB.TypeCheck
Imports Dorrira.HHNetInterface

''' <summary>
''' Camera of a Dorrira network video server over HHNetClient. Avvia logs on to the server of the
''' camera row (SERVER_IP, STREAMING_PORT, USERNAME, PASSWORD), opens a picture channel on
''' CHANNEL_NO and takes FRAMERATE pictures a second, keeping the latest for LeggiImmagine. When the
''' server cannot be reached or stops answering it raises OnError, closes and tries again every
''' RICONNESSIONE ms; OnLog tells when it is back.
''' </summary>
Public Class DorriraIPCamera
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
    Private hLogon As IntPtr
    Private hPicture As IntPtr
    ''' <summary>
    ''' Kept in a field so the delegate lives as long as the picture channel that calls it.
    ''' </summary>
    Private PictureCallbackD As PictureCallback
    Private immagine As Bitmap
    Private blocco As New Object
    Private fine As New ManualResetEvent(False)
    Private riavvio As Boolean
    Private lettore As Thread

    Public Sub New(ByVal index As Integer, ByVal row As DataRow, ByVal altro As Object)
        DorriraFunc.Init()
        _index = index
        _row = row
        _altro = altro
        PictureCallbackD = New PictureCallback(AddressOf fPictureCallback)
    End Sub

    Public Sub Avvia() Implements ICameraIP.Avvia
        lettore = Thread.CurrentThread
        Dim ultimo As HHERR_CODE = HHERR_CODE.HHERR_SUCCESS
        Dim attesa As Integer = 0
        Do Until fine.WaitOne(attesa)
            If riavvio Then riavvio = False : Chiudi()
            Dim rc As HHERR_CODE = If(hPicture = IntPtr.Zero, Collega(), HHNET_CapturePicture(hPicture))
            If rc <> HHERR_CODE.HHERR_SUCCESS Then
                Chiudi()
                If rc <> ultimo Then RaiseEvent OnError(Me, New CamErrorEventArgs(New Exception("Telecamera " & CameraName & " non raggiungibile: " & rc.ToString), "Dorrira", rc))
            ElseIf ultimo <> HHERR_CODE.HHERR_SUCCESS Then
                RaiseEvent OnLog(Me, New CamLogEventArgs("Dorrira", "Telecamera " & CameraName & " di nuovo collegata", 0, False, EventLogEntryType.Information))
            End If
            ultimo = rc
            Stato(If(rc = HHERR_CODE.HHERR_SUCCESS, enCamState.play, enCamState.disconnesso))
            attesa = If(rc = HHERR_CODE.HHERR_SUCCESS, 1000 \ FRAMERATE, RICONNESSIONE)
        Loop
        Chiudi()
        Stato(enCamState.disconnesso)
    End Sub

    ''' <summary>
    ''' Logs on to the server of the row and opens the picture channel of its CHANNEL_NO.
    ''' </summary>
    Private Function Collega() As HHERR_CODE
        Dim ip As New StringBuilder(CNullS(_row("SERVER_IP")))
        Dim porta As UShort = CUShort(CNullI(_row("STREAMING_PORT")))
        Dim utente As New StringBuilder(CNullS(_row("USERNAME")))
        Dim password As New StringBuilder(CNullS(_row("PASSWORD")))
        Dim hWnd As IntPtr
        Dim rc As HHERR_CODE = HHNET_LogonServer(ip, porta, Nothing, utente, password, CUInt(CameraID), hLogon, hWnd)
        If rc <> HHERR_CODE.HHERR_SUCCESS Then Return rc
        Dim info As New HHOPEN_PICTURE_INFO
        info.dwClientID = CUInt(CameraID)
        info.nOpenChannel = CUInt(CNullI(_row("CHANNEL_NO")))
        info.protocolType = NET_PROTOCOL_TYPE.NET_PROTOCOL_TCP
        info.funcPictureCallback = PictureCallbackD
        Return HHNET_OpenPicture(ip, BitConverter.ToInt16(BitConverter.GetBytes(porta), 0), Nothing, utente, password, info, hPicture, IntPtr.Zero)
    End Function

    Private Sub Chiudi()
        If hPicture <> IntPtr.Zero Then HHNET_ClosePicture(hPicture) : hPicture = IntPtr.Zero
        If hLogon <> IntPtr.Zero Then HHNET_LogoffServer(hLogon) : hLogon = IntPtr.Zero
    End Sub

    Private Sub Stato(ByVal s As enCamState)
        If _camState.stato = s Then Return
        _camState.stato = s
        RaiseEvent OnChangeState(Me, New CamCambiaStatoEventArgs(CameraID, CameraName, s))
    End Sub

    ''' <summary>
    ''' Called by HHNetClient with each picture taken (JPEG or BMP); keeps a decoded copy.
    ''' </summary>
    Private Function fPictureCallback(ByVal hPictureChn As IntPtr, ByVal pPicData As IntPtr, ByVal nPicLen As Integer, ByVal dwClientID As UInt32, ByVal pContext As IntPtr) As Integer
        Try
            Dim dati(nPicLen - 1) As Byte
            Marshal.Copy(pPicData, dati, 0, nPicLen)
            Using ms As New MemoryStream(dati), img As Image = Image.FromStream(ms)
                Dim nuova As New Bitmap(img)
                SyncLock blocco
                    If immagine IsNot Nothing Then immagine.Dispose()
                    immagine = nuova
                    _camState.ImmLength = nPicLen
                End SyncLock
            End Using
            RaiseEvent OnImgCallback(Me, New ImgCallbackEventArgs)
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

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
    ''' Stops Avvia, which closes the picture channel and logs off.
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
