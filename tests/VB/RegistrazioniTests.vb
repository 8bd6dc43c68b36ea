Imports System.Drawing
Imports System.Reflection
Imports Camere
Imports Dalvidor.DB
Imports Dalvidor.SorgenteVideo

''' <summary>
''' Recording, calendar, playback and disk watcher through the running program (ProgrammaDiProva)
''' and its Demo camera. One class, so its recordings are made one at a time.
''' </summary>
Public Class RegistrazioniTests
    Public Sub New()
        ProgrammaDiProva.Avvia()
    End Sub

    Private Shared ReadOnly Property Telecamera As ICameraIP
        Get
            Return CType(IpCameraInit.IPCamere(Demo), ICameraIP)
        End Get
    End Property

    ''' <summary>Records the Demo camera over HTTP for ms milliseconds; its LOG_RECORDING row.</summary>
    Private Shared Function Registra(ByVal ms As Integer) As DataRow
        Testo("?startRec=1&camid=" & Demo)
        Assert.Equal(enCamState.rec, Telecamera.camState.stato And enCamState.rec)
        Threading.Thread.Sleep(ms)
        Testo("?stopRec=1&camid=" & Demo)
        Assert.Equal(enCamState.play, Telecamera.camState.stato)
        Return CamereManager.GetRecording(Telecamera.RECORDING_ID).Tables(0).Rows(0)
    End Function

    Private Shared Function Tempi(ByVal riga As DataRow) As Long()
        Dim idx As String = Path.ChangeExtension(CStr(riga("FILELOCATION")), ".idx")
        Return File.ReadAllText(idx).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) CLng(l)).ToArray()
    End Function

    <Fact>
    Public Sub RegistrareDaFileIndiceERiga()
        Dim riga = Registra(3000)
        Dim avi As String = CStr(riga("FILELOCATION"))
        Assert.True(Path.IsPathRooted(avi) AndAlso File.Exists(avi))
        Assert.Equal(Path.GetFullPath(CStr(Imposta.Item("RecDirectory"))), Path.GetDirectoryName(avi))
        Dim durata = CDate(riga("ENDTIME")) - CDate(riga("STARTTIME"))
        Assert.InRange(durata.TotalSeconds, 2.5, 3.5)
        ' one line a frame, 8 a second: milliseconds from STARTTIME, the last one at ENDTIME
        Dim t = Tempi(riga)
        Assert.Equal(0L, t(0))
        Assert.InRange(t.Length, 18, 26)
        Assert.Equal(t.OrderBy(Function(x) x), t)
        Assert.InRange(t.Last, CLng(durata.TotalMilliseconds) - 5, CLng(durata.TotalMilliseconds) + 5)
    End Sub

    <Fact>
    Public Sub CalendarioERecAvTrovanoLaRegistrazione()
        Dim riga = Registra(2500)
        Dim inizio = CDate(riga("STARTTIME")), fine = CDate(riga("ENDTIME"))
        Dim id = riga("RECORDING_ID").ToString
        Dim giorno = "cam=" & Demo & "&recD=" & inizio.ToString("yyyy-MM-dd") & "&width=800"
        Assert.Contains("javascript:H=" & inizio.Hour & ";VerSelVideo();", Testo("js?cmd=usemapday&H=-1&" & giorno))
        ' the page also sends its session: the map comes all the same
        Assert.Contains("javascript:H=" & inizio.Hour & ";VerSelVideo();", Testo("js?sID=cal&cmd=usemapday&H=-1&" & giorno))
        Dim ora = Testo("js?cmd=usemapday&H=" & inizio.Hour & "&" & giorno)
        Assert.Contains(id, ora)
        Assert.Contains(inizio.ToString("HH:mm:ss") & " - " & fine.ToString("HH:mm:ss"), ora)
        ' the picture that usemapday built: 60 minutes of 13 px
        Using img = Immagine("jpeg?img=playback&H=" & inizio.Hour & "&" & giorno)
            Assert.Equal(60 * 13 + 13, img.Width)
        End Using
        Assert.Contains("recid='" & id & "'", Testo("js?sID=cal&cmd=recAvInda&cam=" & Demo & "&time=" & inizio.AddSeconds(-1).ToFileTime))
        Assert.Contains("recid='" & id & "'", Testo("js?sID=cal&cmd=recAvIndb&cam=" & Demo & "&time=" & fine.AddSeconds(1).ToFileTime))
    End Sub

    <Fact>
    Public Sub PlaybackDaFotogrammiEComandiMuovonoIlTempo()
        Dim riga = Registra(4000)
        Dim play = "jpeg?sID=pb&ris=320x240&play=" & riga("RECORDING_ID").ToString
        Testo(play & "&cmd=8")
        ' a recording that is not there gives the black picture, each time
        For i = 1 To 2
            Assert.Equal(Color.Black.ToArgb, Immagine("jpeg?sID=nero&ris=320x240&play=" & Guid.NewGuid.ToString & "&cmd=8").GetPixel(160, 120).ToArgb)
        Next
        Dim primo, secondo As Bitmap
        Dim limite = Now.AddSeconds(10)
        Do
            Threading.Thread.Sleep(200)
            primo = Immagine(play)
        Loop While primo.GetPixel(300, 220).G <= 40 AndAlso Now < limite
        Threading.Thread.Sleep(600)
        secondo = Immagine(play)
        Assert.Equal(New Size(320, 240), primo.Size)
        ' decoded frames of the Demo camera (its gradient, not the black picture), moving on
        Assert.True(primo.GetPixel(300, 220).G > 40)
        Assert.NotEqual(New Utility().BmpToByte(primo), New Utility().BmpToByte(secondo))

        Dim pb As IPlayback = CType(HttpCameraListener.Sessioni("pb"), clsSessione).PlaybackCam
        Dim t = Tempi(riga), inizio = CDate(riga("STARTTIME"))
        Dim Ms = Function() CLng((pb.CurrentTime - inizio).TotalMilliseconds)
        Testo(play & "&cmd=3")
        Threading.Thread.Sleep(400)
        Assert.Equal(enPlayState.pause, pb.PlayState.stato)
        Dim fermo = Ms()
        Threading.Thread.Sleep(400)
        Assert.Equal(fermo, Ms())
        Dim k = Array.IndexOf(t, fermo)
        Assert.True(k > 0)
        ' step forward and back: one line of the .idx each, back on the frame shown there
        Testo(play & "&cmd=5")
        Assert.Equal(t(k + 1), Ms())
        ' (a width's picture is kept for one frame's time)
        Threading.Thread.Sleep(300)
        Dim avanti = New Utility().BmpToByte(Immagine(play))
        Testo(play & "&cmd=5")
        Testo(play & "&cmd=4")
        Assert.Equal(t(k + 1), Ms())
        Threading.Thread.Sleep(300)
        Assert.Equal(avanti, New Utility().BmpToByte(Immagine(play)))
        ' cmd=-3: BeginTime + 2 s, the frame at or before it
        Testo(play & "&cmd=-3")
        Assert.Equal(t.Last(Function(x) x <= 2000), Ms())
    End Sub

    <Fact>
    Public Sub SorveglianzaDiscoCancellaLaCodaEPrimaLaPiuVecchiaConLeRighe()
        Dim inCoda = Registra(1500)
        Dim vecchia = Registra(1500)
        Threading.Thread.Sleep(300)
        Dim nuova = Registra(1500)
        Dim cancellati As New List(Of String)
        Dim gestore As VerificaSpazioDisco.OnDeleteEventHandler = Sub(s, e) cancellati.Add(e.FileName)
        Dim vsd = IpCameraInit.vsd
        Dim minimo = GetType(VerificaSpazioDisco).GetField("_minSpace", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim vecchioMinimo = minimo.GetValue(vsd)
        ' one tick of the program's watcher, asking for spazio bytes free
        Dim tick = Sub(spazio As Long)
                       minimo.SetValue(vsd, spazio)
                       Dim m = GetType(VerificaSpazioDisco).GetMethod("tCheck_Elapsed", BindingFlags.NonPublic Or BindingFlags.Instance)
                       Threading.Tasks.Task.Run(Sub() m.Invoke(vsd, {Nothing, Nothing})).Wait()
                   End Sub
        Dim Righe = Function(r As DataRow) CamereManager.GetRecording(CType(r("RECORDING_ID"), Guid)).Tables(0).Rows.Count
        AddHandler vsd.OnDelete, gestore
        Try
            ' queued rows go with their files on any tick
            SVGlobali.DelRecs.Add(CamereManager.GetDelRecs(Demo, CDate(inCoda("STARTTIME"))).Tables(0).Rows)
            tick(0)
            Assert.False(File.Exists(CStr(inCoda("FILELOCATION"))))
            Assert.Equal(0, Righe(inCoda))
            Assert.True(File.Exists(CStr(vecchia("FILELOCATION"))))
            ' less free space than asked: files go oldest first
            tick(Long.MaxValue)
        Finally
            minimo.SetValue(vsd, vecchioMinimo)
            RemoveHandler vsd.OnDelete, gestore
        End Try
        Dim v = cancellati.IndexOf(CStr(vecchia("FILELOCATION"))), n = cancellati.IndexOf(CStr(nuova("FILELOCATION")))
        Assert.True(v >= 0 AndAlso v < n)
        Assert.False(File.Exists(CStr(vecchia("FILELOCATION"))))
        Assert.Equal(0, Righe(vecchia))
        Assert.Equal(0, Righe(nuova))
    End Sub

    <Fact>
    Public Sub PlaybackLocaleDecodificaIFotogrammiEArrivaAllaFine()
        Dim riga = Registra(3000)
        Dim finito As New Threading.ManualResetEvent(False)
        Using pb As New Playback(True)
            AddHandler pb.OnFilePlayComplete, Sub(s) finito.Set()
            pb.BeginTime = CDate(riga("STARTTIME"))
            Assert.True(pb.Play(CStr(riga("FILELOCATION")), CType(riga("RECORDING_ID"), Guid), "Demo"))
            Dim primo As Bitmap, limite = Now.AddSeconds(10)
            Do
                Threading.Thread.Sleep(100)
                primo = pb.LeggiImmagine(New Size(320, 240))
            Loop While primo.GetPixel(300, 220).G <= 40 AndAlso Now < limite
            Threading.Thread.Sleep(600)
            ' decoded frames of the Demo camera (its gradient, not the black picture), moving on
            Assert.True(primo.GetPixel(300, 220).G > 40)
            Assert.NotEqual(New Utility().BmpToByte(primo), New Utility().BmpToByte(pb.LeggiImmagine(New Size(320, 240))))
            ' the packets too, for getFrame: the recorded JPEG pictures
            Using jpeg As New Bitmap(New MemoryStream(pb.getFrame(0, Guid.Empty).Frame))
                Assert.Equal(New Size(640, 480), jpeg.Size)
            End Using
            pb.Pause()
            Threading.Thread.Sleep(300)
            Dim fermo = pb.CurrentPosition
            Assert.True(pb.StepAvanti())
            Assert.Equal(fermo + 1, pb.CurrentPosition)
            pb.SetPlayRate(8)
            pb.Play("", Guid.Empty)
            Assert.True(finito.WaitOne(10000))
            Assert.Equal(enPlayState.disconnesso, pb.PlayState.stato)
        End Using
    End Sub

    <Fact>
    Public Sub EsportazioneConNomeEOraNeiFotogrammi()
        Dim riga = Registra(2000)
        Dim avi = CStr(riga("FILELOCATION"))
        Dim chiuso As New Threading.ManualResetEvent(False)
        Dim rv As New RecodingVideo(avi, "Cortile", 0, 0, CDate(riga("STARTTIME")), String.Empty)
        AddHandler rv.Disposing, Sub(s, e) chiuso.Set()
        rv.Avvia()
        Assert.True(chiuso.WaitOne(20000))
        ' the writer closes the file on its next pass
        Threading.Thread.Sleep(1000)
        Assert.Equal(Path.GetDirectoryName(avi), Path.GetDirectoryName(rv.NewFileName))
        Assert.EndsWith("W.avi", rv.NewFileName)
        Dim sorgente = New AviFile.AviManager(avi, True), esportato = New AviFile.AviManager(rv.NewFileName, True)
        Dim video = esportato.GetVideoStream()
        Assert.InRange(video.CountFrames, 10, 24)
        Using prima = sorgente.GetVideoStream().GetBitmap(0), dopo = video.GetBitmap(video.CountFrames \ 2)
            Assert.Equal(prima.Size, dopo.Size)
            ' white letters at the bottom left that the recorded frame lacks
            Assert.Throws(Of Sdk.TrueException)(Sub() SorgenteVideoTests.VerificaDidascalia(prima))
            SorgenteVideoTests.VerificaDidascalia(dopo)
        End Using
        sorgente.Close()
        esportato.Close()
    End Sub
End Class
