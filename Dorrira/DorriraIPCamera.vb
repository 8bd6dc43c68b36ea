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
    Inherits TelecameraBase

    Private Const FRAMERATE As Integer = 10
    Private Const RICONNESSIONE As Integer = 5000

    Private hLogon As IntPtr
    Private hPicture As IntPtr
    ''' <summary>
    ''' Kept in a field so the delegate lives as long as the picture channel that calls it.
    ''' </summary>
    Private PictureCallbackD As PictureCallback
    Private fine As New ManualResetEvent(False)
    Private riavvio As Boolean
    Private lettore As Thread

    Public Sub New(ByVal index As Integer, ByVal row As DataRow, ByVal altro As Object)
        MyBase.New(index, row, altro)
        DorriraFunc.Init()
        _camState = New CamStateStruct(enCamState.disconnesso, FRAMERATE, 1000 / FRAMERATE, 0)
        PictureCallbackD = New PictureCallback(AddressOf fPictureCallback)
    End Sub

    Public Overrides Sub Avvia()
        lettore = Thread.CurrentThread
        Dim ultimo As HHERR_CODE = HHERR_CODE.HHERR_SUCCESS
        Dim attesa As Integer = 0
        Do Until fine.WaitOne(attesa)
            If riavvio Then riavvio = False : Chiudi()
            Dim rc As HHERR_CODE = If(hPicture = IntPtr.Zero, Collega(), HHNET_CapturePicture(hPicture))
            If rc <> HHERR_CODE.HHERR_SUCCESS Then
                Chiudi()
                If rc <> ultimo Then SollevaOnError(New CamErrorEventArgs(New Exception("Telecamera " & CameraName & " non raggiungibile: " & rc.ToString), "Dorrira", rc))
            ElseIf ultimo <> HHERR_CODE.HHERR_SUCCESS Then
                SollevaOnLog(New CamLogEventArgs("Dorrira", "Telecamera " & CameraName & " di nuovo collegata", 0, False, EventLogEntryType.Information))
            End If
            ultimo = rc
            CambiaStato(If(rc = HHERR_CODE.HHERR_SUCCESS, enCamState.play, enCamState.disconnesso))
            attesa = If(rc = HHERR_CODE.HHERR_SUCCESS, 1000 \ FRAMERATE, RICONNESSIONE)
        Loop
        Chiudi()
        CambiaStato(enCamState.disconnesso)
    End Sub

    ''' <summary>
    ''' Logs on to the server of the row and opens the picture channel of its CHANNEL_NO.
    ''' </summary>
    Private Function Collega() As HHERR_CODE
        Dim ip As New StringBuilder(CNullS(CameraRow("SERVER_IP")))
        Dim porta As UShort = CUShort(CNullI(CameraRow("STREAMING_PORT")))
        Dim utente As New StringBuilder(CNullS(CameraRow("USERNAME")))
        Dim password As New StringBuilder(CNullS(CameraRow("PASSWORD")))
        Dim hWnd As IntPtr
        Dim rc As HHERR_CODE = HHNET_LogonServer(ip, porta, Nothing, utente, password, CUInt(CameraID), hLogon, hWnd)
        If rc <> HHERR_CODE.HHERR_SUCCESS Then Return rc
        Dim info As New HHOPEN_PICTURE_INFO
        info.dwClientID = CUInt(CameraID)
        info.nOpenChannel = CUInt(CNullI(CameraRow("CHANNEL_NO")))
        info.protocolType = NET_PROTOCOL_TYPE.NET_PROTOCOL_TCP
        info.funcPictureCallback = PictureCallbackD
        Return HHNET_OpenPicture(ip, BitConverter.ToInt16(BitConverter.GetBytes(porta), 0), Nothing, utente, password, info, hPicture, IntPtr.Zero)
    End Function

    Private Sub Chiudi()
        If hPicture <> IntPtr.Zero Then HHNET_ClosePicture(hPicture) : hPicture = IntPtr.Zero
        If hLogon <> IntPtr.Zero Then HHNET_LogoffServer(hLogon) : hLogon = IntPtr.Zero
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
                SyncLock _blocco
                    If _immagine IsNot Nothing Then _immagine.Dispose()
                    _immagine = nuova
                    _camState.ImmLength = nPicLen
                End SyncLock
            End Using
            SollevaOnImgCallback()
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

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
    ''' Stops Avvia, which closes the picture channel and logs off.
    ''' </summary>
    Protected Overrides Sub Arresta()
        fine.Set()
        If lettore IsNot Nothing AndAlso lettore IsNot Thread.CurrentThread Then lettore.Join(5000)
    End Sub
End Class
