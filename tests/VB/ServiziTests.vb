Imports Dalvidor.DB
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Login from the keypad, email, FullScheduler and the alarm-panel event log, on the SQL Server stand-in.
''' One class: the logged-in user (Globali.Utente) is shared.
''' </summary>
Public Class ServiziTests
    Public Sub New()
        ServerDiProva.Avvia()
        UtentiManager.GetUtentiList() ' seeds the default users Master 123456 and Tecnico 000000
    End Sub

    ' Runs VerificaUtente and types one code on its keypad each time the dialog shows; cancels the
    ' dialog when no code is left. titoli gets the title shown before each code.
    Private Function Digita(titoli As List(Of String), ParamArray codici() As String) As Boolean
        Dim n = 0
        Using tmr As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler tmr.Tick,
                Sub()
                    Dim t = Application.OpenForms.OfType(Of Tastiera).FirstOrDefault(Function(f) f.Visible)
                    If t Is Nothing Then Return
                    If n = codici.Length Then t.DialogResult = DialogResult.Cancel : Return
                    titoli.Add(t.Controls.OfType(Of Label).First().Text)
                    For Each c In codici(n) : CType(t.Controls("btn" & c), Button).PerformClick() : Next
                    CType(t.Controls("btnOK"), Button).PerformClick()
                    n += 1
                End Sub
            tmr.Start()
            Return Globali.VerificaUtente(Globali.Ruolo.Tecnico Or Globali.Ruolo.Amministratore)
        End Using
    End Function

    <Fact>
    Public Sub CodiceGiustoDallaTastieraAutenticaQuelloErratoNo()
        Globali.ResetUser()
        Dim titoli As New List(Of String)
        ' A wrong code asks again; four digits stand for the six-digit code 000000 (Tecnico)
        Assert.True(Digita(titoli, "999999", "0000"))
        Assert.Equal("Codice ERRATO!", titoli(1))
        Assert.Equal("Tecnico", Globali.Utente.ShortName)
        Assert.Equal("000000", Globali.Utente.Codice)
        Assert.True(Globali.IsAuthTech())

        Globali.ResetUser()
        Assert.False(Digita(New List(Of String), "123450"))
        Assert.False(Globali.IsAutenticato())
    End Sub

    <Fact>
    Public Sub AutenticaUtentePEUscitaAllaScadenza()
        Globali.ResetUser()
        Assert.False(Globali.AutenticaUtenteP("999999"))
        Assert.False(Globali.IsAutenticato())
        Assert.True(Globali.AutenticaUtenteP("123456"))
        Assert.Equal("Master", Globali.Utente.ShortName)
        Assert.True(Globali.IsAutenticato())
        Assert.False(Globali.IsAuthTech())

        ' The 10-minute logout, shortened: with no server row the user is logged out when it runs out
        Globali.tmrUtente.Interval = 300
        Try
            Assert.True(Globali.AutenticaUtenteP("000000"))
            Assert.True(Globali.IsAuthTech())
            Thread.Sleep(1500)
            Assert.False(Globali.IsAutenticato())
        Finally
            Globali.tmrUtente.Interval = 600000
        End Try
    End Sub

    ' Takes one message over SMTP on 127.0.0.1 and gives its envelope recipients and its text. Written
    ' here: netDumbster fails under Mono on a message with attachments, and SmtpServer has no net48 build.
    Private Function RiceviPosta(ascolto As Net.Sockets.TcpListener) As Task(Of Tuple(Of List(Of String), String))
        Return Task.Run(
            Function()
                Using c = ascolto.AcceptTcpClient(), r As New StreamReader(c.GetStream()), w As New StreamWriter(c.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
                    Dim destinatari As New List(Of String), testo As New Text.StringBuilder, riga As String
                    w.WriteLine("220 prova")
                    Do
                        riga = r.ReadLine()
                        If riga.StartsWith("RCPT TO:") Then destinatari.Add(riga.Substring(8).Trim("<"c, ">"c, " "c))
                        If riga = "DATA" Then
                            w.WriteLine("354 avanti")
                            riga = r.ReadLine()
                            Do Until riga = "."
                                testo.AppendLine(riga)
                                riga = r.ReadLine()
                            Loop
                        End If
                        w.WriteLine(If(riga = "QUIT", "221 ciao", "250 ok"))
                    Loop Until riga = "QUIT"
                    Return Tuple.Create(destinatari, testo.ToString())
                End Using
            End Function)
    End Function

    <Fact>
    Public Sub EmailConAllegatoGiungeAiDestinatari()
        Dim ascolto As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        ascolto.Start()
        Try
            Dim posta = RiceviPosta(ascolto)
            EmailManager.Update(New Hashtable From {{"ID", 1}, {"Abilitato", True}, {"OpzEventi", Email.EventType.AllarmeArea Or Email.EventType.InviaSnap},
                                {"SMTP_Addr", "127.0.0.1"}, {"SMTP_Port", CType(ascolto.LocalEndpoint, Net.IPEndPoint).Port}, {"SMTP_SSL", False},
                                {"SMTP_User", ""}, {"Destinatari", "nvr@prova.it;custode@prova.it"}})
            ' An event not chosen in OpzEventi sends nothing
            Assert.False(Email.SpedisciEmail("Allarme zona 3", "Allarme in corso", Email.EventType.AllarmeZona))
            Dim foto As New Email.AttachFile With {.Filename = "scatto.jpg", .Tipo = "image/jpeg", .stream = New MemoryStream({1, 2, 3, 4})}
            Assert.True(Email.SpedisciEmail("Allarme area 2", "Allarme in corso", Email.EventType.AllarmeArea, New ArrayList From {foto}))

            Assert.True(posta.Wait(10000))
            Assert.Equal({"nvr@prova.it", "custode@prova.it"}, posta.Result.Item1)
            Dim testo = posta.Result.Item2
            Assert.Contains("Subject: Allarme area 2", testo)
            Assert.Contains("image/jpeg; name=scatto.jpg", testo)
            Assert.Contains("AQIDBA==", testo) ' the attached bytes 1 2 3 4
        Finally
            ascolto.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub FullSchedulerScattaAlSuoGiornoEOra()
        ' Away from the end of a minute, so that the chosen minute is still the current one while the timers tick
        If Now.Second > 50 Then Thread.Sleep((61 - Now.Second) * 1000)
        Dim adesso = Now
        Dim oggi = New SchedulerEventArgs(adesso).DayOfWeek
        Dim scatti As New Concurrent.ConcurrentQueue(Of SchedulerEventArgs), altri = 0
        Using giusto As New FullScheduler(200), altroGiorno As New FullScheduler(200)
            AddHandler giusto.TimeElapsed, Sub(s, e) scatti.Enqueue(e)
            AddHandler altroGiorno.TimeElapsed, Sub(s, e) Interlocked.Increment(altri)
            giusto.giornoS = oggi
            giusto.ora = adesso
            altroGiorno.giornoS = oggi Mod 7 + 1
            altroGiorno.ora = adesso
            Thread.Sleep(3000)
        End Using
        ' Once in its minute, however often the timer ticks
        Assert.Equal(New Date(adesso.Year, adesso.Month, adesso.Day, adesso.Hour, adesso.Minute, 0), scatti.Single().TM)
        Assert.Equal(0, altri)
    End Sub

    <Fact>
    Public Sub EventoCentraleRilettoDaGetEventiLim()
        Dim centrale As New clsEventiCentrale
        centrale.FireCambioStatoCentrale(Me, New CentraleEventArgs(41, True, EventoCentraleEn.AllarmeZona, "Zona 41"))
        centrale.FireCambioStatoCentrale(Me, New CentraleEventArgs(42, False, EventoCentraleEn.Motion, "Telecamera 42"))
        ' A second change of the same ID within a minute is not logged
        centrale.FireCambioStatoCentrale(Me, New CentraleEventArgs(42, True, EventoCentraleEn.Motion, "Telecamera 42"))

        Dim righe = LogCentraleManager.GetEventiLim(Today).Tables(0).Rows.Cast(Of DataRow)
        Dim zona = righe.Single(Function(r) CInt(r("ID")) = 41)
        Assert.Equal(4, zona("EventoID"))
        Assert.Equal(-1, zona("Stato"))
        Dim moto = righe.Single(Function(r) CInt(r("ID")) = 42)
        Assert.Equal(1, moto("EventoID"))
        Assert.Equal(0, moto("Stato"))
        ' The zone alarm is in the alarm list; motion is kept with the other events
        Dim allarmi = LogCentraleManager.GetEventiAllarme().Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ID")))
        Assert.Contains(41, allarmi)
        Assert.DoesNotContain(42, allarmi)
        Assert.Empty(LogCentraleManager.GetEventiLim(Today.AddDays(1)).Tables(0).Rows)
    End Sub
    <Fact>
    Public Sub RiduzioneOrariaTieneLeRighePiuRecenti()
        ' 15,010 log rows a minute apart, written straight into the stand-in's file in its date format
        Dim inizio As New Date(2020, 1, 1)
        Using c As New SQLite.SQLiteConnection("Data Source=DatiProva.db")
            c.Open()
            Using t = c.BeginTransaction(), cmd As New SQLite.SQLiteCommand("INSERT INTO Log_Eventi (DataOra, Descrizione) VALUES (@d, 'riduzione')", c, t)
                Dim d = cmd.Parameters.Add("@d", DbType.String)
                For i = 0 To 15009
                    d.Value = inizio.AddMinutes(i).ToString("yyyy-MM-dd HH:mm:ss.fff")
                    cmd.ExecuteNonQuery()
                Next
                t.Commit()
            End Using
        End Using
        ' The hourly timer's own handler runs the batch
        GetType(VerDimSQLTable).GetMethod("tCheck_Elapsed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(New VerDimSQLTable, {Nothing, Nothing})
        Dim ad As New AccessoDati
        Assert.Equal(15000, CInt(ad.ExecuteScalar("SELECT COUNT(*) FROM Log_Eventi WHERE Descrizione='riduzione'")))
        Assert.Equal(inizio.AddMinutes(10), CDate(ad.ExecuteScalar("SELECT MIN(DataOra) FROM Log_Eventi WHERE Descrizione='riduzione'")))
    End Sub
End Class
