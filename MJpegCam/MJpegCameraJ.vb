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
    Inherits TelecameraBase

    Private Const RITENTA As Integer = 2000
    Private Const ATTESA As Integer = 10000

    Private _richiesta As HttpWebRequest
    Private ReadOnly _attesa As New AutoResetEvent(False)
    Private _riavvio, _disposed As Boolean

    Public Sub New(ByVal index As Integer, ByVal row As DataRow, ByVal altro As Object)
        MyBase.New(index, row, altro)
        TextEnable = True
    End Sub

#Region "Main"
    Public Overrides Sub Avvia()
        Dim inErrore As Boolean = False
        Do Until _disposed
            Try
                _richiesta = CType(WebRequest.Create(Indirizzo()), HttpWebRequest)
                _richiesta.Credentials = New NetworkCredential(CNullS(CameraRow("USERNAME")), CNullS(CameraRow("PASSWORD")))
                _richiesta.Timeout = ATTESA
                _richiesta.ReadWriteTimeout = ATTESA
                Using risposta As WebResponse = _richiesta.GetResponse
                    inErrore = False
                    SollevaOnLog(New CamLogEventArgs("MJpegCameraJ-Avvia", CameraName & ": collegata a " & Indirizzo(), 0, False, EventLogEntryType.Information))
                    LeggiFotogrammi(New BufferedStream(risposta.GetResponseStream))
                End Using
                Throw New EndOfStreamException(CameraName & ": flusso MJPEG interrotto")
            Catch ex As Exception
                CambiaStato(enCamState.disconnesso)
                ' One error per loss; a restart or Dispose is not one.
                If Not _disposed AndAlso Not _riavvio AndAlso Not inErrore Then
                    inErrore = True
                    SollevaOnError(New CamErrorEventArgs(ex, "MJpegCameraJ-Avvia", 0))
                End If
            End Try
            _attesa.WaitOne(RITENTA)
            _riavvio = False
        Loop
    End Sub

    Private Function Indirizzo() As String
        Dim porta As Integer = CNullI(CameraRow("HTTP_PORT"))
        If porta = 0 Then porta = 80
        Return "http://" & CNullS(CameraRow("SERVER_IP")) & ":" & porta & "/"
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
                NuovoJpeg(LeggiJpeg(flusso, lunghezza))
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

    Public Overrides Sub Riavvia()
        _riavvio = True
        Chiudi()
    End Sub

    Private Sub Chiudi()
        Dim richiesta As HttpWebRequest = _richiesta
        If richiesta IsNot Nothing Then richiesta.Abort()
        _attesa.Set()
    End Sub

    Public Overrides Function LeggiImmagine() As Bitmap
        Return LeggiImmagine(Size.Empty)
    End Function

    ''' <summary>
    ''' A new picture the caller disposes: the latest frame scaled to size (its own size when size
    ''' is empty) with the camera's name, time and state mark, or the error picture while the
    ''' device is lost.
    ''' </summary>
    Public Overrides Function LeggiImmagine(ByVal size As Size) As Bitmap
        SyncLock _blocco
            If _immagine Is Nothing OrElse _camState.stato = enCamState.disconnesso Then
                Return Utility.create_BMP(If(size.Width = 0 OrElse size.Height = 0, New Size(320, 240), size))
            End If
            If size.Width = 0 OrElse size.Height = 0 Then size = _immagine.Size
            Dim testo As String = If(TextEnable, CameraName & " " & Now.ToString("dd/MM/yyyy HH:mm:ss"), String.Empty)
            Return Utility.ResizeImageGDI(_immagine, size.Width, size.Height, testo, Utility.GetRes(camState.stato), String.Empty)
        End SyncLock
    End Function

    ''' <summary>
    ''' The latest JPEG as received.
    ''' </summary>
    Public Overrides Function getFrame(ByRef i As Integer, ByRef serie As Guid) As SVGlobali.VideoFrame
        Return FotogrammaJpeg(serie)
    End Function

    Public Overrides Function GetPnlSett() As Control
        Dim pnl As New pnlImpostazioni
        pnl.CameraRow = CameraRow
        Return pnl
    End Function
#End Region

    ''' <summary>
    ''' Stops Avvia's loop and closes the stream.
    ''' </summary>
    Protected Overrides Sub Arresta()
        _disposed = True
        Chiudi()
    End Sub
End Class
