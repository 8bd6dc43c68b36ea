Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports Dalvidor.DB
Imports Dalvidor.SorgenteVideo
Imports Dalvidor.SorgenteVideo.Win32

''' <summary>
''' Telecamera ZalvaRel (PRODUCT_ID acm, acd, tcm, tcd) sul KMpeg4 SDK. La connessione viene dalla riga
''' della telecamera; la callback d'immagine del SDK consegna i fotogrammi decodificati (24 bit BGR, righe
''' dall'alto), dei quali l'ultimo resta per LeggiImmagine. Senza fotogrammi per ATTESA_FRAME ms la
''' telecamera è persa e viene ricollegata. I comandi PTZ di pnlPTZ passano da kInvioComando.
''' </summary>
Public Class ZalvaRelIPCamera
    Inherits TelecameraBase

    Private Const ATTESA_FRAME As Integer = 10000

    Private h As IntPtr = IntPtr.Zero
    ' Resta referenziata finché il SDK può chiamarla.
    Private ReadOnly callback As SDK10000API.IMAGE_CALLBACK
    Private ReadOnly lockFrame As New Object
    Private frame() As Byte
    Private frameSize As Size
    Private dib As BITMAPINFO
    Private ultimoFrame As DateTime = DateTime.MinValue
    Private riconnetti As Boolean = False
    Private ReadOnly fermo As New ManualResetEvent(False)
    Private emailSospesaFino As DateTime = DateTime.MinValue
    Private _pnlPTZ As pnlPTZ
    Private disposedValue As Boolean = False

    Public Sub New(ByVal index As Integer, ByVal row As DataRow, ByVal altro As Object)
        MyBase.New(index, row, altro)
        TextEnable = True
        callback = AddressOf Immagine
    End Sub

#Region "Main"
    ''' <summary>
    ''' Runs on the provider's background thread until Dispose: connects, and connects again after
    ''' Riavvia or when frames stop, reporting the loss once and the return in the log.
    ''' </summary>
    Public Overrides Sub Avvia()
        Dim connessa As Boolean = True
        Do
            SyncLock Me
                If disposedValue Then Exit Do
                Dim ferma As Boolean = DateTime.Now.Subtract(ultimoFrame).TotalMilliseconds > ATTESA_FRAME
                If riconnetti OrElse ferma Then
                    If ferma AndAlso connessa AndAlso ultimoFrame <> DateTime.MinValue Then
                        Persa("Nessuna immagine dalla telecamera", 0)
                        connessa = False
                    End If
                    riconnetti = False
                    Dim esito As Byte = Connetti()
                    If esito <> SDK10000API.SDK10000_ERROR_NO_ERROR AndAlso connessa Then
                        Persa("Connessione non riuscita, errore KMpeg4 " & esito, esito)
                    ElseIf esito = SDK10000API.SDK10000_ERROR_NO_ERROR AndAlso Not connessa Then
                        SollevaOnLog(New CamLogEventArgs(CameraName, "Connessione ripristinata", 0, False, EventLogEntryType.Information))
                    End If
                    connessa = (esito = SDK10000API.SDK10000_ERROR_NO_ERROR)
                End If
            End SyncLock
        Loop Until fermo.WaitOne(1000)
    End Sub

    Private Function Connetti() As Byte
        If h = IntPtr.Zero Then h = SDK10000API.KOpenInterface()
        SDK10000API.KDisconnect(h)
        ultimoFrame = DateTime.Now
        Dim cfg As New SDK10000API.MEDIA_CONNECTION_CONFIG
        cfg.ContactType = TypeCheck.CNullI(CameraRow("TipoConnessione"))
        If cfg.ContactType = 0 Then cfg.ContactType = SDK10000API.CONTACT_TYPE.CONTACT_TYPE_UNICAST_WOC_PREVIEW
        cfg.ChannelNumber = CByte(TypeCheck.CNullI(CameraRow("CHANNEL_NO")))
        cfg.UniCastIP = Campo("SERVER_IP", 16)
        cfg.MultiCastIP = Campo(Nothing, 16)
        cfg.PlayFileName = Campo(Nothing, 256)
        cfg.UserID = Campo("USERNAME", 64)
        cfg.Password = Campo("PASSWORD", 64)
        cfg.HTTPPort = CUInt(TypeCheck.CNullI(CameraRow("HTTP_PORT")))
        cfg.ControlPort = CUInt(TypeCheck.CNullI(CameraRow("CONTROL_PORT")))
        cfg.StreamingPort = CUInt(TypeCheck.CNullI(CameraRow("STREAMING_PORT")))
        cfg.RTSPPort = CUInt(TypeCheck.CNullI(CameraRow("RTSP_PORT")))
        Dim esito As Byte = SDK10000API.KSetMediaConfig(h, cfg)
        If esito = SDK10000API.SDK10000_ERROR_NO_ERROR Then esito = SDK10000API.KConnect(h)
        If esito = SDK10000API.SDK10000_ERROR_NO_ERROR Then
            SDK10000API.KSetImageCallback(h, CUInt(Index), callback)
            esito = SDK10000API.KStartStreaming(h)
        End If
        CambiaStato(If(esito = SDK10000API.SDK10000_ERROR_NO_ERROR, enCamState.play, enCamState.disconnesso))
        Return esito
    End Function

    ''' <summary>A text column of the row as a zero-padded ASCII field of the given size.</summary>
    Private Function Campo(ByVal colonna As String, ByVal dimensione As Integer) As Byte()
        Dim b(dimensione - 1) As Byte
        If colonna IsNot Nothing Then
            Dim testo() As Byte = Encoding.ASCII.GetBytes(TypeCheck.CNullS(CameraRow(colonna)))
            Array.Copy(testo, b, Math.Min(testo.Length, dimensione - 1))
        End If
        Return b
    End Function

    ''' <summary>The camera's command URL, to which pnlPTZ appends its parameters.</summary>
    Private Function Link() As String
        Return String.Format("http://{0}:{1}/cgi-bin/encoder?USER={2}&PWD={3}", TypeCheck.CNullS(CameraRow("SERVER_IP")), TypeCheck.CNullI(CameraRow("HTTP_PORT")), TypeCheck.CNullS(CameraRow("USERNAME")), TypeCheck.CNullS(CameraRow("PASSWORD")))
    End Function

    Private Sub Persa(ByVal testo As String, ByVal codice As Integer)
        CambiaStato(enCamState.disconnesso)
        SollevaOnError(New CamErrorEventArgs(New ApplicationException(testo), "ZalvaRelIPCamera-" & CameraName, codice))
        If DateTime.Now > emailSospesaFino Then
            ThreadPool.QueueUserWorkItem(AddressOf Email.SpedisciEmail, New Object() {"Telecamera " & CameraName, testo, Email.EventType.NetworkLost})
        End If
    End Sub

    Private Sub Immagine(ByVal UserParam As UInteger, ByVal buf As IntPtr, ByVal len As UInteger, ByVal dwWidth As UInteger, ByVal dwHeight As UInteger)
        Try
            SyncLock lockFrame
                If frame Is Nothing OrElse frame.Length <> len Then ReDim frame(CInt(len) - 1)
                Marshal.Copy(buf, frame, 0, CInt(len))
                frameSize = New Size(CInt(dwWidth), CInt(dwHeight))
            End SyncLock
            Dim adesso As DateTime = DateTime.Now
            _camState.msFrameEvery = adesso.Subtract(ultimoFrame).TotalMilliseconds
            _camState.framerate = CInt(1000 / Math.Max(_camState.msFrameEvery, 1))
            _camState.ImmLength = len
            ultimoFrame = adesso
            SollevaOnImgCallback()
        Catch ex As Exception
            ShowInLog("ZalvaRelIPCamera-Immagine", ex, "Sistema", "ZalvaRel")
        End Try
    End Sub

    Public Overrides Sub Riavvia()
        riconnetti = True
    End Sub

    Public Overrides Function LeggiImmagine() As Bitmap
        Return LeggiImmagine(frameSize)
    End Function

    ''' <summary>A copy of the latest frame at the asked size, with name and time when TextEnable.</summary>
    Public Overrides Function LeggiImmagine(ByVal size As Size) As Bitmap
        If size.IsEmpty Then size = If(frameSize.IsEmpty, New Size(320, 240), frameSize)
        SyncLock lockFrame
            If frame Is Nothing Then Return Utility.create_BMP(size, "Nessuna immagine")
            If dib.bmiHeader.biWidth <> frameSize.Width OrElse dib.bmiHeader.biSizeImage <> frame.Length Then
                Utility.mf_PrepareDibBuffer(dib, frameSize.Width, frameSize.Height)
                dib.bmiHeader.biSizeImage = frame.Length
            End If
            Dim testo As String = If(TextEnable, CameraName & " " & DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"), Nothing)
            Dim pin As GCHandle = GCHandle.Alloc(frame, GCHandleType.Pinned)
            Try
                Return Utility.ResizeImageGDI(pin.AddrOfPinnedObject, frameSize, size, testo, Utility.GetResImage(camState.stato), Nothing, dib)
            Finally
                pin.Free()
            End Try
        End SyncLock
    End Function

    Public Overrides Function getFrame(ByRef i As Integer, ByRef serie As Guid) As SVGlobali.VideoFrame
        SyncLock lockFrame
            Return New SVGlobali.VideoFrame(CType(frame?.Clone, Byte()), frameSize.Width, frameSize.Height, ultimoFrame.ToFileTime, serie)
        End SyncLock
    End Function

    Public Overrides Function GetPnlSett() As Control
        Return New pnlImpostazioni With {.CameraRow = CameraRow}
    End Function

    ''' <summary>One panel per camera, so that its preset list and scan state last between calls.</summary>
    Public Overrides Function GetPnlPTZ() As Control
        SyncLock lockFrame
            If _pnlPTZ Is Nothing Then
                _pnlPTZ = New pnlPTZ
                _pnlPTZ.setPnlPTZ()
                _pnlPTZ.ipcam = Me
            End If
            _pnlPTZ.h = h
            _pnlPTZ.CameraID = CameraID
            _pnlPTZ.link = Link()
            Return _pnlPTZ
        End SyncLock
    End Function

    ''' <summary>
    ''' Sends a URL command (link plus parameters) to the camera of interface h and returns its
    ''' answer; without an interface there is nothing to send to.
    ''' </summary>
    Public Shared Function kInvioComando(ByVal h As IntPtr, ByVal url As String) As String
        If h = IntPtr.Zero Then Return String.Empty
        Dim risposta As New StringBuilder(8192)
        Dim lunghezza As UInteger = CUInt(risposta.Capacity)
        SDK10000API.KSendURLCommand(h, New StringBuilder(url), CUInt(url.Length), risposta, lunghezza)
        Return risposta.ToString
    End Function

    ''' <summary>Before a save-and-reboot: the connection loss that follows sends no email.</summary>
    Public Sub SospendiEmail()
        emailSospesaFino = DateTime.Now.AddMinutes(3)
    End Sub
#End Region

#Region "Properties"
    Public Overrides ReadOnly Property Width() As Integer
        Get
            Return frameSize.Width
        End Get
    End Property

    Public Overrides ReadOnly Property Height() As Integer
        Get
            Return frameSize.Height
        End Get
    End Property
#End Region

    ''' <summary>Stops the connection thread and closes the SDK interface.</summary>
    Protected Overrides Sub Arresta()
        fermo.Set()
        SyncLock Me
            If disposedValue Then Return
            disposedValue = True
            If _pnlPTZ IsNot Nothing Then _pnlPTZ.h = IntPtr.Zero
            If h <> IntPtr.Zero Then SDK10000API.KCloseInterface(h)
            h = IntPtr.Zero
        End SyncLock
    End Sub
End Class
