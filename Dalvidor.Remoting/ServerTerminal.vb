Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports System.Runtime.Remoting.Channels.Tcp

Public Class ServerTerminal
    ''' <summary>
    ''' Shared, so one channel per process links StartListening to Disconnect.
    ''' </summary>
    Private Shared m_Channel As Tcp.TcpChannel

    Public Shared Sub StartListening(ByVal port As Integer, ByVal tipo As Type, Optional ByVal RemotingChannelName As String = "TCP-Recordia")
        Dim serverFormatterSink As New Channels.BinaryServerFormatterSinkProvider()
        ' Full lets the server deserialize delegates and object references sent by clients, which
        ' subscribing to the remote events requires.
        serverFormatterSink.TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Full
        Dim clientFormatterSink As New Channels.BinaryClientFormatterSinkProvider()

        Dim props As Collections.Hashtable
        props = New Collections.Hashtable()
        props("port") = port
        props("name") = RemotingChannelName
        ' The channel listens on port, but only requests from the local machine are accepted.
        props("rejectRemoteRequests") = "true"
        m_Channel = New Channels.Tcp.TcpChannel(props, clientFormatterSink, serverFormatterSink)

        ChannelServices.RegisterChannel(m_Channel, False)

        Dim objName As String = "RemotingRecordiaObj"
        ' Singleton: one instance of tipo, created on the first call, serves every client, so its
        ' state is shared among them.
        Dim objMode As WellKnownObjectMode = WellKnownObjectMode.Singleton
        Dim entry As WellKnownServiceTypeEntry
        entry = New WellKnownServiceTypeEntry(tipo, objName, objMode)
        ' Registered once: after Disconnect only the channel comes back (a second registration throws).
        If Not RemotingConfiguration.GetRegisteredWellKnownServiceTypes().Any(Function(t) t.ObjectUri = objName) Then RemotingConfiguration.RegisterWellKnownServiceType(entry)
    End Sub

    Public Shared Sub Disconnect()
        Try
            If Not m_Channel Is Nothing Then
                Try
                    ' Errors while stopping are ignored, so the channel is still unregistered
                    ' below.
                    m_Channel.StopListening(Nothing)
                    System.Threading.Thread.Sleep(100)
                Catch ex As Exception

                End Try
                System.Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(m_Channel)
                ' Cleared so a later Disconnect does nothing and StartListening can register the
                ' same channel name again.
                m_Channel = Nothing
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
