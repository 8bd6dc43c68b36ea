/*
 * Runs the EvnoVia client against a panel process started inside the evnovia-centrale network
 * namespace, using the address that "netns.sh up" prints. The panel's standard output is gathered
 * line by line into a queue that assertions read with a 5 s limit, and commands reach the panel
 * through its standard input. Client events push into thread-safe collections, so each test thread
 * waits on them with timeouts instead of polling. Every test ends in Ferma, which disposes the
 * client, stops the panel and takes the namespace down, even when an assertion fails.
 */
using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.Linq;
using System.Net;
using System.Threading;
using EvnoVia;
using Xunit;

namespace DalvidorTests
{
    // The panel client (EvnoVia) against the stand-in panel of stubs/CentraleEvnoVia. The client
    // binds UDP ports 78 and 79 here, so the panel runs in its own network namespace (netns.sh, root).
    public class EvnoViaTests
    {
        static string Esegui(string argomenti)
        {
            // The arguments go to bash, so the first word is the script and the rest are its
            // arguments.
            var processo = Process.Start(new ProcessStartInfo("bash", argomenti) { UseShellExecute = false, RedirectStandardOutput = true });
            // Standard output is read to the end before WaitForExit, so a child that fills the
            // pipe cannot block both processes.
            string uscita = processo.StandardOutput.ReadToEnd().Trim();
            processo.WaitForExit();
            return uscita;
        }

        static string Riga(BlockingCollection<string> righe)
        {
            string riga;
            // A missing line fails the test after 5000 ms instead of hanging it.
            Assert.True(righe.TryTake(out riga, 5000));
            return riga;
        }

        static Process AvviaCentrale(BlockingCollection<string> uscitaCentrale)
        {
            // The two zone names given to the panel are the first zone labels that the download
            // test later expects.
            var centrale = new Process { StartInfo = new ProcessStartInfo("ip", "netns exec evnovia-centrale mono CentraleEvnoVia.exe Ingresso \"Zona Nord\"")
                { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true } };
            // A null Data marks the end of the stream and is not queued.
            centrale.OutputDataReceived += (s, e) => { if (e.Data != null) uscitaCentrale.Add(e.Data); };
            centrale.Start();
            // Asynchronous reading can only begin after Start, and it must begin before any Riga
            // call can see panel lines.
            centrale.BeginOutputReadLine();
            return centrale;
        }

        static void Ferma(ClsEvnoVia client, Process centrale)
        {
            client.Dispose();
            // The first test starts the panel late, so it is still null if that test fails before
            // then.
            if (centrale != null)
            {
                // Closing standard input lets the panel end on its own, and it is killed only if
                // it is still running after 5 s.
                centrale.StandardInput.Close();
                if (!centrale.WaitForExit(5000)) centrale.Kill();
            }
            Esegui("netns.sh down");
        }

        // With no OnTimeout handler a request that times out still returns the client to stand-by,
        // so the next request goes out.
        [Fact]
        public void DopoUnaRichiestaScadutaSenzaGestoreLaSuccessivaParte()
        {
            string indirizzo = Esegui("netns.sh up");
            var client = new ClsEvnoVia();
            // Starts as null so Ferma can skip stopping a panel that was never launched.
            Process centrale = null;
            try
            {
                var statiImpianto = new BlockingCollection<byte>();
                var errori = new ConcurrentQueue<string>();
                client.StatusReceived += () => statiImpianto.Add(client.DATI_IMPIANTO.cDati_Impianto.StatoImpianto);
                client.OnError += (ex, dove) => errori.Enqueue(dove + ": " + ex.Message);
                client.Connect(IPAddress.Parse(indirizzo), false); // no panel yet: times out after 6 s
                // One second more than the 6 s timeout, so the request has already expired before
                // the panel starts.
                Thread.Sleep(7000);
                var uscitaCentrale = new BlockingCollection<string>();
                centrale = AvviaCentrale(uscitaCentrale);
                // Waiting for the panel's ready line makes sure the next request finds the panel
                // listening.
                Assert.Equal("centrale in ascolto su UDP 78", Riga(uscitaCentrale));
                client.ReqStatusRecordia();
                byte statoImpianto;
                Assert.True(statiImpianto.TryTake(out statoImpianto, 5000));
                // With no OnTimeout handler, the expired request must not have produced an OnError
                // either.
                Assert.Empty(errori);
            }
            finally
            {
                Ferma(client, centrale);
            }
        }

        [Fact]
        public void ScaricaConfigurazioneEStatoInviaEtichetteRiceveComandi()
        {
            string indirizzo = Esegui("netns.sh up");
            var uscitaCentrale = new BlockingCollection<string>();
            var centrale = AvviaCentrale(uscitaCentrale);
            var client = new ClsEvnoVia();
            try
            {
                Assert.Equal("centrale in ascolto su UDP 78", Riga(uscitaCentrale));
                var statiImpianto = new BlockingCollection<byte>();
                var etichetteInviate = new ManualResetEvent(false);
                var comandi = new BlockingCollection<string>();
                var errori = new ConcurrentQueue<string>();
                // An empty handler stands in the ProgReceived slot; the test checks the
                // configuration through PARAMETRI_IMPIANTO instead.
                client.ProgReceived += () => { };
                client.StatusReceived += () => statiImpianto.Add(client.DATI_IMPIANTO.cDati_Impianto.StatoImpianto);
                client.LabelCamSent += () => etichetteInviate.Set();
                client.CommandReceived += (tipo, codice) => comandi.Add(tipo + " " + codice);
                client.OnTimeout += stato => errori.Enqueue("timeout " + stato);
                client.OnError += (ex, dove) => errori.Enqueue(dove + ": " + ex.Message);

                // connect with downloadAll: configuration (sent in five frames), then status
                client.Connect(IPAddress.Parse(indirizzo), true);
                byte statoImpianto;
                // Status only arrives after the configuration download, so this wait covers both.
                Assert.True(statiImpianto.TryTake(out statoImpianto, 5000));
                Assert.Equal(0, statoImpianto);
                Assert.True(client.PARAMETRI_IMPIANTO_received);
                // The serialized parameters must be exactly 0x11F2 (4594) bytes.
                Assert.Equal(0x11F2, client.Serialize_ParametriImpianto().Length);
                var parametri = client.PARAMETRI_IMPIANTO.cParametri_Impianto;
                // The first two labels come from the panel's launch arguments, and the third zone
                // has none.
                Assert.Equal(new[] { "Ingresso", "Zona Nord", "" }, parametri.Label_Zona.Take(3));
                Assert.Equal(255, parametri.Uscita[0].Durata); // in the second frame
                var dati = client.DATI_IMPIANTO.cDati_Impianto;
                Assert.Equal(1, dati.TipoCentrale);
                Assert.Equal(3, dati.ZoneIncluse[0]);
                Assert.Equal(3, dati.ZoneUtilizzate[0]);

                // camera labels, pulled by the panel in frames of 100 bytes
                var etichette = Enumerable.Repeat("", 25).ToArray();
                var abilitate = new bool[25];
                etichette[0] = "Cancello"; abilitate[0] = true;
                abilitate[9] = true;
                etichette[24] = "Parcheggio sotterraneo"; abilitate[24] = true;
                etichette[3] = "Retro";
                client.sendLabelTelecamere(etichette, abilitate);
                Assert.True(etichetteInviate.WaitOne(5000));
                // Only cameras with a label or the enabled flag are printed, numbered from 1, so
                // camera 4 (label only) shows no "abilitata" and camera 10 (enabled only) shows an
                // empty label.
                Assert.Equal("telecamera 1 abilitata: Cancello", Riga(uscitaCentrale));
                Assert.Equal("telecamera 4: Retro", Riga(uscitaCentrale));
                Assert.Equal("telecamera 10 abilitata: ", Riga(uscitaCentrale));
                // "Parcheggio sotterraneo" arrives cut to its first 16 characters, "Parcheggio
                // sotte".
                Assert.Equal("telecamera 25 abilitata: Parcheggio sotte", Riga(uscitaCentrale));

                // a command from the panel; the next status poll brings the panel's new state
                centrale.StandardInput.WriteLine("stato 1");
                centrale.StandardInput.WriteLine("cmd 2 7");
                string comando;
                Assert.True(comandi.TryTake(out comando, 5000));
                // Command type 2 reaches the client as "PlayBack", with code 7 unchanged.
                Assert.Equal("PlayBack 7", comando);
                // The wait here is 15 s because the new state only shows up on a later status
                // poll.
                Assert.True(statiImpianto.TryTake(out statoImpianto, 15000));
                Assert.Equal(1, statoImpianto);
                Assert.Empty(errori);
            }
            finally
            {
                Ferma(client, centrale);
            }
        }
    }
}
