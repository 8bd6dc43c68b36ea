' Plugs an MJPEG camera into the video-provider interface. CreateVideoSource builds an
' MJpegCameraJ from the index, camera info and Altro values in Params. It starts that camera's
' Avvia method on a low-priority background thread and returns the camera without waiting for
' Avvia. The settings panel is a pnlImpostazioni bound to the given data row.
Imports System.Threading
Imports system.Data
Imports Dalvidor.SorgenteVideo
Public Class MJpegProvider
  Implements Dalvidor.SorgenteVideo.IVideoProvider

  Public Function CreateVideoSource(ByVal pms As Dalvidor.SorgenteVideo.Params) As Dalvidor.SorgenteVideo.ICameraIP  Implements Dalvidor.SorgenteVideo.IVideoProvider.CreateVideoSource
    ' Stays Nothing if the constructor throws, so the caller gets Nothing instead of an exception.
    Dim cam As Dalvidor.SorgenteVideo.ICameraIP = Nothing
    Try
      cam = New MJpegCameraJ(pms.index, pms.cameraInfo, pms.Altro)
      Dim th As New Thread(AddressOf cam.Avvia)
      th.Name = "MJpegProvider-Avvia"
      ' As a background thread, Avvia does not keep the process alive on exit.
      th.IsBackground = True
      th.Priority = ThreadPriority.Lowest
      th.Start()
    Catch ex As System.Exception
      ' If construction succeeded but starting the thread failed, cam is still returned, not
      ' started.
      Dalvidor.DB.Globali.ShowInLog("MJpegProvider-CreateVideoSource()", ex, "Sistema", "MJpegCam")
    End Try
    Return cam

  End Function

  Public Function CreateVideoSource(ByVal pms As Dalvidor.SorgenteVideo.ParamsPB) As Dalvidor.SorgenteVideo.IPlayback Implements Dalvidor.SorgenteVideo.IVideoProvider.CreateVideoSource
    Return Nothing

  End Function

  Public ReadOnly Property Description() As String Implements Dalvidor.SorgenteVideo.IVideoProvider.Description
    Get
      Return "MJpeg Camera"
    End Get
  End Property

  Public ReadOnly Property Name() As String Implements Dalvidor.SorgenteVideo.IVideoProvider.Name
    Get
      Return "MJpeg Camera"
    End Get
  End Property

  Public Function GetPnlSett(ByVal dati As System.Collections.Hashtable, ByVal rw As System.Data.DataRow) As System.Windows.Forms.Control Implements Dalvidor.SorgenteVideo.IVideoProvider.GetPnlSett
    Dim pnl As New pnlImpostazioni
    pnl.CameraRow = rw
    Return pnl
  End Function

  Public Function FoundCameras() As System.Collections.ArrayList Implements Dalvidor.SorgenteVideo.IVideoProvider.FoundCameras
    Return Nothing
  End Function

  Public Function GetPnlPTZ(ByVal dati As System.Collections.Hashtable, ByVal rw As DataRow) As Windows.Forms.Control Implements IVideoProvider.GetPnlPTZ
    Return Nothing
  End Function
End Class
