Imports System.Drawing
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Dalvidor.SorgenteVideo

''' <summary>
''' Checks the camera provider's discovery answer, its live frames read through ICameraIP, and how a
''' camera with no address fails and then recovers.
''' </summary>
Public Class SonyTests

    ''' <summary>
    ''' A camera row as the program reads it from CAMERA_CONFIGURATION.
    ''' </summary>
    Private Shared Function Riga(ByVal ip As String) As DataRow
        ' The columns are added with no type, so they take the DataColumn default of String, and
        ' the numbers 1 and 80 are stored as text.
        Dim t As New DataTable
        For Each c As String In {"CAMERA_ID", "CAMERA_NAME", "SERVER_IP", "HTTP_PORT", "USERNAME", "PASSWORD", "PRODUCT_ID", "MAC"}
            t.Columns.Add(c)
        Next
        ' Rows.Add returns the row it added, and that row stays in its table, so a test can later
        ' edit the same object the camera was given.
        Return t.Rows.Add(1, "Ingresso", ip, 80, "admin", "admin", "callalio-IPCAM-1", "")
    End Function

    <Fact>
    Public Sub FoundCamerasRiportaLaTelecameraCheRispondeAllaRicerca()
        ' The stand-in camera answers the discovery probe on a free port of this machine.
        Using udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            Environment.SetEnvironmentVariable("CALLALIO_DISCOVERY_TARGET", udp.Client.LocalEndPoint.ToString)
            ' A background thread does not keep the test process alive if Rispondi never returns.
            Dim camera As New Thread(Sub() CallalioCamera.Program.Rispondi(udp)) With {.IsBackground = True}
            camera.Start()
            ' FoundCameras runs on the test thread while the other thread answers the probe.
            Dim trovate As ArrayList = New Sony.SonyProvider().FoundCameras()
            Assert.Equal(1, trovate.Count)
            Dim h As Hashtable = trovate(0)
            Assert.Equal("127.0.0.1", h("IP"))
            Assert.Equal("IPCAM-1", h("ModelName"))
            Assert.Equal("00:11:22:33:44:55", h("Mac"))
            ' The host sends a row to SonyProvider only when its PRODUCT_ID starts with callalio.
            Assert.StartsWith("callalio", h("ProductID").ToString.ToLower)
        End Using
    End Sub

    <Fact>
    Public Sub IFotogrammiDellaTelecameraArrivanoALeggiImmagine()
        Dim cam As ICameraIP = New Sony.SonyProvider().CreateVideoSource(New Params(0, "1", Riga("127.0.0.1"), enRichiestaVd.unico, Nothing))
        Try
            Dim img As Bitmap = Nothing
            ' Polls up to 50 times, 100 ms apart, which is about five seconds. It stops once a
            ' frame has arrived and the state is play.
            For i As Integer = 1 To 50
                img = cam.LeggiImmagine()
                If img IsNot Nothing AndAlso cam.camState.stato = enCamState.play Then Exit For
                Thread.Sleep(100)
            Next
            Assert.Equal(enCamState.play, cam.camState.stato)
            Assert.Equal(New Size(320, 240), img.Size)
            ' The second colour bar of the stand-in's picture is yellow, but for a moving white band
            ' 8 rows high: the BGR rows were copied in place.
            Assert.True(Enumerable.Range(0, 240).Count(Function(y) img.GetPixel(60, y).ToArgb = Color.Yellow.ToArgb) >= 232)
            ' The overload with a size gives back a frame of exactly that size.
            Assert.Equal(New Size(160, 120), cam.LeggiImmagine(New Size(160, 120)).Size)
        Finally
            ' Dispose is in Finally, so the camera is stopped even when an assertion fails.
            cam.Dispose()
        End Try
        Assert.Equal(enCamState.disconnesso, cam.camState.stato)
    End Sub

    <Fact>
    Public Sub UnaTelecameraSenzaIndirizzoDaErroreESiRicollegaQuandoLoHa()
        ' An empty SERVER_IP is the parameter the camera rejects.
        Dim rw As DataRow = Riga("")
        Dim cam As New Sony.SonyIPCamera(0, rw, Nothing)
        Dim errore As CamErrorEventArgs = Nothing
        Dim fallita As New ManualResetEvent(False), tornata As New ManualResetEvent(False)
        ' Keeps the error arguments and wakes the waiting test.
        AddHandler cam.OnError, Sub(s, e)
                                    errore = e
                                    fallita.Set()
                                End Sub
        ' Any log event counts as the sign that the camera is back.
        AddHandler cam.OnLog, Sub(s, e) tornata.Set()
        ' Avvia runs on its own thread so the test can wait on both events meanwhile.
        Dim avvio As New Thread(AddressOf cam.Avvia) With {.IsBackground = True}
        avvio.Start()
        Try
            Assert.True(fallita.WaitOne(5000))
            Assert.Equal(CInt(Sony.CALLALIO.CommonDef.CALLALIO_ERROR.SNCERR_INVALID_PARAMETER), errore.Codice)
            Assert.Null(cam.LeggiImmagine())
            ' The camera's own row gets a reachable address, and the test then waits up to ten
            ' seconds for a log event.
            rw("SERVER_IP") = "127.0.0.1"
            Assert.True(tornata.WaitOne(10000))
        Finally
            cam.Dispose()
        End Try
    End Sub
End Class
