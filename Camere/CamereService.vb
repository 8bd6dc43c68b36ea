Imports Dalvidor.DB.Globali
Imports Dalvidor.Remoting

''' <summary>
''' Every instance shares the same InitIPCamera, so a second service does not build another camera
''' server.
''' </summary>
Public Class CamereService
    Implements IDisposable

    Public Shared WithEvents InitIPCamera As IpCameraInit = Nothing
    Private Shared _inriavvio As Boolean = False
    Private Shared objlock As New Object

    Public Sub New()
        Init()
    End Sub


    Private Shared Sub Init()
        ' Clearing the flag lets a later failure, even one in this same run, start another
        ' restart.
        _inriavvio = False
        Try

            'aspetta che sia up il db...
            If ServerData Is Nothing Then
                Threading.Thread.Sleep(10)
            End If

            If InitIPCamera Is Nothing Then
                ' If the constructor throws, InitIPCamera stays Nothing and the next restart tries
                ' again.
                InitIPCamera = New IpCameraInit(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), -1)
            End If
            HttpCameraListener.AvviaServer()
            AvviaMediaServer()
        Catch ex As Exception
            ShowInLog("CamereService-Init()", ex, "Sistema", "Camere Service")
            ' With the 3 second wait in RecreateTh, failed starts are retried at least 8 seconds
            ' apart.
            Threading.Thread.Sleep(5000)
            Recreate()
        End Try
    End Sub

    Private Shared portaMedia As Integer = 0
    ''' <summary>
    ''' The playback's media server (RemoteMediaFile) on porta, else on RemotingPort of the settings,
    ''' and once the players' proxy to it (SVGlobali.RemoteMediaFileProxy, which PlaybackCTL reads).
    ''' While its channel is up later calls do nothing; after Recreate's Disconnect it starts again on
    ''' the same port.
    ''' </summary>
    Public Shared Sub AvviaMediaServer(Optional ByVal porta As Integer = 0)
        SyncLock GetType(RemoteMediaFile)
            If Runtime.Remoting.Channels.ChannelServices.GetChannel("TCP-Media") IsNot Nothing Then Exit Sub
            If porta <> 0 Then portaMedia = porta
            If portaMedia = 0 Then portaMedia = CStrI(Dalvidor.DB.Imposta.Item("RemotingPort"))
            ServerTerminal.StartListening(portaMedia, GetType(RemoteMediaFile), "TCP-Media")
            If Dalvidor.SorgenteVideo.SVGlobali.RemoteMediaFileProxy Is Nothing Then
                Dalvidor.SorgenteVideo.SVGlobali.RemoteMediaFileProxy = CType(New ClientTerminal().Connect("127.0.0.1", portaMedia, GetType(IRemoteMediaFile), "TCP-Player"), IRemoteMediaFile)
            End If
        End SyncLock
    End Sub

    Public Shared Sub Recreate()
        SyncLock (objlock)
            ' The flag stays set until Init runs again, so only one restart thread is started.
            If Not _inriavvio Then

                _inriavvio = True
                Dim _th As New Threading.Thread(AddressOf RecreateTh)
                _th.Name = "CamereService-RecreateTh"
                ' A background thread does not keep the process alive at exit.
                _th.IsBackground = True
                _th.Priority = Threading.ThreadPriority.Lowest
                _th.Start()
            End If
            _inriavvio = True
        End SyncLock

        ShowInLog("Sistema", "Riavvio Server telecamere in corso...", "Sistema", "Camere Service", False)
    End Sub
    Public Shared Sub RecreateTh()
        Try
            ServerTerminal.Disconnect()
        Catch ex As Exception

        End Try

        Threading.Thread.Sleep(3000)
        Init()
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            Try

                ServerTerminal.Disconnect()
                HttpCameraListener.CloseAll()
                If InitIPCamera IsNot Nothing Then InitIPCamera.Dispose()

            Catch ex As Exception
            End Try

        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
