Imports System.Threading
Imports AForge.Video.DirectShow
Imports Dalvidor.DB
Imports Dalvidor.SorgenteVideo

''' <summary>
''' Live analog camera. Its frames come from capture card AnalogIndex: through the card's CrossBar
''' (input SubAnalogIndex) when several cameras share the card, straight from the card when
''' SubAnalogIndex is -1. Avvia keeps the source connected until Dispose.
''' </summary>
Public Class AnalogCamLiveJ
    Implements ICameraIP

    ''' <summary>Frame size asked of every capture card; the video-format command changes it.</summary>
    Public Shared _vSize As New Size(320, 240)

    Public AnalogIndex As Integer = 0
    Public SubAnalogIndex As Integer = -1

    Public Event OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs) Implements ICameraIP.OnError
    Public Event OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs) Implements ICameraIP.OnLog
    Public Event OnImgCallback(ByVal sender As Object, ByVal e As ImgCallbackEventArgs) Implements ICameraIP.OnImgCallback
    Public Event OnChangeState(ByVal sender As Object, ByVal e As CamCambiaStatoEventArgs) Implements ICameraIP.OnChangeState

    Private WithEvents videoSource As VideoCaptureDevice
    Private WithEvents cBar As CrossBar
    Private _index As Integer
    Private _row As DataRow
    Private img As Bitmap
    Private ultimoFrame As Date
    Private inStop As Boolean = False
    Private disposedValue As Boolean = False
    Private objLock As New Object
    Private conLock As New Object

    Public Sub New(ByVal index As Integer, ByVal row As DataRow, ByVal altro As Object)
        _index = index
        _row = row
        Me.Altro = altro
    End Sub

#Region "Main"
    ''' <summary>
    ''' Connects, then checks every half second: with no frame for 5 seconds the source is reported
    ''' lost (OnError) and reconnected; its first frames after that are logged (OnLog).
    ''' </summary>
    Public Sub Avvia() Implements ICameraIP.Avvia
        Dim perso As Boolean = False
        Do Until disposedValue
            Try
                SyncLock conLock
                    If inStop Then
                    ElseIf cBar Is Nothing AndAlso videoSource Is Nothing Then
                        Connetti()
                    ElseIf Now.Subtract(ultimoFrame).TotalSeconds > 5 Then
                        If Not perso Then RaiseEvent OnError(Me, New CamErrorEventArgs(New TimeoutException("Nessun fotogramma dalla scheda analogica " & AnalogIndex), CameraName, 0))
                        perso = True
                        Disconnetti()
                    ElseIf perso AndAlso _camState.stato = enCamState.play Then
                        perso = False
                        RaiseEvent OnLog(Me, New CamLogEventArgs(CameraName, "Fotogrammi ripresi", 0, False, EventLogEntryType.Information))
                    End If
                End SyncLock
            Catch ex As Exception
                If Not perso Then RaiseEvent OnError(Me, New CamErrorEventArgs(ex, CameraName, 0))
                perso = True
            End Try
            Thread.Sleep(500)
        Loop
    End Sub

    Private Sub Connetti()
        ultimoFrame = Now
        If SubAnalogIndex >= 0 Then
            ' One CrossBar per card, kept in the provider's list of analog streams; only the inputs
            ' of running cameras are enabled.
            SyncLock AnalogCamProvider.videoSources
                If AnalogCamProvider.videoSources(AnalogIndex) Is Nothing Then
                    Dim cb As New CrossBar(AnalogIndex)
                    For i As Integer = 0 To 3
                        cb(i) = False
                    Next
                    AnalogCamProvider.videoSources(AnalogIndex) = cb
                End If
                cBar = AnalogCamProvider.videoSources(AnalogIndex)
                cBar(SubAnalogIndex) = True
            End SyncLock
        Else
            Dim vs As New VideoCaptureDevice(AnalogCamProvider.videoDevices(AnalogIndex).MonikerString)
            vs.DesiredFrameSize = _vSize
            vs.DesiredFrameRate = 10
            videoSource = vs
            vs.Start()
        End If
    End Sub

    ''' <summary>Turns this camera's crossbar input off (the card stops with its last input) or stops its card.</summary>
    Private Sub Disconnetti()
        Dim cb As CrossBar = cBar
        cBar = Nothing
        If cb IsNot Nothing Then
            cb(SubAnalogIndex) = False
            If Not (cb(0) OrElse cb(1) OrElse cb(2) OrElse cb(3)) Then FermaCrossBar(cb)
        End If
        Dim vs As VideoCaptureDevice = videoSource
        videoSource = Nothing
        If vs IsNot Nothing Then
            vs.SignalToStop()
            vs.WaitForStop()
        End If
        camState = New CamStateStruct(enCamState.disconnesso, 0, 0, 0)
    End Sub

    ''' <summary>Stops a card's CrossBar; every camera on it lets it go (StopChannels) and reconnects to a new one.</summary>
    Private Sub FermaCrossBar(ByVal cb As CrossBar)
        SyncLock AnalogCamProvider.videoSources
            If AnalogCamProvider.videoSources(AnalogIndex) Is cb Then AnalogCamProvider.videoSources.Remove(AnalogIndex)
        End SyncLock
        cb.StopCamera()
    End Sub

    Private Sub cBar_StopChannels(ByVal sender As Object) Handles cBar.StopChannels
        cBar = Nothing
    End Sub

    Private Sub cBar_NewFrame(ByVal sender As Object, ByVal eventArgs As AForge.Video.NewFrameEventArgs) Handles cBar.NewFrame
        If CInt(sender) = SubAnalogIndex Then NuovoFrame(eventArgs.Frame)
    End Sub

    Private Sub videoSource_NewFrame(ByVal sender As Object, ByVal eventArgs As AForge.Video.NewFrameEventArgs) Handles videoSource.NewFrame
        NuovoFrame(eventArgs.Frame)
    End Sub

    Private Sub NuovoFrame(ByVal frame As Bitmap)
        Dim ora As Date = Now
        SyncLock objLock
            If img IsNot Nothing Then img.Dispose()
            img = New Bitmap(frame)
            Dim ms As Double = Math.Max(ora.Subtract(ultimoFrame).TotalMilliseconds, 1)
            camState = New CamStateStruct(enCamState.play, CInt(1000 / ms), ms, 0)
            ultimoFrame = ora
        End SyncLock
    End Sub

    Public Sub Riavvia() Implements ICameraIP.Riavvia
        SyncLock conLock
            inStop = False
            ' The card's other inputs restart with it, so that a new frame size reaches them all.
            If cBar IsNot Nothing Then FermaCrossBar(cBar)
            Disconnetti()
        End SyncLock
    End Sub

    Public Function LeggiImmagine() As Bitmap Implements ICameraIP.LeggiImmagine
        SyncLock objLock
            If img Is Nothing Then Return Nothing
            Return New Bitmap(img)
        End SyncLock
    End Function

    Public Function LeggiImmagine(ByVal size As Size) As Bitmap Implements ICameraIP.LeggiImmagine
        SyncLock objLock
            If img Is Nothing Then Return Nothing
            Return Utility.ResizeImage(img, size.Width, size.Height, If(TextEnable, CameraName, String.Empty))
        End SyncLock
    End Function

    Public Function getFrame(ByRef i As Integer, ByRef serie As Guid) As SVGlobali.VideoFrame Implements ICameraIP.getFrame
        Return Nothing
    End Function

    Public Function DrawFrame(ByVal g As IntPtr, ByVal dimens As Size) As Boolean Implements ICameraIP.DrawFrame
        Return False
    End Function

    Public Function GetPnlSett() As Control Implements ICameraIP.GetPnlSett
        Return New pnlImpostazioni With {.CameraRow = _row}
    End Function

    Public Function GetPnlPTZ() As Control Implements ICameraIP.GetPnlPTZ
        Return Nothing
    End Function

    Public Function AvviaRec() As Boolean Implements ICameraIP.AvviaRec
        Return _rec.Avvia()
    End Function

    Public Function StopRec() Implements ICameraIP.StopRec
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
#End Region

#Region "Properties"
    Private _camState As CamStateStruct
    Private ReadOnly _rec As New Registrazione(Me)
    Public Property camState As CamStateStruct Implements ICameraIP.camState
        Get
            Return _rec.Stato(_camState)
        End Get
        Set(ByVal value As CamStateStruct)
            _camState = value
        End Set
    End Property
    Public Property TextEnable As Boolean = True Implements ICameraIP.TextEnable
    Public Property Altro As Object Implements ICameraIP.Altro
    Public Property RECORDING_ID As Guid Implements ICameraIP.RECORDING_ID
    Public Property ShowOrigSize As Boolean Implements ICameraIP.ShowOrigSize
    Public Property inCiclico As Boolean Implements ICameraIP.inCiclico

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

    Public ReadOnly Property Index() As Integer Implements ICameraIP.Index
        Get
            Return _index
        End Get
    End Property

    Public ReadOnly Property Width() As Integer Implements ICameraIP.Width
        Get
            Return _vSize.Width
        End Get
    End Property

    Public ReadOnly Property Height() As Integer Implements ICameraIP.Height
        Get
            Return _vSize.Height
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

    Public ReadOnly Property Caratteristiche() As CaratteristicheStruct Implements ICameraIP.Caratteristiche
        Get
            Return New CaratteristicheStruct(CNullS(_row("PRODUCT_ID")))
        End Get
    End Property
#End Region

    ''' <summary>
    ''' "StartCamera" / "StopCamera" turn the camera on and off (IpCameraInit keeps stopped analog
    ''' cameras); a number, the video format sent by the web server, picks the capture frame size
    ''' from the card's VideoCapabilities and restarts the capture.
    ''' </summary>
    Public Sub Comando(ByVal cmd As Object) Implements ICameraIP.Comando
        Try
            If CStr(cmd) = "StartCamera" Then
                inStop = False
            ElseIf CStr(cmd) = "StopCamera" Then
                SyncLock conLock
                    inStop = True
                    Disconnetti()
                End SyncLock
            ElseIf IsNumeric(cmd) Then
                _vSize = New VideoCaptureDevice(AnalogCamProvider.videoDevices(AnalogIndex).MonikerString).VideoCapabilities(CInt(cmd)).FrameSize
                Riavvia()
            End If
        Catch ex As Exception
            ShowInLog("AnalogCamLiveJ-Comando()", ex, "Sistema", "AnalogCam")
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _rec.Ferma()
        SyncLock conLock
            disposedValue = True
            Disconnetti()
        End SyncLock
    End Sub

End Class
