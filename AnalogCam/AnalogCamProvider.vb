' Finds the DirectShow video input devices and hands out one live camera source per call to the
' first CreateVideoSource overload. The device list is enumerated once on first use and kept in a
' shared field. The AnalogIndex and SubAnalogIndex counters are shared, so successive calls walk
' through the devices in order. When the crossbar setting is 1, each device is used for four
' crossbar inputs before the walk moves on. Each new source's Avvia runs on its own low-priority
' background thread, and the source is returned without waiting for it.
Imports Dalvidor.DB
Imports Dalvidor.SorgenteVideo
Imports AForge.Video.DirectShow
Imports System.ComponentModel
Imports System.Threading

Public Class AnalogCamProvider
    Implements IVideoProvider

    ''' <summary>
    ''' Device index given to the next created source. Once it reaches videoDevices.Count,
    ''' CreateVideoSource creates nothing more and returns Nothing.
    ''' </summary>
    Public Shared AnalogIndex As Integer = 0        'Indice di scansione dei canali analogici
    ''' <summary>
    ''' Crossbar input handed to the next camera on the current card. It runs 0 to 3 (the four
    ''' inputs of CrossBar), then the card index advances.
    ''' </summary>
    Public Shared SubAnalogIndex As Integer = 0      'gestisce i canali tanti all'interno di uno analogico

    ''' <summary>
    ''' Nothing until TrovaCamere runs, which CreateVideoSource and FoundCameras do lazily on first
    ''' use.
    ''' </summary>
    Public Shared videoDevices As FilterInfoCollection = Nothing   'Elenco delle camere
    Public Shared videoSources As New Hashtable                    'Elenco streaming analogici


    ''' <summary>
    ''' Each call enumerates the devices again and replaces the shared list, then logs how many were
    ''' found.
    ''' </summary>
    Public Shared Sub TrovaCamere()
        videoDevices = New FilterInfoCollection(FilterCategory.VideoInputDevice)
        ShowInLog("TrovaCamere", "N. di canali analogici trovati:" & videoDevices.Count, "Sistema", "AnalogCamProvider", False)
    End Sub

    Public Function CreateVideoSource(ByVal pms As Dalvidor.SorgenteVideo.Params) As Dalvidor.SorgenteVideo.ICameraIP Implements Dalvidor.SorgenteVideo.IVideoProvider.CreateVideoSource
        Dim SorgenteVideo As ICameraIP = Nothing

        Try
            If videoDevices Is Nothing Then
                TrovaCamere()
            End If
            ' Only the value 1 turns on cycling through crossbar inputs; any other value gives
            ' each source a device of its own.
            Dim crossbar As Integer = CStrI(Imposta.Item("crossbar"))
            If videoDevices.Count > AnalogIndex Then
                SorgenteVideo = New AnalogCamLiveJ(pms.index, pms.cameraInfo, pms.Altro)
                CType(SorgenteVideo, AnalogCamLiveJ).AnalogIndex = AnalogIndex
                If crossbar = 1 Then
                    CType(SorgenteVideo, AnalogCamLiveJ).SubAnalogIndex = SubAnalogIndex
                    ' Starting from 0/0 with the crossbar on, calls assign (0,0), (0,1), (0,2),
                    ' (0,3), then (1,0).
                    If SubAnalogIndex < 3 Then
                        SubAnalogIndex += 1
                    Else
                        AnalogIndex += 1
                        SubAnalogIndex = 0
                    End If
                Else
                    ' -1 marks a source that uses the whole device with no crossbar input.
                    CType(SorgenteVideo, AnalogCamLiveJ).SubAnalogIndex = -1
                    AnalogIndex += 1
                End If
                ' Starting on a background thread keeps the caller from blocking while the device
                ' opens, and stops the thread from keeping the process alive.
                Dim tref As New Thread(AddressOf SorgenteVideo.Avvia)
                tref.Name = "AnalogCamProvider-Avvia"
                tref.IsBackground = True
                tref.Priority = ThreadPriority.Lowest
                tref.Start()
            End If
        Catch ex As Exception
            ' If the failure happens after construction, the partly set up source is still
            ' returned; otherwise the result is Nothing.
            ShowInLog("AnalogCamProvider-CreateVideoSource()", ex, "Sistema", "AnalogCam")
        End Try

        Return SorgenteVideo
    End Function

    ''' <summary>
    ''' Playback is not provided by this source type.
    ''' </summary>
    Public Function CreateVideoSource(ByVal pms As ParamsPB) As IPlayback Implements Dalvidor.SorgenteVideo.IVideoProvider.CreateVideoSource
        Return Nothing
    End Function

    Public ReadOnly Property Description() As String Implements Dalvidor.SorgenteVideo.IVideoProvider.Description
        Get
            Return "Analog Camera"
        End Get
    End Property


    Public ReadOnly Property Name() As String Implements Dalvidor.SorgenteVideo.IVideoProvider.Name
        Get
            Return "Analog Camera"
        End Get
    End Property


    ''' <summary>
    ''' The dati table is not used; the panel is bound only to the camera row.
    ''' </summary>
    Public Function GetPnlSett(ByVal dati As System.Collections.Hashtable, ByVal rw As System.Data.DataRow) As System.Windows.Forms.Control Implements Dalvidor.SorgenteVideo.IVideoProvider.GetPnlSett
        Dim pnl As New pnlImpostazioni
        pnl.CameraRow = rw
        Return pnl
    End Function

    ''' <summary>
    ''' The keys HostName and Version hold the device name and moniker string. The list order
    ''' matches the indices that AnalogIndex walks.
    ''' </summary>
    Public Function FoundCameras() As System.Collections.ArrayList Implements Dalvidor.SorgenteVideo.IVideoProvider.FoundCameras
        Dim res As New ArrayList
        Dim dic As Hashtable
        Try
            If videoDevices Is Nothing Then
                TrovaCamere()
            End If
            For i As Integer = 0 To videoDevices.Count - 1
                dic = New Hashtable
                dic("HostName") = videoDevices(i).Name
                dic("Version") = videoDevices(i).MonikerString
                res.Add(dic)
            Next
        Catch ex As Exception
            ShowInLog("AnalogCamProvider-FoundCameras()", ex, "Sistema", "AnalogCam")
        End Try
        Return res
    End Function

    Public Function GetPnlPTZ(ByVal dati As Hashtable, ByVal rw As DataRow) As System.Windows.Forms.Control Implements Dalvidor.SorgenteVideo.IVideoProvider.GetPnlPTZ
        Return Nothing
    End Function

End Class
