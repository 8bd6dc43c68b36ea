' Example for the home automation library of Dalvidor.Domotica, doing a host's part only:
' it starts the SQL Server stand-in, sets up the rows of Uscite and Comandi, creates the board control
' (on the board stand-in of stubs/IRWdt), Domotica and the audio playlist, then presses inputs of the
' board, runs a scenario, sends an IR code and plays the playlist, printing what the library did.
' Run it with: dotnet build examples/Domotica/DomoticaExample.vbproj && mono bin/DomoticaExample.exe
Imports Dalvidor.DB
Imports Dalvidor.Domotica
Imports EvnoVia

Module Esempio
    Sub Main()
        Dim libera As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        libera.Start()
        Dim porta = CType(libera.LocalEndpoint, Net.IPEndPoint).Port
        libera.Stop()
        Dim dati = Path.Combine(Path.GetTempPath(), "DomoticaEsempio.db")
        File.Delete(dati)
        SqlServer.TdsServer.Start(porta, dati)
        AccessoDati.cs = "Data Source=127.0.0.1," & porta & ";Initial Catalog=Dalvidor;User ID=sa;Password=sa"

        ' Outputs: 1 a light (toggle), 2 a gate opener (on for 2 s), 3 a lamp of scenario 1
        For Each u In {({1, 0, 0, "Luce soggiorno"}), ({2, 1, 2, "Apriporta"}), ({3, 0, 0, "Lampada giardino"})}
            DomoticaManager.Insert(New Hashtable From {{"codUscita", u(0)}, {"Tipo", u(1)}, {"Durata", u(2)}, {"Stato", 0}, {"outDescrizione", u(3)}}, "Uscite", "codUscita")
        Next
        ' Input 0 switches the light, input 1 the gate; scenario 1 switches the lamp on
        DomoticaManager.Insert(New Hashtable From {{"comDescrizione", "Luce"}, {"Ingresso", 0}, {"Uscita", 1}, {"cmdTipo", 2}}, "Comandi", "codcomando")
        DomoticaManager.Insert(New Hashtable From {{"comDescrizione", "Cancello"}, {"Ingresso", 1}, {"Uscita", 2}, {"cmdTipo", 1}}, "Comandi", "codcomando")
        DomoticaManager.Insert(New Hashtable From {{"comDescrizione", "Giardino"}, {"Uscita", 3}, {"cmdTipo", 2}, {"R_INT1", 1}}, "Comandi", "codcomando")

        Dim cartella = Path.Combine(Path.GetTempPath(), "DomoticaAudio")
        Directory.CreateDirectory(cartella)
        For Each brano In {"Notturno", "Valzer"}
            Silenzio(Path.Combine(cartella, brano & ".wav"), 3)
        Next
        Dalvidor.DB.Globali.AudioFolder = cartella

        Dim air As New LanterexIRControl()
        Dim scheda = LanterexIRControl.aIR
        Console.WriteLine("scheda sulla porta {0}, watchdog {1} s", scheda.PortWDT, scheda.TimeoutWDT)
        Dalvidor.Domotica.Globali.Audio_Manager = New AudioManager
        Dalvidor.Domotica.Globali.DomoticaCom = New Domotica(air)
        Dim dom = Dalvidor.Domotica.Globali.DomoticaCom
        AddHandler dom.OnInput, Sub(s, c) Console.WriteLine("ingresso {0}: comando '{1}' sull'uscita {2}", c.Ingresso, c.Descrizione, c.Uscita)
        Thread.Sleep(1000)
        Dim uscite = Sub(quando As String) Console.WriteLine("{0}: uscite 1 {1}, 2 {2}, 3 {3}", quando, Acceso(scheda.Uscita(1)), Acceso(scheda.Uscita(2)), Acceso(scheda.Uscita(3)))
        uscite("all'avvio")

        scheda.Ingresso(0, 0) : scheda.Ingresso(0, 1)
        Thread.Sleep(1000)
        uscite("premuto l'ingresso 0")
        scheda.Ingresso(1, 0) : scheda.Ingresso(1, 1)
        Thread.Sleep(1000)
        uscite("premuto l'ingresso 1")
        Thread.Sleep(2000)
        uscite("dopo la durata dell'uscita 2")
        dom.Scenario(1)
        Thread.Sleep(1000)
        uscite("scenario 1")
        Console.WriteLine("stato salvato dell'uscita 1: {0}", DomoticaManager.GetValue(1, "codUscita", "Uscite").Tables(0).Rows(0)("Stato"))

        dom.Telecomando(117, 5)
        Dim ir = scheda.CodiciIRInviati.Last()
        Console.WriteLine("{0} tasto 5: codice IR {1} {2}, {3} bit, {4} ripetizioni", dom.GetTelecomandoTitolo(117), ir.Tipo, BitConverter.ToString(ir.Dati), ir.Bit, ir.Ripetizioni)

        Dim audio = Dalvidor.Domotica.Globali.Audio_Manager
        Console.WriteLine("playlist: " & audio.GetListHTML)
        audio.Play(0)
        Console.WriteLine("in riproduzione: {0} ({1} s)", audio.CurrentTitle, audio.EndTime.TotalSeconds)
        audio.PlayAvanti()
        Console.WriteLine("avanti: {0}", audio.CurrentTitle)
        Thread.Sleep(3500)
        Console.WriteLine("a fine brano: {0}", audio.CurrentTitle)
        audio.Stop()
        air.Dispose()
    End Sub

    Function Acceso(ByVal stato As Boolean) As String
        Return If(stato, "ON", "OFF")
    End Function

    ''' <summary>A WAV file of silence (8 kHz, 8 bit, mono).</summary>
    Sub Silenzio(ByVal file As String, ByVal secondi As Integer)
        Using w As New BinaryWriter(IO.File.Create(file))
            w.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : w.Write(36 + 8000 * secondi) : w.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt "))
            w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(8000) : w.Write(CShort(1)) : w.Write(CShort(8))
            w.Write(Text.Encoding.ASCII.GetBytes("data")) : w.Write(8000 * secondi) : w.Write(Enumerable.Repeat(CByte(128), 8000 * secondi).ToArray())
        End Using
    End Sub
End Module
