// Stand-in for the alarm / automation control panel that EvnoVia's ClsEvnoVia talks to over UDP
// (no panel exists here). It speaks the panel's side of that protocol: it listens on UDP port 78 and
// answers the client's port 79 with its identification, its configuration block (in frames), its
// status block, pulls the camera labels that the client pushes, and prints them. It answers in the
// name the client introduces itself with. Its zone labels are its arguments. Each input line
// "cmd <tipo> <codice>" sends that command to the client, "stato <n>" sets the system state that
// its status reports; it ends when its input ends. The client binds port 78 itself, so this runs in
// its own network namespace (netns.sh).
using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace CentraleEvnoVia
{
    static class Centrale
    {
        const int LUNGHEZZA_PROG = 0x11F2, LUNGHEZZA_STATO = 228, LUNGHEZZA_LABEL = 408, FRAME_PROG = 1024;
        static readonly byte[] programmazione = new byte[LUNGHEZZA_PROG];
        static readonly byte[] stato = new byte[LUNGHEZZA_STATO];
        static readonly byte[] labelTelecamere = new byte[LUNGHEZZA_LABEL];
        static UdpClient udp;
        static IPEndPoint client;
        static string nome;
        static int progInviata;

        static void Main(string[] zone)
        {
            // configuration: 64 zone labels of 12 bytes first, 0xFF where nothing is programmed
            for (int i = 0; i < LUNGHEZZA_PROG; i++) programmazione[i] = 0xFF;
            stato[0] = 1; // TipoCentrale
            for (int z = 0; z < zone.Length && z < 64; z++)
            {
                byte[] label = Encoding.ASCII.GetBytes(zone[z]);
                Array.Copy(label, 0, programmazione, z * 12, Math.Min(label.Length, 12));
                stato[25 + z / 8] |= (byte)(1 << (z % 8)); // ZoneIncluse
                stato[41 + z / 8] |= (byte)(1 << (z % 8)); // ZoneUtilizzate
            }
            udp = new UdpClient(new IPEndPoint(IPAddress.Any, 78));
            new Thread(Ascolta) { IsBackground = true }.Start();
            Console.WriteLine("centrale in ascolto su UDP 78");
            string riga;
            while ((riga = Console.ReadLine()) != null)
            {
                string[] parti = riga.Split(' ');
                lock (stato)
                {
                    if (parti[0] == "stato") stato[1] = byte.Parse(parti[1]);
                    if (parti[0] == "cmd" && client != null)
                    {
                        Invia(" Cmd:", new[] { (byte)(int.Parse(parti[1]) * 32 + int.Parse(parti[2])) });
                        Console.WriteLine("comando inviato: tipo {0}, codice {1}", parti[1], parti[2]);
                    }
                }
            }
        }

        static void Ascolta()
        {
            while (true)
            {
                IPEndPoint da = null;
                byte[] dati = udp.Receive(ref da);
                string testo = Encoding.ASCII.GetString(dati);
                int separatore = testo.IndexOf(">>");
                if (separatore < 0) continue;
                string messaggio = testo.Substring(separatore + 2);
                lock (stato)
                {
                    nome = testo.Substring(0, separatore);
                    client = new IPEndPoint(da.Address, 79);
                    if (messaggio == "There Is?") Invia(": ThereOK");
                    else if (messaggio == "ReqProg?") { progInviata = 0; InviaProg(); }
                    else if (messaggio == "ProgOK" && progInviata < LUNGHEZZA_PROG) InviaProg();
                    else if (messaggio == "ReqStatus?") Invia(" Status:" + LUNGHEZZA_STATO + "\n", stato);
                    else if (messaggio == "NewProgNow") Invia(" NewProg:0\n");
                    else if (messaggio == "NewProg-OK\n") StampaLabel();
                    else if (messaggio.StartsWith("NewProg-"))
                    {
                        // NewProg-AAAA:LLLL\n then L bytes of the label block from offset A
                        int indirizzo = int.Parse(messaggio.Substring(8, 4)), lunghezza = int.Parse(messaggio.Substring(13, 4));
                        Array.Copy(dati, separatore + 2 + 18, labelTelecamere, indirizzo, lunghezza);
                        Invia(" NewProg:" + (indirizzo + lunghezza) + "\n");
                    }
                }
            }
        }

        static void InviaProg()
        {
            int lunghezza = Math.Min(FRAME_PROG, LUNGHEZZA_PROG - progInviata);
            byte[] frame = new byte[lunghezza];
            Array.Copy(programmazione, progInviata, frame, 0, lunghezza);
            bool ultimo = progInviata + lunghezza == LUNGHEZZA_PROG;
            Invia(" Prog" + progInviata + ":" + lunghezza + "\n" + (ultimo ? "E" : "C") + "\n", frame);
            progInviata += lunghezza;
        }

        static void StampaLabel()
        {
            // bytes 0-7: enable bit of camera i at bit i%8 of byte i/8; then 16 bytes of label per camera
            for (int i = 0; i < 25; i++)
            {
                bool abilitata = (labelTelecamere[i / 8] & (1 << (i % 8))) != 0;
                int fine = 0;
                while (fine < 16 && labelTelecamere[8 + 16 * i + fine] != 0xFF) fine++;
                string label = Encoding.ASCII.GetString(labelTelecamere, 8 + 16 * i, fine);
                if (abilitata || label.Length > 0)
                    Console.WriteLine("telecamera {0}{1}: {2}", i + 1, abilitata ? " abilitata" : "", label);
            }
        }

        static void Invia(string testo, byte[] dati = null)
        {
            byte[] intestazione = Encoding.ASCII.GetBytes(nome + testo);
            byte[] messaggio = new byte[intestazione.Length + (dati == null ? 0 : dati.Length)];
            intestazione.CopyTo(messaggio, 0);
            if (dati != null) dati.CopyTo(messaggio, intestazione.Length);
            udp.Send(messaggio, messaggio.Length, client);
        }
    }
}
