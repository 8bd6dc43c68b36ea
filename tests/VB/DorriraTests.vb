Imports System.Drawing
Imports System.Threading
Imports Dalvidor.SorgenteVideo
Imports Dorrira

''' <summary>
''' Dorrira cameras over the HHNetClient stand-in, whose server is 127.0.0.1:5000 with
''' HHNET_DEVICE_CHANNELS channels. The tests of this class run one after the other, so the
''' environment they set is theirs.
''' </summary>
Public Class DorriraTests

    ''' <summary>
    ''' Each call builds its own one-column-per-field table. Rows.Add takes the values in column
    ''' order: the four Integer columns, then the six String columns, with HTTP port 80, streaming
    ''' port 5000, user admin, an empty password and product "dorrira".
    ''' </summary>
    Private Shared Function RigaCamera(ByVal id As Integer, ByVal canale As Integer) As DataRow
        Dim t As New DataTable("CAMERA_CONFIGURATION")
        For Each c In {"CAMERA_ID", "HTTP_PORT", "STREAMING_PORT", "CHANNEL_NO"}
            t.Columns.Add(c, GetType(Integer))
        Next
        For Each c In {"CAMERA_NAME", "SERVER_IP", "USERNAME", "PASSWORD", "PRODUCT_ID", "MAC"}
            t.Columns.Add(c, GetType(String))
        Next
        Return t.Rows.Add(id, 80, 5000, canale, "Dorrira " & id, "127.0.0.1", "admin", "", "dorrira", "")
    End Function

    ''' <summary>
    ''' Polls every 50 ms for up to 10 s. It returns the result of one last check, so a condition
    ''' that turns true right at the deadline still counts.
    ''' </summary>
    Private Shared Function Attendi(ByVal condizione As Func(Of Boolean)) As Boolean
        Dim limite As Date = Date.Now.AddSeconds(10)
        Do Until condizione() OrElse Date.Now > limite
            Thread.Sleep(50)
        Loop
        Return condizione()
    End Function

    <Fact>
    Public Sub FoundCamerasUnaVocePerCanaleCheArrivaAlPannello()
        ' Set before the provider searches, so FoundCameras sees two channels; the Finally clears
        ' it so later tests get the default.
        Environment.SetEnvironmentVariable("HHNET_DEVICE_CHANNELS", "2")
        Try
            Dim provider As New DorriraProvider
            Dim trovate As ArrayList = provider.FoundCameras()
            Assert.Equal(2, trovate.Count)
            For n As Integer = 0 To 1
                Dim h As Hashtable = trovate(n)
                Assert.Equal("127.0.0.1", h("IP"))
                Assert.Equal(n, h("Channel"))
                Assert.Equal(CUShort(5000), h("VPort"))
                Assert.Equal("127.0.0.1:80:" & n, h("VideoServerID"))
            Next
            ' The settings panel takes the found camera into a new row.
            Dim riga As DataRow = RigaCamera(1, 0)
            ' Cleared first, so the assertion below proves that the panel wrote SERVER_IP from the
            ' found camera.
            riga("SERVER_IP") = DBNull.Value
            ' trovate(1) is channel 1, so the panel changes the row's CHANNEL_NO from 0 to 1.
            Using pnl = provider.GetPnlSett(trovate(1), riga)
                Assert.Equal("127.0.0.1", riga("SERVER_IP"))
                Assert.Equal(1, riga("CHANNEL_NO"))
            End Using
            ' Without a found camera it shows the row's numbers too
            Using pnl = provider.GetPnlSett(Nothing, RigaCamera(2, 1))
                ' Find searches all child controls, and the text box shows the row's
                ' STREAMING_PORT of 5000 as the text "5000".
                Assert.Equal("5000", pnl.Controls.Find("STREAMING_PORT", True)(0).Text)
            End Using
        Finally
            Environment.SetEnvironmentVariable("HHNET_DEVICE_CHANNELS", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub LeggiImmagineHaIFotogrammiDelCanale()
        Environment.SetEnvironmentVariable("HHNET_DEVICE_CHANNELS", "2")
        ' The row asks for channel 1, and the environment must already hold two channels before
        ' the source is created.
        Dim cam As ICameraIP = New DorriraProvider().CreateVideoSource(New Params(0, "2", RigaCamera(2, 1), enRichiestaVd.liveJpeg, Nothing))
        Try
            ' A width greater than 0 means the first frame has arrived, so LeggiImmagine does not
            ' return an empty picture.
            Assert.True(Attendi(Function() cam.Width > 0))
            Using img As Bitmap = cam.LeggiImmagine()
                Assert.Equal(New Size(352, 288), img.Size)
                ' Channel 1 turns the bars by one: the left bar is yellow (a white band moves down).
                Assert.Contains(Color.Yellow.ToArgb, {img.GetPixel(10, 50).ToArgb, img.GetPixel(10, 250).ToArgb})
            End Using
            ' With a size given, the frame comes back scaled to it, here half of 352×288.
            Using img As Bitmap = cam.LeggiImmagine(New Size(176, 144))
                Assert.Equal(New Size(176, 144), img.Size)
            End Using
            Assert.Equal(enCamState.play, cam.camState.stato)
        Finally
            ' The camera is disposed before the variable is cleared, so it is never left running
            ' on the default environment.
            cam.Dispose()
            Environment.SetEnvironmentVariable("HHNET_DEVICE_CHANNELS", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ServerPersoErroreERiconnessione()
        Dim errori As New List(Of CamErrorEventArgs), log As New List(Of CamLogEventArgs)
        ' Built directly, not through the provider. Avvia runs on a background thread, so a reader
        ' that is still looping does not keep the test process alive.
        Dim cam As New DorriraIPCamera(0, RigaCamera(3, 0), Nothing)
        AddHandler cam.OnError, Sub(s, e) errori.Add(e)
        AddHandler cam.OnLog, Sub(s, e) log.Add(e)
        Dim lettore As New Thread(AddressOf cam.Avvia) With {.IsBackground = True}
        lettore.Start()
        Try
            Assert.True(Attendi(Function() cam.Width > 0))
            ' Changing the device IP makes the link fail: exactly one error must arrive, and the
            ' state must become disconnesso.
            Environment.SetEnvironmentVariable("HHNET_DEVICE_IP", "127.0.0.2")
            Assert.True(Attendi(Function() errori.Count = 1 AndAlso cam.camState.stato = enCamState.disconnesso))
            Assert.Equal(CInt(HHNetInterface.HHERR_CODE.HHERR_NOT_LINKSERVER), errori(0).Codice)
            ' Restoring the default lets the camera reconnect, and reconnecting logs exactly one
            ' entry and returns the state to play.
            Environment.SetEnvironmentVariable("HHNET_DEVICE_IP", Nothing)
            Assert.True(Attendi(Function() log.Count = 1 AndAlso cam.camState.stato = enCamState.play))
        Finally
            Environment.SetEnvironmentVariable("HHNET_DEVICE_IP", Nothing)
            cam.Dispose()
        End Try
    End Sub
End Class
