Imports System.IO
Imports System.Threading
Imports Dalvidor.SorgenteVideo

''' <summary>
''' The HTTP-client camera of client mode (IpCameraInit with Accesso other than ±1, ±2): Avvia asks
''' the web server of Globali.ServerData for the frame of its CAMERA_ID (/jpeg?camid=N&amp;ris=WxH,
''' through AccDatiHTTP) every msIpCameraRefresh ms and keeps the latest for LeggiImmagine. Its state
''' follows the server's (SVGlobali.SetFromRemoteState: a frame received is the server's play); when
''' the server is lost it raises OnError once and asks again every RITENTA ms.
''' </summary>
Public Class RecordiaHTTP
    Implements ICameraIP

    Private Const RITENTA As Integer = 2000

    Public Event OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs) Implements ICameraIP.OnError
    Public Event OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs) Implements ICameraIP.OnLog
    Public Event OnImgCallback(ByVal sender As Object, ByVal e As ImgCallbackEventArgs) Implements ICameraIP.OnImgCallback
    Public Event OnChangeState(ByVal sender As Object, ByVal e As CamCambiaStatoEventArgs) Implements ICameraIP.OnChangeState

    Private _index As Integer
    Private _stato As New CamStateStruct(enCamState.disconnessoS, 0, 0, 0)
    Private ReadOnly _blocco As New Object
    Private _fotogramma As Bitmap
    Private _jpeg As Byte()
    Private _ultimo As DateTime
    Private _ris As New Size(640, 480)
    Private ReadOnly _nconn As String = Guid.NewGuid.ToString("N")
    Private ReadOnly _attesa As New AutoResetEvent(False)
    Private _disposed As Boolean

    Public Sub New(ByVal index As Integer, ByVal row As DataRow)
        _index = index
        CameraRow = row
    End Sub

    Public Sub Avvia() Implements ICameraIP.Avvia
        Dim inErrore As Boolean = False
        Do Until _disposed
            Try
                Dim richiesta As Net.HttpWebRequest = AccDatiHTTP.InvioRichiestaDati(String.Format("jpeg?camid={0}&ris={1}x{2}&nconn={3}", CameraID, _ris.Width, _ris.Height, _nconn))
                Using risposta As Net.WebResponse = richiesta.GetResponse(), ms As New MemoryStream
                    risposta.GetResponseStream.CopyTo(ms)
                    NuovoFotogramma(ms.ToArray)
                End Using
                If inErrore Then RaiseEvent OnLog(Me, New CamLogEventArgs("RecordiaHTTP-Avvia", CameraName & ": collegata al server", 0, False, EventLogEntryType.Information))
                inErrore = False
                _attesa.WaitOne(CInt(msIpCameraRefresh))
            Catch ex As Exception
                CambiaStato(enCamState.disconnesso)
                If Not _disposed AndAlso Not inErrore Then
                    inErrore = True
                    RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "RecordiaHTTP-Avvia", 0))
                End If
                _attesa.WaitOne(RITENTA)
            End Try
        Loop
    End Sub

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

    Private Sub CambiaStato(ByVal statoServer As enCamState)
        Dim stato As enCamState = SVGlobali.SetFromRemoteState(statoServer, _stato.stato)
        If _stato.stato = stato Then Return
        _stato.stato = stato
        RaiseEvent OnChangeState(Me, New CamCambiaStatoEventArgs(CameraID, CameraName, stato))
    End Sub

    Public Sub Riavvia() Implements ICameraIP.Riavvia
        _attesa.Set()
    End Sub
    Public Function LeggiImmagine() As Bitmap Implements ICameraIP.LeggiImmagine
        Return LeggiImmagine(Size.Empty)
    End Function
    ''' <summary>
    ''' The latest frame at size (asked of the server from then on), or the error picture while the
    ''' server is lost.
    ''' </summary>
    Public Function LeggiImmagine(ByVal size As Size) As Bitmap Implements ICameraIP.LeggiImmagine
        SyncLock _blocco
            If size.Width > 0 AndAlso size.Height > 0 Then _ris = size Else size = _ris
            If _fotogramma Is Nothing OrElse (_stato.stato And enCamState.disconnessoS) = enCamState.disconnessoS Then Return Utility.create_BMP(size)
            Return New Bitmap(_fotogramma, size)
        End SyncLock
    End Function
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
        Return Nothing
    End Function
    ''' <summary>
    ''' A ZalvaRel camera's panel without a camera handle: its commands go to the server (ServerData).
    ''' </summary>
    Public Function GetPnlPTZ() As Control Implements ICameraIP.GetPnlPTZ
        If SVGlobali.vp Is Nothing OrElse Not Text.RegularExpressions.Regex.IsMatch(CNullS(CameraRow("PRODUCT_ID")), "^(acm|acd|tcm|tcd)", Text.RegularExpressions.RegexOptions.IgnoreCase) Then Return Nothing
        Return SVGlobali.vp.GetPnlPTZ(Nothing, CameraRow)
    End Function
    Public Function AvviaRec() As Boolean Implements ICameraIP.AvviaRec
        Return False
    End Function
    Public Function StopRec() As Object Implements ICameraIP.StopRec
        Return Nothing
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
            Return _stato
        End Get
        Set(ByVal value As CamStateStruct)
            _stato = value
        End Set
    End Property
    Public ReadOnly Property CameraName() As String Implements ICameraIP.CameraName
        Get
            Return CNullS(CameraRow("CAMERA_NAME"))
        End Get
    End Property
    Public ReadOnly Property CameraID() As Integer Implements ICameraIP.CameraID
        Get
            Return CNullI(CameraRow("CAMERA_ID"))
        End Get
    End Property
    Public Property CameraRow() As DataRow Implements ICameraIP.CameraRow
    Public Property TextEnable() As Boolean Implements ICameraIP.TextEnable
    Public Property Altro() As Object Implements ICameraIP.Altro
    Public ReadOnly Property Index() As Integer Implements ICameraIP.Index
        Get
            Return _index
        End Get
    End Property
    Public Property RECORDING_ID() As Guid Implements ICameraIP.RECORDING_ID
    Public Property ShowOrigSize() As Boolean Implements ICameraIP.ShowOrigSize
    Public ReadOnly Property Width() As Integer Implements ICameraIP.Width
        Get
            Return _ris.Width
        End Get
    End Property
    Public ReadOnly Property Height() As Integer Implements ICameraIP.Height
        Get
            Return _ris.Height
        End Get
    End Property
    Public ReadOnly Property CodecID() As Integer Implements ICameraIP.CodecID
        Get
            Return 0
        End Get
    End Property
    Public ReadOnly Property MAC_IP() As String Implements ICameraIP.MAC_IP
        Get
            Return String.Empty
        End Get
    End Property
    Public Property inCiclico() As Boolean Implements ICameraIP.inCiclico
    Public ReadOnly Property Caratteristiche() As CaratteristicheStruct Implements ICameraIP.Caratteristiche
        Get
            Return New CaratteristicheStruct(CNullS(CameraRow("PRODUCT_ID")))
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        _disposed = True
        _attesa.Set()
        SyncLock _blocco
            If _fotogramma IsNot Nothing Then _fotogramma.Dispose()
            _fotogramma = Nothing
        End SyncLock
    End Sub
End Class
