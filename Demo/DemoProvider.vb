' Plugs a demo camera into the video-provider interface: CreateVideoSource builds a DemoPlayJ from
' the supplied parameters and starts it on its own thread. The settings panel is the only other
' member that returns something real; playback, discovery and PTZ return nothing or an empty list.
Imports System.Windows.Forms

Public Class DemoProvider
    Implements Dalvidor.SorgenteVideo.IVideoProvider

#Region "IVideoProvider"

    Function CreateVideoSource(ByVal pms As Dalvidor.SorgenteVideo.Params) As Dalvidor.SorgenteVideo.ICameraIP Implements Dalvidor.SorgenteVideo.IVideoProvider.CreateVideoSource
        Dim cam As Dalvidor.SorgenteVideo.ICameraIP = Nothing
        Try
            cam = New DemoPlayJ(pms.index, pms.cameraInfo, pms.Altro)

            ' Avvia runs on a background thread, so the call returns at once and the camera may
            ' still be starting when it is returned.
            Dim t As New System.Threading.Thread(AddressOf cam.Avvia)
            t.Name = "DemoProvider-Avvia"
            t.IsBackground = True
            t.Priority = Threading.ThreadPriority.Lowest
            t.Start()

        Catch ex As Exception
            ' If the constructor throws, cam stays Nothing and the caller receives Nothing. If
            ' only the thread start fails, the camera is returned without Avvia having run.
            Dalvidor.DB.Globali.ShowInLog("DemoProvider-CreateVideoSource()", ex, "Sistema", "Demo")
        End Try
        Return cam
    End Function
    ''' <summary>
    ''' Playback is not offered, so this overload always yields Nothing.
    ''' </summary>
    Function CreateVideoSource(ByVal pms As Dalvidor.SorgenteVideo.ParamsPB) As Dalvidor.SorgenteVideo.IPlayback Implements Dalvidor.SorgenteVideo.IVideoProvider.CreateVideoSource
        Return Nothing
    End Function
    ReadOnly Property Description() As String Implements Dalvidor.SorgenteVideo.IVideoProvider.Description
        Get
            Return "Demo Camera"
        End Get
    End Property
    ReadOnly Property Name() As String Implements Dalvidor.SorgenteVideo.IVideoProvider.Name
        Get
            Return "Demo Camera"
        End Get
    End Property
    Function GetPnlSett(ByVal dati As System.Collections.Hashtable, ByVal rw As System.Data.DataRow) As System.Windows.Forms.Control Implements Dalvidor.SorgenteVideo.IVideoProvider.GetPnlSett
        ' The dati table is ignored and the panel only receives the camera row.
        Dim pnl As New pnlImpostazioni
        pnl.CameraRow = rw
        Return pnl
    End Function
    Function FoundCameras() As System.Collections.ArrayList Implements Dalvidor.SorgenteVideo.IVideoProvider.FoundCameras
        ' Discovery does nothing here, so callers always get an empty list.
        Dim lst As New ArrayList
        Try

        Catch ex As Exception
            Dalvidor.DB.Globali.ShowInLog("DemoProvider-FoundCameras()", ex, "Sistema", "Demo")
        End Try
        Return lst
    End Function
    Function GetPnlPTZ(ByVal dati As System.Collections.Hashtable, ByVal rw As System.Data.DataRow) As System.Windows.Forms.Control Implements Dalvidor.SorgenteVideo.IVideoProvider.GetPnlPTZ
        Return Nothing
    End Function
#End Region

End Class
