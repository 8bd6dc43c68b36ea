Imports System.Threading
Imports Dalvidor.DB
Imports Dalvidor.Domotica
Imports EvnoVia

''' <summary>
''' The rows of Comandi and Uscite, the board (stubs/IRWdt) and Domotica as a host starts them, once for
''' the tests below. Each test has its own inputs and outputs.
''' </summary>
Public Class Impianto
    ''' <summary>
    ''' Built once by the constructor below and then shared by every test of DomoticaTests through
    ''' the class fixture, so outputs left on by one test stay on for the next.
    ''' </summary>
    Public ReadOnly Domotica As Domotica
    Public ReadOnly Scheda As ClsIRWdt

    ''' <summary>
    ''' The order matters: the server is started and the Uscite and Comandi rows are inserted before
    ''' Domotica is created, and the wait below relies on output 6 being stored with Stato 1.
    ''' </summary>
    Public Sub New()
        ServerDiProva.Avvia()
        ' codUscita, Tipo (0 toggle, 1 timed), Durata (s), Stato
        For Each u In {({1, 0, 0, 0}), ({2, 1, 1, 0}), ({3, 1, 3, 0}), ({4, 1, 3, 0}), ({5, 0, 0, 0}), ({6, 0, 0, 1})}
            ' Output 6 is the only row stored as on; outputs 2, 3 and 4 are timed, with Durata 1,
            ' 3 and 3 seconds, and "codUscita" is passed as the key column of the insert.
            DomoticaManager.Insert(New Hashtable From {{"codUscita", u(0)}, {"Tipo", u(1)}, {"Durata", u(2)}, {"Stato", u(3)}}, "Uscite", "codUscita")
        Next
        ' Ingresso, Uscita, cmdTipo, Gruppo, R_INT2 (0 = none)
        For Each c In {({0, 1, 2, 0, 0}), ({1, 2, 1, 0, 0}), ({2, 3, 1, 1, 0}), ({3, 4, 1, 1, 0}), ({-1, 5, 2, 0, 1}), ({-1, 6, 2, 0, 2})}
            ' Inputs 0 to 3 drive outputs 1 to 4 in order, and inputs 2 and 3 share Gruppo 1. The
            ' two rows with Ingresso -1 have no input and differ only in R_INT2; they are the ones
            ' the scenario test reaches through Scenario.
            DomoticaManager.Insert(New Hashtable From {{"comDescrizione", "Prova"}, {"Ingresso", c(0)}, {"Uscita", c(1)}, {"cmdTipo", c(2)}, {"Gruppo", c(3)}, {"R_INT2", c(4)}}, "Comandi", "codcomando")
        Next
        Dim air As New LanterexIRControl()
        Scheda = LanterexIRControl.aIR
        ' Domotica gets the controller just built, and the tests drive it only through Scheda's
        ' inputs and outputs and through Domotica's own methods.
        Domotica = New Domotica(air)
        ' At start a toggle output is restored to its stored state
        Assert.True(DomoticaTests.Attendi(Function() Scheda.Uscita(6), 10000))
        Thread.Sleep(500)
    End Sub
End Class

''' <summary>
''' xUnit creates one Impianto and passes it to the constructor of every test. Each test uses its
''' own inputs and outputs, so the tests do not share board state.
''' </summary>
Public Class DomoticaTests
    Implements IClassFixture(Of Impianto)

    Private ReadOnly domotica As Domotica
    Private ReadOnly scheda As ClsIRWdt

    Public Sub New(ByVal impianto As Impianto)
        domotica = impianto.Domotica
        scheda = impianto.Scheda
    End Sub

    ''' <summary>
    ''' Polls every 50 ms and returns True as soon as the condition holds, even on the first call
    ''' with ms = 0. It returns False once the deadline has passed, without checking the condition
    ''' again; with ms = 1000 that is about 20 checks.
    ''' </summary>
    Friend Shared Function Attendi(ByVal condizione As Func(Of Boolean), ByVal ms As Integer) As Boolean
        Dim fine = Now.AddMilliseconds(ms)
        While Not condizione()
            If Now > fine Then Return False
            Thread.Sleep(50)
        End While
        Return True
    End Function

    ''' <summary>A press (input at 0) followed by its release (back to 1).</summary>
    Private Sub Premi(ByVal ingresso As Integer)
        ' The input goes to 0 and back to 1 with no pause between the two writes, so the press is
        ' seen only as a transition.
        scheda.Ingresso(ingresso, 0)
        scheda.Ingresso(ingresso, 1)
    End Sub

    <Fact>
    Public Sub IngressoComandaLUscitaDellaSuaRigaELaTemporizzataSiSpegneDopoLaDurata()
        ' Input 0 toggles output 1: the first press turns it on, the second below turns it off,
        ' and the stored Stato in Uscite follows it back to 0.
        Premi(0)
        Assert.True(Attendi(Function() scheda.Uscita(1), 5000))
        Assert.True(Attendi(Function() domotica.GetStatoUscita(1) = 1, 1000))
        Premi(0)
        Assert.True(Attendi(Function() Not scheda.Uscita(1), 5000))
        Assert.True(Attendi(Function() CInt(DomoticaManager.GetValue(1, "codUscita", "Uscite").Tables(0).Rows(0)("Stato")) = 0, 1000))

        ' Output 2 is timed with Durata 1 s. It must still be on 300 ms after it came on, and it
        ' must go off by itself within the next 3 s.
        Premi(1)
        Assert.True(Attendi(Function() scheda.Uscita(2), 5000))
        Thread.Sleep(300)
        Assert.True(scheda.Uscita(2))
        Assert.True(Attendi(Function() Not scheda.Uscita(2), 3000))
        Assert.True(Attendi(Function() domotica.GetStatoUscita(2) = 0, 1000))
    End Sub

    <Fact>
    Public Sub UsciteDelloStessoGruppoSiEscludono()
        ' Outputs 3 and 4 share Gruppo 1. Pressing input 3 while output 3 is on must first turn
        ' output 3 off, and only then turn output 4 on.
        Premi(2)
        Assert.True(Attendi(Function() scheda.Uscita(3), 5000))
        Premi(3)
        ' The partner goes off first, then the other comes on after the pause
        Assert.True(Attendi(Function() Not scheda.Uscita(3), 5000))
        ' Checked right after output 3 goes off: output 4 must not be on yet, which shows the two
        ' outputs were never on together.
        Assert.False(scheda.Uscita(4))
        Assert.True(Attendi(Function() scheda.Uscita(4), 5000))
        Assert.False(scheda.Uscita(3))
        ' Output 4 is timed with Durata 3 s, so it goes off by itself within the 5 s wait, leaving
        ' the group off for the next run.
        Assert.True(Attendi(Function() Not scheda.Uscita(4), 5000))
    End Sub

    <Fact>
    Public Sub ScenarioAccendeESpegneLeSueRighe()
        ' Output 6 is still on from the restore done when the fixture started.
        Assert.True(scheda.Uscita(6))
        domotica.Scenario(2)
        Assert.True(Attendi(Function() scheda.Uscita(5) AndAlso Not scheda.Uscita(6), 5000))
        Assert.True(Attendi(Function() domotica.GetStatoUscita(5) = 1 AndAlso domotica.GetStatoUscita(6) = 0, 1000))
        ' An output already in the scenario's state is left alone
        domotica.Scenario(2)
        Thread.Sleep(500)
        Assert.True(scheda.Uscita(5))
    End Sub

    <Fact>
    Public Sub TelecomandoInviaIlCodiceDellaTabella()
        ' The last entry in CodiciIRInviati is the code just sent, and the assertions compare its
        ' type, bytes, bit count and repeat count with the table's row for 117 and 5.
        domotica.Telecomando(117, 5)
        Dim codice = scheda.CodiciIRInviati.Last()
        Assert.Equal(ClsIRWdt.IRTX_TYPE.DVD, codice.Tipo)
        Assert.Equal(New Byte() {&H20, &H0, &HA7, &H51, &HE}, codice.Dati)
        Assert.Equal(&H24, CInt(codice.Bit))
        Assert.Equal(2, CInt(codice.Ripetizioni))
        ' The radio uses the home theater's table, device 0 the monitor's
        domotica.Telecomando(11300, 3)
        Assert.Equal(ClsIRWdt.IRTX_TYPE.HomeTheater, scheda.CodiciIRInviati.Last().Tipo)
        ' The second argument, 3, comes back unchanged as Ripetizioni for this row, while the
        ' first call above gave 2.
        Assert.Equal(3, CInt(scheda.CodiciIRInviati.Last().Ripetizioni))
        domotica.Telecomando(0, 1)
        Assert.Equal(New Byte() {&H7, &H7, &H1A, &HE5}, scheda.CodiciIRInviati.Last().Dati)
        ' A command missing from the table sends nothing
        Dim inviati = scheda.CodiciIRInviati.Count
        domotica.Telecomando(117, 17)
        Assert.Equal(inviati, scheda.CodiciIRInviati.Count)
    End Sub

    ''' <summary>A WAV file of silence, secondi long (8 kHz, 8 bit, mono).</summary>
    Private Shared Sub Wav(ByVal file As String, ByVal secondi As Double)
        ' One byte per sample at 8000 samples a second, so 1.5 s gives 12000 data bytes.
        Dim dati = CInt(8000 * secondi)
        Using w As New BinaryWriter(IO.File.Create(file))
            ' The RIFF size is the file length minus 8: the 36 header bytes that follow it plus
            ' the data, so 12036 for 1.5 s.
            w.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : w.Write(36 + dati) : w.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt "))
            ' The fmt chunk is 16 bytes: PCM format 1, one channel, 8000 Hz, a byte rate of 8000
            ' (8000 × 1 channel × 1 byte), a block align of 1 and 8 bits per sample.
            w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(8000) : w.Write(CShort(1)) : w.Write(CShort(8))
            ' In 8-bit PCM, samples are unsigned and centred on 128, so every sample at 128 is
            ' silence.
            w.Write(Text.Encoding.ASCII.GetBytes("data")) : w.Write(dati) : w.Write(Enumerable.Repeat(CByte(128), dati).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub PlaylistElencaLaCartellaEPassaAvantiEIndietro()
        ' A folder with a new GUID in its name, so the manager lists exactly these three files and
        ' nothing left behind by earlier runs.
        Dim cartella = Path.Combine(Path.GetTempPath(), "Audio" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(cartella)
        For Each nome In {"Primo", "Secondo", "Terzo"}
            Wav(Path.Combine(cartella, nome & ".wav"), 1.5)
        Next
        Dalvidor.DB.Globali.AudioFolder = cartella
        Dim audio As New AudioManager
        ' Maps a list index to its file name without the extension, so the assertions do not
        ' depend on the folder's path.
        Dim titolo = Function(id As Integer) Path.GetFileNameWithoutExtension(CType(audio.GetList(id), AudioManager.Canzone).FileName)
        ' The titles are sorted before the comparison, so the test does not depend on the order in
        ' which GetList lists them.
        Assert.Equal({"Primo", "Secondo", "Terzo"}, Enumerable.Range(0, 3).Select(titolo).OrderBy(Function(t) t))
        ' The HTML entry for index 2 calls PlayID(1002), which pairs the list index with an id of
        ' 1000 + index.
        Assert.Contains("<div onclick='PlayID(1002);'>" & titolo(2) & "</div>", audio.GetListHTML)

        audio.Play(0)
        Assert.Equal(titolo(0), audio.CurrentTitle)
        ' 12000 data bytes at 8000 bytes a second give the 1.5 s length of the clip.
        Assert.Equal(1.5, audio.EndTime.TotalSeconds)
        audio.PlayAvanti()
        Assert.Equal(titolo(1), audio.CurrentTitle)
        audio.PlayIndietro()
        Assert.Equal(titolo(0), audio.CurrentTitle)
        ' Going back from the first clip wraps round to the last one.
        audio.PlayIndietro()
        Assert.Equal(titolo(2), audio.CurrentTitle)
        ' At the end of the last clip the first one comes next
        Assert.False(Attendi(Function() audio.CurrentTitle <> titolo(2), 1000))
        Assert.True(Attendi(Function() audio.CurrentTitle = titolo(0), 4000))
        audio.Stop()
    End Sub
End Class
