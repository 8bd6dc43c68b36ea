' Plugs camera discovery and live video sources into the host's video-provider interface.
' CreateVideoSource keeps one camera object per DeviceID in IpCamere. It builds a SonyIPCamera and
' starts its Avvia method on a background thread only the first time an ID is seen. FoundCameras
' runs a SonySearch and turns each device profile into a Hashtable of fields, with one entry per
' IP address. GetPnlSett passes preset data to the settings panel only when it is marked as
' "Sony", and playback and PTZ requests yield Nothing.
Imports Dalvidor.SorgenteVideo
Imports Dalvidor.DB
Imports Sony.CALLALIO

Public Class SonyProvider
    Implements IVideoProvider

    ''' <summary>
    ''' Keyed by Params.DeviceID, it holds the ICameraIP built for each device so that later
    ''' requests for the same ID reuse it.
    ''' </summary>
    Private IpCamere As New Hashtable

    Public Function CreateVideoSource(ByVal pms As Params) As ICameraIP Implements IVideoProvider.CreateVideoSource
        Dim ip As ICameraIP = Nothing
        Dim trs As Threading.Thread
        Dim Nuova As Boolean
        Nuova = True
        Try
            ' Every ric value falls into Case Else, so the kind of request does not change the
            ' result.
            Select Case pms.ric
                Case Else
                    ' A missing key gives Nothing, which fails the TypeOf test and leads to a new
                    ' camera being built and stored.
                    If TypeOf IpCamere(pms.DeviceID) Is ICameraIP Then
                        ip = DirectCast(IpCamere(pms.DeviceID), ICameraIP)
                        Nuova = False
                    Else
                        ip = New SonyIPCamera(pms.index, pms.cameraInfo, pms.Altro)
                        IpCamere(pms.DeviceID) = ip
                    End If

                    ' Avvia runs on its own background thread, so the caller gets the camera back
                    ' before start-up finishes and the thread does not keep the process alive; a
                    ' reused camera is not started again.
                    If Nuova Then
                        trs = New Threading.Thread(AddressOf ip.Avvia)
                        trs.Name = "SonyProvider-Avvia"
                        trs.IsBackground = True
                        trs.Priority = Threading.ThreadPriority.Lowest
                        trs.Start()
                    End If
            End Select

        Catch ex As Exception
            ' After logging, ip is returned as it stands: Nothing if the constructor threw, or the
            ' stored camera if the failure came later.
            Globali.ShowInLog("SonyProvider-CreateVideoSource", ex, "Sistema", "Sony")
        End Try
        Return ip
    End Function

    Public Function CreateVideoSource(ByVal pms As ParamsPB) As IPlayback Implements IVideoProvider.CreateVideoSource
        Dim ip As IPlayback = Nothing
        Try
            ' With no Case branches, ip stays Nothing for every request.
            Select Case pms.ric
            End Select

        Catch ex As Exception
            Globali.ShowInLog("SonyProvider-CreateVideoSource", ex, "Sistema", "Sony")
        End Try
        Return ip
    End Function

    ReadOnly Property Description() As String Implements Dalvidor.SorgenteVideo.IVideoProvider.Description
        Get
            Return "Sony IP Camera"
        End Get
    End Property

    ReadOnly Property Name() As String Implements Dalvidor.SorgenteVideo.IVideoProvider.Name
        Get
            Return "Sony IP Camera"
        End Get
    End Property

    Public Function GetPnlSett(ByVal dati As Hashtable, ByVal rw As System.Data.DataRow) As System.Windows.Forms.Control Implements Dalvidor.SorgenteVideo.IVideoProvider.GetPnlSett
        Try
            ' Data of another brand is dropped so the panel opens blank; a dati of Nothing passes
            ' through unchanged.
            If Not dati Is Nothing AndAlso Not dati("Marca") = "Sony" Then dati = Nothing
            Dim pnl As pnlImpostazioni = New pnlImpostazioni
            pnl.DatiIniziali = dati
            pnl.CameraRow = rw
            Return pnl
        Catch ex As Exception
            Globali.ShowInLog("SonyProvider-GetPnlSett", ex, "Sistema", "Sony")
            Return Nothing
        End Try
    End Function

    Public Function GetPnlPTZ(ByVal dati As Hashtable, ByVal rw As System.Data.DataRow) As System.Windows.Forms.Control Implements Dalvidor.SorgenteVideo.IVideoProvider.GetPnlPTZ
        Return Nothing
    End Function

    Public Function FoundCameras() As ArrayList Implements Dalvidor.SorgenteVideo.IVideoProvider.FoundCameras
        Try
            Dim FIndIp As New SonySearch
            ' Holds the IPs already emitted, so a device reported several times appears once,
            ' taking the fields of its first usable report.
            Dim dic As New Hashtable
            Dim cams As ArrayList = FIndIp.Trova
            Dim al As New ArrayList()
            For Each de As Discovery.DeviceProfile In cams

                Dim dicCam As New Hashtable
                dicCam("IP") = de.connect_info_.ip_addr_.ToString
                dicCam("ModelName") = de.general_info_.name_

                If dic(dicCam("IP")) Is Nothing AndAlso Not String.IsNullOrEmpty(dicCam("ModelName")) AndAlso dicCam("IP") <> "0.0.0.0" Then
                    dic(dicCam("IP")) = dicCam("IP")

                    dicCam("Marca") = "Sony"
                    ' ModelName and HostName take name_, and Port and HPort both take port_.
                    ' ProductID is prefixed with "callalio", the prefix the host routes to this
                    ' provider.
                    dicCam("Channel") = de.general_info_.channel_id_
                    dicCam("HostName") = de.general_info_.name_
                    dicCam("Mac") = de.network_info_.mac_addr_.ToString
                    dicCam("Port") = de.connect_info_.port_
                    dicCam("ProductID") = "callalio-" & de.general_info_.name_
                    dicCam("SerialNumber") = de.general_info_.serial_
                    dicCam("Version") = de.general_info_.version_
                    dicCam("HPort") = de.connect_info_.port_

                    al.Add(dicCam)
                End If
            Next
            ' An empty list means discovery gave nothing usable, while Nothing is returned only
            ' after an exception was logged.
            Return al
        Catch ex As Exception
            Globali.ShowInLog("SonyProvider-FoundCameras", ex, "Sistema", "Sony")
        End Try
        Return Nothing
    End Function
End Class
