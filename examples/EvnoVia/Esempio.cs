// Example for the panel client of EvnoVia, doing the caller's part only: it connects to
// the panel whose address is its argument, downloads the configuration and the status, sends the
// camera labels, and prints what the library did and the commands the panel sent, until the status
// has been polled once more. Run it with examples/EvnoVia/run.sh.
using System;
using System.Linq;
using System.Net;
using System.Threading;
using EvnoVia;

static class Esempio
{
    static void Main(string[] args)
    {
        var centrale = new ClsEvnoVia();
        var statoRicevuto = new AutoResetEvent(false);
        centrale.ConnectionOK += indirizzo => Console.WriteLine("connessa la centrale " + indirizzo);
        centrale.ProgReceived += () => Console.WriteLine("configurazione ricevuta, zone: " +
            string.Join(", ", centrale.PARAMETRI_IMPIANTO.cParametri_Impianto.Label_Zona.Where(zona => zona != "")));
        centrale.StatusReceived += () =>
        {
            var dati = centrale.DATI_IMPIANTO.cDati_Impianto;
            Console.WriteLine("stato ricevuto: tipo centrale {0}, stato impianto {1}, zone utilizzate {2:X2}",
                dati.TipoCentrale, dati.StatoImpianto, dati.ZoneUtilizzate[0]);
            statoRicevuto.Set();
        };
        centrale.LabelCamSent += () => Console.WriteLine("etichette delle telecamere inviate");
        centrale.CommandReceived += (tipo, comando) => Console.WriteLine("comando dalla centrale: {0} {1}", tipo, comando);
        centrale.OnTimeout += stato => Console.WriteLine("nessuna risposta in " + stato);
        centrale.OnError += (ex, dove) => Console.WriteLine("errore in {0}: {1}", dove, ex.Message);
        centrale.OnMsg += Console.WriteLine;

        centrale.Connect(IPAddress.Parse(args[0]), true);
        if (!statoRicevuto.WaitOne(10000)) return;
        var label = new string[25];
        var abilitate = new bool[25];
        for (int i = 0; i < 25; i++) label[i] = "";
        label[0] = "Ingresso"; label[1] = "Cortile"; label[2] = "Garage";
        abilitate[0] = abilitate[1] = true;
        centrale.sendLabelTelecamere(label, abilitate);
        statoRicevuto.WaitOne(15000);
        centrale.Dispose();
    }
}
