Imports System.Drawing
Imports System.Net
Imports System.Windows.Forms
Imports Camere
Imports Dalvidor.DB
Imports Dalvidor.SorgenteVideo

''' <summary>
''' Starts the program's camera service once, as Form1 does, on the test database with a Demo
''' camera row; its web server listens on a free port (started first, so the service's own start of
''' it finds it running).
''' </summary>
Friend Module ProgrammaDiProva
    ''' <summary>
    ''' Guards the one-time start, because several test classes call Avvia and may do so from
    ''' parallel threads.
    ''' </summary>
    Private ReadOnly blocco As New Object
    Private servizio As CamereService
    Public Url As String
    Public Demo As Integer

    ''' <summary>
    ''' The first caller starts the test database server, inserts the Demo camera, then the web and
    ''' media servers on free ports, then the service, and waits for Demo to play; later callers
    ''' wait on the lock and return at once. servizio is set only after both servers start, so if a
    ''' step throws, the next call starts over.
    ''' </summary>
    Sub Avvia()
        SyncLock blocco
            If servizio Is Nothing Then
                ServerDiProva.Avvia()
                Demo = CamereManager.InsertIPCameraOnly(New Hashtable From {{"CAMERA_NAME", "Demo prova"}, {"PRODUCT_ID", "Demo"}, {"TipoConnessione", 1}})
                ' Binding port 0 makes the OS choose a free loopback port; the listener is stopped
                ' at once so the web server can bind that port itself.
                Dim libera As New Sockets.TcpListener(IPAddress.Loopback, 0)
                libera.Start()
                Dim porta = CType(libera.LocalEndpoint, IPEndPoint).Port
                libera.Stop()
                HttpCameraListener.AvviaServer(porta)
                Url = "http://127.0.0.1:" & porta & "/"
                ' the playback's media server too, on a free port
                libera.Start()
                porta = CType(libera.LocalEndpoint, IPEndPoint).Port
                libera.Stop()
                CamereService.AvviaMediaServer(porta)
                servizio = New CamereService
                ' Both waits share one 30-second deadline; when it passes, Avvia returns without
                ' an error and the tests fail on their own checks.
                Dim limite = Now.AddSeconds(30)
                ' Waits until camera initialisation has finished and the Demo id is among the
                ' loaded cameras.
                While (IpCameraInit.bInInitCam OrElse Not IpCameraInit.IPCamere.Contains(Demo)) AndAlso Now < limite
                    Threading.Thread.Sleep(100)
                End While
                ' The Demo camera is live once its first frame is drawn.
                While CType(IpCameraInit.IPCamere(Demo), ICameraIP).camState.stato <> enCamState.play AndAlso Now < limite
                    Threading.Thread.Sleep(100)
                End While
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Downloads the body of Url plus the request and decodes it as an image.
    ''' </summary>
    Function Immagine(ByVal richiesta As String) As Bitmap
        Using wc As New WebClient
            Return New Bitmap(New MemoryStream(wc.DownloadData(Url & richiesta)))
        End Using
    End Function

    ''' <summary>
    ''' Decodes the response as UTF-8, so accented text in the pages compares correctly.
    ''' </summary>
    Function Testo(ByVal richiesta As String) As String
        Using wc As New WebClient With {.Encoding = System.Text.Encoding.UTF8}
            Return wc.DownloadString(Url & richiesta)
        End Using
    End Function
End Module

Public Class CamereTests
    Public Sub New()
        ProgrammaDiProva.Avvia()
    End Sub

    <Fact>
    Public Sub JpegDiUnaTelecameraEDelQuadroNellaMisuraChiesta()
        ' ris asks the server to scale the frame to 400x300.
        Using img = Immagine("jpeg?camid=" & Demo & "&ris=400x300")
            Assert.Equal(New Size(400, 300), img.Size)
            ' a drawn frame, not the black picture of a camera without frames
            Assert.True(img.GetPixel(2, 2).G > 20)
        End Using
        Using img = Immagine("jpeg?quad=4&cam=0&ris=640x480")
            Assert.Equal(New Size(640, 480), img.Size)
        End Using
    End Sub

    <Fact>
    Public Sub MjpegDaPiuFotogrammiFinoACmd9()
        ' A random key names this MJPEG connection, so the cmd=9 below ends this stream only.
        Dim chiave = Guid.NewGuid.ToString("N")
        Dim rq = CType(WebRequest.Create(Url & "mjpeg?camid=" & Demo & "&ris=320x240&nconn=" & chiave), HttpWebRequest)
        Using rs = rq.GetResponse(), st = rs.GetResponseStream()
            Assert.StartsWith("multipart/x-mixed-replace", rs.ContentType)
            Dim letti As New System.Text.StringBuilder
            Dim buf(65535) As Byte
            ' Searches all the text read so far, so a part header split across two reads is still
            ' counted; three headers mean at least three frames have started.
            While System.Text.RegularExpressions.Regex.Matches(letti.ToString, "Content-Type: image/jpeg").Count < 3
                Dim n = st.Read(buf, 0, buf.Length)
                Assert.True(n > 0, "lo stream si è chiuso")
                letti.Append(System.Text.Encoding.ASCII.GetString(buf, 0, n))
            End While
            ' cmd=9 on the connection's key ends the stream
            Testo("?nconn=" & chiave & "&cmd=9")
            ' Drains on a separate task so the wait below can give up after 10 seconds instead of
            ' blocking on Read.
            Dim finito = Threading.Tasks.Task.Run(Sub()
                                                      While st.Read(buf, 0, buf.Length) > 0
                                                      End While
                                                  End Sub)
            Assert.True(finito.Wait(10000), "cmd=9 non ha chiuso lo stream")
        End Using
    End Sub

    <Fact>
    Public Sub ListaEMappaNominanoLeTelecamere()
        Assert.Contains(">Demo prova</div>", Testo("lista"))
        Assert.Contains("alt=""Demo prova""", Testo("mappa?cam=0&quad=" & HttpCameraListener.getMaxQuad(IpCameraInit.IPCamere.Count)))
    End Sub

    <Fact>
    Public Sub InsertCamEDeleteCamSeguonoIlDatabase()
        ' The row exists only in the database; the running service loads it only when insertCam
        ' arrives.
        Dim id = CamereManager.InsertIPCameraOnly(New Hashtable From {{"CAMERA_NAME", "Nuova"}, {"PRODUCT_ID", "Demo"}, {"TipoConnessione", 1}})
        Assert.False(IpCameraInit.IPCamere.Contains(id))
        Testo("?insertCam=1&camid=" & id)
        Assert.Equal("Nuova", CType(IpCameraInit.IPCamere(id), ICameraIP).CameraName)
        ' The row is removed from the database first, then deleteCam makes the service drop the
        ' camera.
        CamereManager.DeleteIPCamera(New Hashtable From {{"CAMERA_ID", id}})
        Testo("?deleteCam=1&camid=" & id)
        Assert.False(IpCameraInit.IPCamere.Contains(id))
    End Sub

    <Fact>
    Public Sub TelecameraSconosciutaDaLImmagineDelCodice()
        ' An id with no camera still yields a picture at the requested size.
        Using img = Immagine("jpeg?camid=99999&ris=320x240")
            Assert.Equal(New Size(320, 240), img.Size)
            ' Utility.createBMP: "Telecamera non attiva." on blue
            Dim p = img.GetPixel(2, 2)
            Assert.True(p.B > 200 AndAlso p.R < 50 AndAlso p.G < 50)
        End Using
    End Sub

    <Fact>
    Public Sub LeggiImmagineMostraUnFotogramma()
        ' Form1 is driven through its controls, found by name: the camera id goes into the
        ' NumericUpDown, then the click puts a 640x480 frame in the PictureBox.
        Dim f As New Form1
        f.Show()
        CType(f.Controls("NumericUpDown1"), NumericUpDown).Value = Demo
        CType(f.Controls("btnLeggiImmagine"), Button).PerformClick()
        Assert.Equal(New Size(640, 480), CType(f.Controls("PictureBox1"), PictureBox).Image.Size)
        f.Hide()
    End Sub
End Class
