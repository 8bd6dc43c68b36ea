' Exposes the Dorrira camera type to the video framework by handing out live camera objects, a
' settings panel and the list of cameras found on the network. Live cameras are cached by device
' ID, so the first request for an ID builds a DorriraIPCamera and starts its Avvia on a
' low-priority background thread, while later requests get the cached instance without starting it
' again. Discovery is handed to a new DorriraSearch on each call. The methods that build objects
' log their exceptions instead of throwing them, so callers can receive Nothing.
Imports System.Threading.Thread
Imports System.Threading
Imports Dalvidor.SorgenteVideo
Imports Dalvidor.DB
Imports System.Collections
Imports Dorrira.HHNetInterface

Public Class DorriraProvider
    Implements Dalvidor.SorgenteVideo.IVideoProvider

    ''' <summary>
    ''' Holds each camera built by CreateVideoSource, keyed by pms.DeviceID, so repeated requests
    ''' share one instance; nothing in this class removes entries.
    ''' </summary>
    Private IpCamere As New Hashtable

    Public Sub New()
    End Sub

    Public Shared Sub Init()

    End Sub

    Public Function CreateVideoSource(ByVal pms As Dalvidor.SorgenteVideo.Params) As ICameraIP Implements Dalvidor.SorgenteVideo.IVideoProvider.CreateVideoSource
        Dim CamIp As ICameraIP = Nothing
        Dim inDiz As Boolean = True
        Try
            Dim ric As enRichiestaVd = pms.ric
            ' A missing key yields Nothing from the Hashtable, which fails the TypeOf test, so an
            ' unknown ID takes the Else branch and creates a camera.
            If TypeOf (IpCamere(pms.DeviceID)) Is ICameraIP Then
                CamIp = DirectCast(IpCamere(pms.DeviceID), ICameraIP)
                inDiz = False
            Else
                CamIp = New DorriraIPCamera(pms.index, pms.cameraInfo, pms.Altro)
                IpCamere(pms.DeviceID) = CamIp
            End If
            ' inDiz stays True only for a camera created in this call, so Avvia runs once per
            ' cached instance; the method returns without waiting for Avvia to finish.
            If inDiz Then
                Dim t As New Thread(AddressOf CamIp.Avvia)
                t.Name = "DorriraProvider-Avvia"
                t.IsBackground = True
                t.Priority = ThreadPriority.Lowest
                t.Start()
            End If


        Catch ex As Exception
            Dalvidor.DB.Globali.ShowInLog("DorriraProvider-CreateVideoSource", ex, "Sistema", "Dorrira")
        End Try
        ' On an exception CamIp may still be Nothing, or a camera that was already cached before
        ' the failure.
        Return CamIp
    End Function

    Public Function CreateVideoSource(ByVal pms As ParamsPB) As IPlayback Implements IVideoProvider.CreateVideoSource
        Dim pb As IPlayback = Nothing
        Try
            Dim ric As enRichiestaVd = pms.ric
        Catch ex As Exception
            Dalvidor.DB.Globali.ShowInLog("DorriraProvider-CreateVideoSource", ex, "Sistema", "Dorrira")
        End Try
        Return pb
    End Function

    Public ReadOnly Property Description() As String Implements Dalvidor.SorgenteVideo.IVideoProvider.Description
        Get
            Return "Dorrira IP Camera"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements Dalvidor.SorgenteVideo.IVideoProvider.Name
        Get
            Return "Dorrira IP Camera"
        End Get
    End Property

    Public Function GetPnlSett(ByVal dati As Hashtable, ByVal rw As DataRow) As Windows.Forms.Control Implements Dalvidor.SorgenteVideo.IVideoProvider.GetPnlSett
        Try
            ' Initial data is passed to the panel only when its Marca is "Dorrira"; otherwise the
            ' panel receives Nothing.
            If dati IsNot Nothing AndAlso Not dati("Marca") = "Dorrira" Then
                dati = Nothing
            End If
            ' A new panel is built on every call, and rw is passed through even when dati was
            ' dropped.
            Dim p As New pnlImpostazioni
            p.DatiIniziali = dati
            p.CameraRow = rw
            Return p
        Catch ex As Exception
            Dalvidor.DB.Globali.ShowInLog("DorriraProvider-GetPnlSett", ex, "Sistema", "Dorrira")
        End Try
        Return Nothing
    End Function

    Public Function GetPnlPTZ(ByVal dati As Hashtable, ByVal rw As DataRow) As Windows.Forms.Control Implements Dalvidor.SorgenteVideo.IVideoProvider.GetPnlPTZ
        Dim p As Windows.Forms.Control = Nothing
        Try


        Catch ex As Exception
            Dalvidor.DB.Globali.ShowInLog("DorriraProvider-GetPnlPTZ", ex, "Sistema", "Dorrira")
        End Try
        Return p
    End Function

    ''' <summary>
    ''' Runs a new search on every call, blocking for about nine seconds; any exception is logged
    ''' and Nothing is returned, so callers must handle Nothing as well as an empty list.
    ''' </summary>
    Public Function FoundCameras() As ArrayList Implements Dalvidor.SorgenteVideo.IVideoProvider.FoundCameras
        Try
            ' A fresh search object per call means its duplicate filter and result list start
            ' empty each time.
            Dim s As New DorriraSearch()
            Dim l As ArrayList = s.Trova()
            Return l
        Catch ex As Exception
            Dalvidor.DB.Globali.ShowInLog("DorriraProvider-FoundCameras", ex, "Sistema", "Dorrira")
        End Try
        Return Nothing
    End Function
End Class
