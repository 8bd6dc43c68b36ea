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
    Inherits TelecameraBase

    Private Const RITENTA As Integer = 2000

    Private _ris As New Size(640, 480)
    Private ReadOnly _nconn As String = Guid.NewGuid.ToString("N")
    Private ReadOnly _attesa As New AutoResetEvent(False)
    Private _disposed As Boolean

    Public Sub New(ByVal index As Integer, ByVal row As DataRow)
        MyBase.New(index, row, Nothing)
        _camState = New CamStateStruct(enCamState.disconnessoS, 0, 0, 0)
    End Sub

    Public Overrides Sub Avvia()
        Dim inErrore As Boolean = False
        Do Until _disposed
            Try
                Dim richiesta As Net.HttpWebRequest = AccDatiHTTP.InvioRichiestaDati(String.Format("jpeg?camid={0}&ris={1}x{2}&nconn={3}", CameraID, _ris.Width, _ris.Height, _nconn))
                Using risposta As Net.WebResponse = richiesta.GetResponse(), ms As New MemoryStream
                    risposta.GetResponseStream.CopyTo(ms)
                    NuovoJpeg(ms.ToArray)
                End Using
                If inErrore Then SollevaOnLog(New CamLogEventArgs("RecordiaHTTP-Avvia", CameraName & ": collegata al server", 0, False, EventLogEntryType.Information))
                inErrore = False
                _attesa.WaitOne(CInt(msIpCameraRefresh))
            Catch ex As Exception
                CambiaStato(enCamState.disconnesso)
                If Not _disposed AndAlso Not inErrore Then
                    inErrore = True
                    SollevaOnError(New CamErrorEventArgs(ex, "RecordiaHTTP-Avvia", 0))
                End If
                _attesa.WaitOne(RITENTA)
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' The server's state (a frame received is its play) becomes this camera's by SetFromRemoteState.
    ''' </summary>
    Protected Overrides Sub CambiaStato(ByVal statoServer As enCamState)
        MyBase.CambiaStato(SVGlobali.SetFromRemoteState(statoServer, _camState.stato))
    End Sub

    Public Overrides Sub Riavvia()
        _attesa.Set()
    End Sub
    Public Overrides Function LeggiImmagine() As Bitmap
        Return LeggiImmagine(Size.Empty)
    End Function
    ''' <summary>
    ''' The latest frame at size (asked of the server from then on), or the error picture while the
    ''' server is lost.
    ''' </summary>
    Public Overrides Function LeggiImmagine(ByVal size As Size) As Bitmap
        SyncLock _blocco
            If size.Width > 0 AndAlso size.Height > 0 Then _ris = size Else size = _ris
            If _immagine Is Nothing OrElse (_camState.stato And enCamState.disconnessoS) = enCamState.disconnessoS Then Return Utility.create_BMP(size)
            Return New Bitmap(_immagine, size)
        End SyncLock
    End Function
    Public Overrides Function getFrame(ByRef i As Integer, ByRef serie As Guid) As SVGlobali.VideoFrame
        Return FotogrammaJpeg(serie)
    End Function
    ''' <summary>
    ''' A ZalvaRel camera's panel without a camera handle: its commands go to the server (ServerData).
    ''' </summary>
    Public Overrides Function GetPnlPTZ() As Control
        If SVGlobali.vp Is Nothing OrElse Not Text.RegularExpressions.Regex.IsMatch(CNullS(CameraRow("PRODUCT_ID")), "^(acm|acd|tcm|tcd)", Text.RegularExpressions.RegexOptions.IgnoreCase) Then Return Nothing
        Return SVGlobali.vp.GetPnlPTZ(Nothing, CameraRow)
    End Function
    ''' <summary>
    ''' The server records; this camera does not, so its state never carries the rec flag.
    ''' </summary>
    Public Overrides Function AvviaRec() As Boolean
        Return False
    End Function
    Public Overrides Function StopRec() As Object
        Return Nothing
    End Function
    Public Overrides Function AvviaLive() As Boolean
        Return False
    End Function
    Public Overrides Function StopLive() As Boolean
        Return False
    End Function
    Public Overrides ReadOnly Property Width() As Integer
        Get
            Return _ris.Width
        End Get
    End Property
    Public Overrides ReadOnly Property Height() As Integer
        Get
            Return _ris.Height
        End Get
    End Property
    Public Overrides ReadOnly Property MAC_IP() As String
        Get
            Return String.Empty
        End Get
    End Property
    Protected Overrides Sub Arresta()
        _disposed = True
        _attesa.Set()
    End Sub
End Class
