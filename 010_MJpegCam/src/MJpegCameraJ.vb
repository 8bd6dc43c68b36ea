Imports System.IO
Imports System.Net
Imports System.Threading
Imports Dalvidor.SorgenteVideo

''' <summary>
''' Camera that reads the MJPEG stream (multipart/x-mixed-replace of JPEG pictures) of an HTTP
''' camera at http://SERVER_IP:HTTP_PORT/ of its CAMERA_CONFIGURATION row, with USERNAME and
''' PASSWORD as credentials. Avvia keeps the latest picture for LeggiImmagine and, when the device
''' is lost, raises OnError once and connects again every RITENTA ms; OnLog tells each connection.
''' </summary>
Public Class MJpegCameraJ
    Implements ICameraIP

    Private Const RITENTA As Integer = 2000
    Private Const ATTESA As Integer = 10000

    Public Event OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs) Implements ICameraIP.OnError
    Public Event OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs) Implements ICameraIP.OnLog
    Public Event OnImgCallback(ByVal sender As Object, ByVal e As ImgCallbackEventArgs) Implements ICameraIP.OnImgCallback
    Public Event OnChangeState(ByVal sender As Object, ByVal e As CamCambiaStatoEventArgs) Implements ICameraIP.OnChangeState

    Private _index As Integer
    Private _row As DataRow
    Private _altro As Object
    Private _stato As New CamStateStruct(enCamState.disconnesso, 0, 0, 0)
    Private ReadOnly _rec As New Registrazione(Me)
    Private _textEnable As Boolean = True
    Private _recordingID As Guid
    Private _showOrigSize, _inCiclico As Boolean
    Private ReadOnly _blocco As New Object
    Private _fotogramma As Bitmap
    Private _jpeg As Byte()
    Private _ultimo As DateTime
    Private _richiesta As HttpWebRequest
    Private ReadOnly _attesa As New AutoResetEvent(False)
    Private _riavvio, _disposed As Boolean

    Public Sub New(ByVal index As Integer, ByVal row As DataRow, ByVal altro As Object)
        _index = index
        _row = row
        _altro = altro
    End Sub

#Region "Main"
    Public Sub Avvia() Implements ICameraIP.Avvia
        Dim inErrore As Boolean = False
        Do Until _disposed
            Try
                _richiesta = CType(WebRequest.Create(Indirizzo()), HttpWebRequest)
                _richiesta.Credentials = New NetworkCredential(CNullS(_row("USERNAME")), CNullS(_row("PASSWORD")))
                _richiesta.Timeout = ATTESA
                _richiesta.ReadWriteTimeout = ATTESA
                Using risposta As WebResponse = _richiesta.GetResponse
                    inErrore = False
                    RaiseEvent OnLog(Me, New CamLogEventArgs("MJpegCameraJ-Avvia", CameraName & ": collegata a " & Indirizzo(), 0, False, EventLogEntryType.Information))
                    LeggiFotogrammi(New BufferedStream(risposta.GetResponseStream))
                End Using
                Throw New EndOfStreamException(CameraName & ": flusso MJPEG interrotto")
            Catch ex As Exception
                CambiaStato(enCamState.disconnesso)
                ' One error per loss; a restart or Dispose is not one.
                If Not _disposed AndAlso Not _riavvio AndAlso Not inErrore Then
                    inErrore = True
                    RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "MJpegCameraJ-Avvia", 0))
                End If
            End Try
            _attesa.WaitOne(RITENTA)
            _riavvio = False
        Loop
    End Sub

    Private Function Indirizzo() As String
        Dim porta As Integer = CNullI(_row("HTTP_PORT"))
        If porta = 0 Then porta = 80
        Return "http://" & CNullS(_row("SERVER_IP")) & ":" & porta & "/"
    End Function

    ''' <summary>
    ''' Reads the parts' headers line by line; a JPEG part is read by its Content-Length, or up to
    ''' the JPEG end marker when the device sends none.
    ''' </summary>
    Private Sub LeggiFotogrammi(ByVal flusso As Stream)
        Dim lunghezza As Integer = -1
        Dim parteJpeg As Boolean = False
        Do
            Dim riga As String = LeggiRiga(flusso)
            If riga Is Nothing OrElse _disposed Then Return
            Dim intestazione As String = riga.ToLower.Replace(" ", "")
            If intestazione.StartsWith("content-length:") Then
                lunghezza = CInt(intestazione.Substring(15))
            ElseIf intestazione.StartsWith("content-type:image/jpeg") Then
                parteJpeg = True
            ElseIf riga = String.Empty AndAlso parteJpeg Then
                NuovoFotogramma(LeggiJpeg(flusso, lunghezza))
                lunghezza = -1
                parteJpeg = False
            End If
        Loop
    End Sub

    Private Shared Function LeggiRiga(ByVal flusso As Stream) As String
        Dim riga As New Text.StringBuilder
        Dim b As Integer = flusso.ReadByte
        Do Until b = 10
            If b < 0 Then Return Nothing
            If b <> 13 Then riga.Append(ChrW(b))
            b = flusso.ReadByte
        Loop
        Return riga.ToString
    End Function

    Private Shared Function LeggiJpeg(ByVal flusso As Stream, ByVal lunghezza As Integer) As Byte()
        Dim jpeg As New MemoryStream
        Dim b, prec As Integer
        Do Until If(lunghezza > 0, jpeg.Length = lunghezza, prec = &HFF AndAlso b = &HD9)
            prec = b
            b = flusso.ReadByte
            If b < 0 Then Throw New EndOfStreamException
            jpeg.WriteByte(CByte(b))
        Loop
        Return jpeg.ToArray
    End Function

    Private Sub NuovoFotogramma(ByVal jpeg As Byte())
        Dim bmp As Bitmap
        Using ms As New MemoryStream(jpeg), img As Image = Image.FromStream(ms)
            bmp = New Bitmap(img)
        End Using
        Dim ora As DateTime = Now
        SyncLock _blocco
            If _fotogramma IsNot Nothing Then _fotogramma.Dispose()
            _fotogramma = bmp
            _jpeg = jpeg
            _stato.msFrameEvery = (ora - _ultimo).TotalMilliseconds
            _stato.framerate = CInt(1000 / _stato.msFrameEvery)
            _stato.ImmLength = jpeg.Length
            _ultimo = ora
        End SyncLock
        CambiaStato(enCamState.play)
        RaiseEvent OnImgCallback(Me, New ImgCallbackEventArgs)
    End Sub

    Private Sub CambiaStato(ByVal stato As enCamState)
        If _stato.stato = stato Then Return
        _stato.stato = stato
        RaiseEvent OnChangeState(Me, New CamCambiaStatoEventArgs(CameraID, CameraName, stato))
    End Sub

    Public Sub Riavvia() Implements ICameraIP.Riavvia
        _riavvio = True
        Chiudi()
    End Sub

    Private Sub Chiudi()
        Dim richiesta As HttpWebRequest = _richiesta
        If richiesta IsNot Nothing Then richiesta.Abort()
        _attesa.Set()
    End Sub

    Public Function LeggiImmagine() As Bitmap Implements ICameraIP.LeggiImmagine
        Return LeggiImmagine(Size.Empty)
    End Function

    ''' <summary>
    ''' A new picture the caller disposes: the latest frame scaled to size (its own size when size
    ''' is empty) with the camera's name, time and state mark, or the error picture while the
    ''' device is lost.
    ''' </summary>
    Public Function LeggiImmagine(ByVal size As Size) As Bitmap Implements ICameraIP.LeggiImmagine
        SyncLock _blocco
            If _fotogramma Is Nothing OrElse _stato.stato = enCamState.disconnesso Then
                Return Utility.create_BMP(If(size.Width = 0 OrElse size.Height = 0, New Size(320, 240), size))
            End If
            If size.Width = 0 OrElse size.Height = 0 Then size = _fotogramma.Size
            Dim testo As String = If(_textEnable, CameraName & " " & Now.ToString("dd/MM/yyyy HH:mm:ss"), String.Empty)
            Return Utility.ResizeImageGDI(_fotogramma, size.Width, size.Height, testo, Utility.GetRes(camState.stato), String.Empty)
        End SyncLock
    End Function

    ''' <summary>
    ''' The latest JPEG as received.
    ''' </summary>
    Public Function getFrame(ByRef i As Integer, ByRef serie As Guid) As SVGlobali.VideoFrame Implements ICameraIP.getFrame
        SyncLock _blocco
            If _fotogramma Is Nothing Then Return New SVGlobali.VideoFrame
            Return New SVGlobali.VideoFrame(_jpeg, _fotogramma.Width, _fotogramma.Height, _ultimo.ToFileTime, serie)
        End SyncLock
    End Function

    Public Function DrawFrame(ByVal g As IntPtr, ByVal dimens As Size) As Boolean Implements ICameraIP.DrawFrame
        Return False
    End Function

    Public Function GetPnlSett() As Control Implements ICameraIP.GetPnlSett
        Dim pnl As New pnlImpostazioni
        pnl.CameraRow = _row
        Return pnl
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
        Return True
    End Function

    Public Function StopLive() As Boolean Implements ICameraIP.StopLive
        Return True
    End Function

    Public Sub ShowPropWindow() Implements ICameraIP.ShowPropWindow
    End Sub

    Public Sub Comando(ByVal cmd As Object) Implements ICameraIP.Comando
    End Sub
#End Region

#Region "Properties"
    Public Property camState() As CamStateStruct Implements ICameraIP.camState
        Get
            Return _rec.Stato(_stato)
        End Get
        Set(ByVal value As CamStateStruct)
            _stato = value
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
        Get
            Return _textEnable
        End Get
        Set(ByVal value As Boolean)
            _textEnable = value
        End Set
    End Property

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
        Get
            Return _recordingID
        End Get
        Set(ByVal value As Guid)
            _recordingID = value
        End Set
    End Property

    Public Property ShowOrigSize() As Boolean Implements ICameraIP.ShowOrigSize
        Get
            Return _showOrigSize
        End Get
        Set(ByVal value As Boolean)
            _showOrigSize = value
        End Set
    End Property

    Public ReadOnly Property Width() As Integer Implements ICameraIP.Width
        Get
            SyncLock _blocco
                Return If(_fotogramma Is Nothing, 0, _fotogramma.Width)
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property Height() As Integer Implements ICameraIP.Height
        Get
            SyncLock _blocco
                Return If(_fotogramma Is Nothing, 0, _fotogramma.Height)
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
        Get
            Return _inCiclico
        End Get
        Set(ByVal value As Boolean)
            _inCiclico = value
        End Set
    End Property

    Public ReadOnly Property Caratteristiche() As CaratteristicheStruct Implements ICameraIP.Caratteristiche
        Get
            Return New CaratteristicheStruct(CNullS(_row("PRODUCT_ID")))
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Stops Avvia's loop and closes the stream.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _rec.Ferma()
        _disposed = True
        Chiudi()
        SyncLock _blocco
            If _fotogramma IsNot Nothing Then _fotogramma.Dispose()
            _fotogramma = Nothing
        End SyncLock
    End Sub
End Class
