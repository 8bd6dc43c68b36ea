Imports System.Drawing
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Dalvidor.DB
Imports Dalvidor.SorgenteVideo
Imports ZalvaRel

''' <summary>
''' ZalvaRel cameras over the KMpeg4 stand-in (stubs/KMpeg4): its picture is a grid of 32-unit tiles
''' seen from the pan/tilt/zoom head, so the tile under a pixel shows where the head points.
''' </summary>
Public Class ZalvaRelTests
    Public Sub New()
        ServerDiProva.Avvia()
    End Sub

    ''' <summary>A camera as the program starts it: its row from the database, through the provider.</summary>
    Private Shared Function Telecamera(ByVal ip As String, ByVal immagini As ManualResetEvent, ByVal errori As ManualResetEvent) As ICameraIP
        Dim id = CamereManager.InsertIPCameraOnly(New Hashtable From {{"CAMERA_NAME", "Cortile"}, {"PRODUCT_ID", "acm4200"}, {"SERVER_IP", ip}, {"HTTP_PORT", 80}, {"USERNAME", "Admin"}, {"PASSWORD", "123456"}, {"CHANNEL_NO", 1}, {"TipoConnessione", 1}})
        Dim riga As DataRow = CamereManager.GetIPCameraFromNVRdb(id).Tables(0).Rows(0)
        Dim cam As ICameraIP = New ZalvaRelProvider().CreateVideoSource(New Params(0, id.ToString, riga, enRichiestaVd.unico, Nothing))
        AddHandler cam.OnImgCallback, Sub(s, e) immagini.Set()
        AddHandler cam.OnError, Sub(s, e) errori.Set()
        Return cam
    End Function

    Private Shared Function Pixel(ByVal cam As ICameraIP, ByVal x As Integer, ByVal y As Integer) As Color
        Using img As Bitmap = cam.LeggiImmagine(New Size(352, 288))
            Return img.GetPixel(x, y)
        End Using
    End Function

    <Fact>
    Public Sub FoundCamerasRestituisceLaTelecameraCheRisponde()
        Dim risposta(267) As Byte
        Encoding.ASCII.GetBytes("ZALVAREL").CopyTo(risposta, 0)
        BitConverter.GetBytes(256).CopyTo(risposta, 8)
        Encoding.ASCII.GetBytes("acm4200").CopyTo(risposta, 12 + 24)
        Encoding.ASCII.GetBytes("127.0.0.1").CopyTo(risposta, 12 + 48)
        BitConverter.GetBytes(CUShort(80)).CopyTo(risposta, 12 + 148)
        Encoding.ASCII.GetBytes("ACM-4200").CopyTo(risposta, 12 + 164)
        Dim ricerca As Tasks.Task(Of ArrayList)
        ' The camera gets the search where the setting ZalvaRelRicercaIP points, then answers on port 6005.
        Using camera As New UdpClient(New IPEndPoint(IPAddress.Loopback, 6005))
            camera.Client.ReceiveTimeout = 5000
            ricerca = Tasks.Task.Run(Function() New ZalvaRelProvider().FoundCameras())
            Assert.Equal("80503736" & Chr(0), Encoding.ASCII.GetString(camera.Receive(Nothing)))
        End Using
        Using udp As New UdpClient
            udp.Send(risposta, risposta.Length, New IPEndPoint(IPAddress.Loopback, 6005))
        End Using
        Dim trovata As Hashtable = ricerca.Result.Cast(Of Hashtable).Single()
        Assert.Equal("127.0.0.1", trovata("IP"))
        Assert.Equal("acm4200", trovata("ProductID"))
        Assert.Equal("ACM-4200", trovata("ModelName"))
        Assert.Equal(80, CInt(trovata("HPort")))
    End Sub

    <Fact>
    Public Sub LeImmaginiDelSdkArrivanoALeggiImmagine()
        Dim immagini As New ManualResetEvent(False), errori As New ManualResetEvent(False)
        Using cam = Telecamera("127.0.0.1", immagini, errori)
            Assert.True(immagini.WaitOne(5000))
            ' Tile (0,0) in the middle, tile (0,-4) near the top: the rows come top-down, blue first.
            Assert.Equal(Color.FromArgb(40, 0, 0), Pixel(cam, 176, 144))
            Assert.Equal(Color.FromArgb(40, 124, 0), Pixel(cam, 176, 20))
            Assert.Equal(enCamState.play, cam.camState.stato)
        End Using
    End Sub

    <Fact>
    Public Sub TelecameraIrraggiungibileDaErrore()
        Dim immagini As New ManualResetEvent(False), errori As New ManualResetEvent(False)
        Using cam = Telecamera("127.0.0.1", immagini, errori)
            Assert.True(immagini.WaitOne(5000))
            ' The camera moved to an address that does not answer: restarted, it reports the loss
            cam.CameraRow("SERVER_IP") = "telecamera.invalida"
            cam.Riavvia()
            Assert.True(errori.WaitOne(5000))
            Assert.Equal(enCamState.disconnesso, cam.camState.stato)
        End Using
    End Sub
End Class
