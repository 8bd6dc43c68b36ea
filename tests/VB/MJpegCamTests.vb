Imports System.Drawing
Imports System.Threading
Imports Dalvidor.SorgenteVideo
Imports MJpegCam
Imports MJpegDevice

Public Class MJpegCamTests

    ''' <summary>
    ''' Binds port 0 so the system picks a free port, reads its number, then releases it for the
    ''' device to use.
    ''' </summary>
    Private Shared Function PortaLibera() As Integer
        Dim libera As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        libera.Start()
        Dim porta As Integer = CType(libera.LocalEndpoint, Net.IPEndPoint).Port
        libera.Stop()
        Return porta
    End Function

    ''' <summary>
    ''' An 'mjpeg' camera started as IpCameraInit starts it: its row, through the provider.
    ''' </summary>
    Private Shared Function Camera(ByVal porta As Integer, ByVal utente As String, ByVal password As String) As ICameraIP
        ' The columns after the first two are added without a type, so they hold strings.
        Dim t As New DataTable("CAMERA_CONFIGURATION")
        t.Columns.Add("CAMERA_ID", GetType(Integer))
        t.Columns.Add("HTTP_PORT", GetType(Integer))
        For Each c As String In {"CAMERA_NAME", "MAC", "SERVER_IP", "USERNAME", "PASSWORD", "PRODUCT_ID"}
            t.Columns.Add(c)
        Next
        ' Values in column order: id 1, the device's port as HTTP_PORT, no MAC, the loopback
        ' address, the credentials and the product "mjpeg".
        Dim rw As DataRow = t.Rows.Add(1, porta, "Ingresso", Nothing, "127.0.0.1", utente, password, "mjpeg")
        Return New MJpegProvider().CreateVideoSource(New Params(0, String.Empty, rw, enRichiestaVd.unico, Nothing))
    End Function

    ''' <summary>
    ''' Up to 150 checks 100 ms apart, about 15 s in all.
    ''' </summary>
    Private Shared Function Attendi(ByVal condizione As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 150
            If condizione() Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>
    ''' Column of the stand-in's red square on its row 120, -1 if none.
    ''' </summary>
    Private Shared Function Quadrato(ByVal cam As ICameraIP) As Integer
        ' Scans row 120 from left to right and returns the first strongly red pixel. The
        ' thresholds R > 200 and G < 80 leave room for JPEG colour loss.
        Using img As Bitmap = cam.LeggiImmagine()
            For x As Integer = 0 To img.Width - 1
                Dim p As Color = img.GetPixel(x, 120)
                If p.R > 200 AndAlso p.G < 80 Then Return x
            Next
        End Using
        Return -1
    End Function

    <Fact>
    Public Sub FotogrammiDelDispositivoArrivanoALeggiImmagine()
        Dim porta As Integer = PortaLibera()
        Dim dispositivo As New Telecamera(porta, "admin", "segreta")
        Dim cam As ICameraIP = Camera(porta, "admin", "segreta")
        Try
            Assert.True(Attendi(Function() cam.camState.stato = enCamState.play))
            Using img As Bitmap = cam.LeggiImmagine()
                Assert.Equal(New Size(Telecamera.LARGHEZZA, Telecamera.ALTEZZA), img.Size)
                ' The background is checked within a range of 110 to 150 on two channels, which
                ' allows for JPEG loss.
                Dim sfondo As Color = img.GetPixel(300, 60)
                Assert.InRange(CInt(sfondo.R), 110, 150)
                Assert.InRange(CInt(sfondo.B), 110, 150)
            End Using
            ' The latest frame is kept: the square moves on.
            Dim primo As Integer = Quadrato(cam)
            Assert.True(primo >= 0)
            Assert.True(Attendi(Function() Quadrato(cam) <> primo))
            Using img As Bitmap = cam.LeggiImmagine(New Size(160, 120))
                Assert.Equal(New Size(160, 120), img.Size)
            End Using
        Finally
            cam.Dispose()
            dispositivo.Ferma()
        End Try
    End Sub

    <Fact>
    Public Sub DispositivoSpentoDaErroreEPoiRiprende()
        Dim porta As Integer = PortaLibera()
        ' The device has no credentials, so the camera row is given empty ones.
        Dim dispositivo As New Telecamera(porta)
        Dim cam As ICameraIP = Camera(porta, String.Empty, String.Empty)
        Dim errori, collegamenti As Integer
        ' The counters are changed only with Interlocked.Increment inside the handlers, and the
        ' test thread reads them.
        AddHandler cam.OnError, Sub(s, e) Interlocked.Increment(errori)
        AddHandler cam.OnLog, Sub(s, e) Interlocked.Increment(collegamenti)
        Try
            Assert.True(Attendi(Function() cam.camState.stato = enCamState.play))
            ' Stopping the device must give exactly one error and leave the state at disconnesso.
            dispositivo.Ferma()
            Assert.True(Attendi(Function() errori = 1))
            Assert.Equal(enCamState.disconnesso, cam.camState.stato)
            Using img As Bitmap = cam.LeggiImmagine()
                ' While disconnected, LeggiImmagine still returns a picture, and its corner pixel
                ' is plain blue.
                Assert.Equal(Color.Blue.ToArgb, img.GetPixel(5, 5).ToArgb)
            End Using
            ' While it stays down it is tried again, with no new error.
            Thread.Sleep(3000)
            Assert.Equal(1, errori)
            Dim prima As Integer = collegamenti
            ' A new device on the same port: the camera must return to play and log exactly one
            ' more connection.
            dispositivo = New Telecamera(porta)
            Assert.True(Attendi(Function() cam.camState.stato = enCamState.play))
            Assert.Equal(prima + 1, collegamenti)
            Using img As Bitmap = cam.LeggiImmagine()
                Assert.InRange(CInt(img.GetPixel(300, 60).G), 110, 150)
            End Using
        Finally
            ' dispositivo may have been replaced above, so the Finally stops whichever device is
            ' current.
            cam.Dispose()
            dispositivo.Ferma()
        End Try
    End Sub
End Class
