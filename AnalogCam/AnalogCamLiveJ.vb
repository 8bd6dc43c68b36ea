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
    Inherits TelecameraBase

    ''' <summary>Frame size asked of every capture card; the video-format command changes it.</summary>
    Public Shared _vSize As New Size(320, 240)

    Public AnalogIndex As Integer = 0
    Public SubAnalogIndex As Integer = -1

    Private WithEvents videoSource As VideoCaptureDevice
    Private WithEvents cBar As CrossBar
    ''' <summary>The latest frame, under objLock: its own, as Dispose leaves it (the base releases _immagine).</summary>
    Private img As Bitmap
    Private ultimoFrame As Date
    Private inStop As Boolean = False
    Private disposedValue As Boolean = False
    Private objLock As New Object
    Private conLock As New Object

    Public Sub New(ByVal index As Integer, ByVal row As DataRow, ByVal altro As Object)
        MyBase.New(index, row, altro)
        TextEnable = True
    End Sub

#Region "Main"
    ''' <summary>
    ''' Connects, then checks every half second: with no frame for 5 seconds the source is reported
    ''' lost (OnError) and reconnected; its first frames after that are logged (OnLog).
    ''' </summary>
    Public Overrides Sub Avvia()
        Dim perso As Boolean = False
        Do Until disposedValue
            Try
                SyncLock conLock
                    If inStop Then
                    ElseIf cBar Is Nothing AndAlso videoSource Is Nothing Then
                        Connetti()
                    ElseIf Now.Subtract(ultimoFrame).TotalSeconds > 5 Then
                        If Not perso Then SollevaOnError(New CamErrorEventArgs(New TimeoutException("Nessun fotogramma dalla scheda analogica " & AnalogIndex), CameraName, 0))
                        perso = True
                        Disconnetti()
                    ElseIf perso AndAlso _camState.stato = enCamState.play Then
                        perso = False
                        SollevaOnLog(New CamLogEventArgs(CameraName, "Fotogrammi ripresi", 0, False, EventLogEntryType.Information))
                    End If
                End SyncLock
            Catch ex As Exception
                If Not perso Then SollevaOnError(New CamErrorEventArgs(ex, CameraName, 0))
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

    Public Overrides Sub Riavvia()
        SyncLock conLock
            inStop = False
            ' The card's other inputs restart with it, so that a new frame size reaches them all.
            If cBar IsNot Nothing Then FermaCrossBar(cBar)
            Disconnetti()
        End SyncLock
    End Sub

    Public Overrides Function LeggiImmagine() As Bitmap
        SyncLock objLock
            If img Is Nothing Then Return Nothing
            Return New Bitmap(img)
        End SyncLock
    End Function

    Public Overrides Function LeggiImmagine(ByVal size As Size) As Bitmap
        SyncLock objLock
            If img Is Nothing Then Return Nothing
            Return Utility.ResizeImage(img, size.Width, size.Height, If(TextEnable, CameraName, String.Empty))
        End SyncLock
    End Function

    Public Overrides Function getFrame(ByRef i As Integer, ByRef serie As Guid) As SVGlobali.VideoFrame
        Return Nothing
    End Function

    Public Overrides Function GetPnlSett() As Control
        Return New pnlImpostazioni With {.CameraRow = CameraRow}
    End Function
#End Region

#Region "Properties"
    Public Overrides ReadOnly Property Width() As Integer
        Get
            Return _vSize.Width
        End Get
    End Property

    Public Overrides ReadOnly Property Height() As Integer
        Get
            Return _vSize.Height
        End Get
    End Property
#End Region

    ''' <summary>
    ''' "StartCamera" / "StopCamera" turn the camera on and off (IpCameraInit keeps stopped analog
    ''' cameras); a number, the video format sent by the web server, picks the capture frame size
    ''' from the card's VideoCapabilities and restarts the capture.
    ''' </summary>
    Public Overrides Sub Comando(ByVal cmd As Object)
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

    Protected Overrides Sub Arresta()
        SyncLock conLock
            disposedValue = True
            Disconnetti()
        End SyncLock
    End Sub

End Class
