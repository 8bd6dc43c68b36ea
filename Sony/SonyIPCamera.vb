Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Dalvidor.SorgenteVideo
Imports Dalvidor.DB.TypeCheck
Imports Sony.CALLALIO.CommonDef
Imports Sony.CALLALIO.Core
Imports Sony.CALLALIO.StreamLib

''' <summary>
''' Sony network camera over the CALLALIO stream library (Sony.CALLALIO.StreamLib). Avvia opens a stream handle on the
''' camera of the row (SERVER_IP, HTTP_PORT, USERNAME, PASSWORD), starts it and reads the current
''' decoded picture (top-down BGR24) at the camera's frame rate, keeping a copy for LeggiImmagine.
''' Any call that fails raises OnError with its CALLALIO_ERROR, closes the stream and tries again
''' every RICONNESSIONE ms; OnLog tells when the camera is back.
''' </summary>
Public Class SonyIPCamera
    Inherits TelecameraBase

    Private Const FRAMERATE As Integer = 10
    Private Const RICONNESSIONE As Integer = 5000

    Private handle As Integer
    Private buffer As IntPtr
    Private lunghezza As UInteger
    Private fine As New ManualResetEvent(False)
    Private riavvio As Boolean
    Private lettore As Thread

    Public Sub New(ByVal index As Integer, ByVal row As DataRow, ByVal altro As Object)
        MyBase.New(index, row, altro)
        _camState = New CamStateStruct(enCamState.disconnesso, FRAMERATE, 1000 / FRAMERATE, 0)
    End Sub

    Public Overrides Sub Avvia()
        lettore = Thread.CurrentThread
        Dim ultimo As CALLALIO_ERROR = CALLALIO_ERROR.CALLALIO_ERR_NONE
        Dim attesa As Integer = 0
        Do Until fine.WaitOne(attesa)
            If riavvio Then riavvio = False : Chiudi()
            Dim rc As CALLALIO_ERROR = If(handle = 0, Collega(), Leggi())
            If rc <> CALLALIO_ERROR.CALLALIO_ERR_NONE Then
                Chiudi()
                If rc <> ultimo Then SollevaOnError(New CamErrorEventArgs(New Exception("Telecamera " & CameraName & " non raggiungibile: " & rc.ToString), "Sony", rc))
            ElseIf ultimo <> CALLALIO_ERROR.CALLALIO_ERR_NONE Then
                SollevaOnLog(New CamLogEventArgs("Sony", "Telecamera " & CameraName & " di nuovo collegata", 0, False, EventLogEntryType.Information))
            End If
            ultimo = rc
            CambiaStato(If(rc = CALLALIO_ERROR.CALLALIO_ERR_NONE, enCamState.play, enCamState.disconnesso))
            attesa = If(rc = CALLALIO_ERROR.CALLALIO_ERR_NONE, CInt(_camState.msFrameEvery), RICONNESSIONE)
        Loop
        Chiudi()
        CambiaStato(enCamState.disconnesso)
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
        net.CamIpAddr = CNullS(CameraRow("SERVER_IP"))
        net.CamIpVersion = IPVERSION.CALLALIO_IPVER_IPV4
        net.CamPort = CUShort(CNullI(CameraRow("HTTP_PORT")))
        net.ProxyIpAddr = ""
        net.User = CNullS(CameraRow("USERNAME"))
        net.Password = CNullS(CameraRow("PASSWORD"))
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
        SyncLock _blocco
            If _immagine IsNot Nothing Then _immagine.Dispose()
            _immagine = nuova
            _camState.ImmLength = scritti
            If info.UserData.FrmRate > 0 Then _camState.framerate = info.UserData.FrmRate : _camState.msFrameEvery = 1000 / info.UserData.FrmRate
        End SyncLock
        SollevaOnImgCallback()
        Return rc
    End Function

    Private Sub Chiudi()
        If handle = 0 Then Return
        StreamLib.Stop(handle)
        StreamLib.Finalize(handle)
        StreamLib.CloseHandle(handle)
        handle = 0
    End Sub

    Public Overrides Sub Riavvia()
        riavvio = True
    End Sub

    Public Overrides Function AvviaLive() As Boolean
        Return False
    End Function

    Public Overrides Function StopLive() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Stops Avvia, which stops and closes the stream.
    ''' </summary>
    Protected Overrides Sub Arresta()
        fine.Set()
        If lettore IsNot Nothing AndAlso lettore IsNot Thread.CurrentThread Then lettore.Join(5000)
    End Sub
End Class
