Imports Dalvidor.SorgenteVideo

''' <summary>
''' The HTTP-client camera of client mode (IpCameraInit with Accesso other than ±1, ±2). Issue [K2]
''' makes it read the frames of a running server's web server (route /jpeg?camid=...&amp;ris=WxH);
''' until then it only holds its row and gives blank frames.
''' </summary>
Public Class RecordiaHTTP
    Implements ICameraIP

    Public Event OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs) Implements ICameraIP.OnError
    Public Event OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs) Implements ICameraIP.OnLog
    Public Event OnImgCallback(ByVal sender As Object, ByVal e As ImgCallbackEventArgs) Implements ICameraIP.OnImgCallback
    Public Event OnChangeState(ByVal sender As Object, ByVal e As CamCambiaStatoEventArgs) Implements ICameraIP.OnChangeState

    Private _index As Integer

    Public Sub New(ByVal index As Integer, ByVal row As DataRow)
        _index = index
        CameraRow = row
    End Sub

    Public Sub Avvia() Implements ICameraIP.Avvia
    End Sub
    Public Sub Riavvia() Implements ICameraIP.Riavvia
    End Sub
    Public Function LeggiImmagine() As Bitmap Implements ICameraIP.LeggiImmagine
        Return LeggiImmagine(New Size(320, 240))
    End Function
    Public Function LeggiImmagine(ByVal size As Size) As Bitmap Implements ICameraIP.LeggiImmagine
        Return New Bitmap(size.Width, size.Height)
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
            Return 0
        End Get
    End Property
    Public ReadOnly Property Height() As Integer Implements ICameraIP.Height
        Get
            Return 0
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
    End Sub
End Class
