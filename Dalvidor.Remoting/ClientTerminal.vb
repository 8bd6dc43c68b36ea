Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports System.Runtime.Remoting.Channels.Tcp

Public Class ClientTerminal

    Private m_Channel As Tcp.TcpChannel

    Public Function Connect(ByVal serverName As String, ByVal port As Integer, ByVal tipo As Type, Optional ByVal RemotingChannelName As String = "TCP-Recordia") As Object
        Dim serverFormatterSink As New Channels.BinaryServerFormatterSinkProvider()
        serverFormatterSink.TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Low
        Dim clientFormatterSink As New Channels.BinaryClientFormatterSinkProvider()
        Dim props As Collections.Hashtable
        props = New Collections.Hashtable()
        props("name") = RemotingChannelName
        ' Port 0 picks a free local port, so the server can call back into local
        ' MarshalByRefObjects such as the event wrappers.
        props("port") = 0
        props("rejectRemoteRequests") = "true"
        m_Channel = New Channels.Tcp.TcpChannel(props, clientFormatterSink, serverFormatterSink)

        ' Channel names must be unique in a process, so a second Connect with the same name before
        ' Disconnect throws.
        ChannelServices.RegisterChannel(m_Channel, False)
        Dim url As String = String.Format("tcp://{0}:{1}/RemotingRecordiaObj", serverName, port)
        ' Nothing goes over the network yet: an unreachable server only shows up at the first call
        ' on the proxy.
        Return Activator.GetObject(tipo, url)
    End Function

    Public Sub Disconnect()
        Try
            If Not m_Channel Is Nothing Then
                m_Channel.StopListening(Nothing)
                System.Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(m_Channel)
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
