// Stand-in for an HTTP MJPEG camera (no camera exists here). It listens on 127.0.0.1 at the port of
// its command line and answers every GET with a multipart/x-mixed-replace stream of generated JPEG
// frames (320x240, about 10 a second: a grey picture with a moving square and the frame number).
// With a user and a password on the command line it asks for them with HTTP Basic authentication.
// Usage: MJpegDevice <port> [user password]; it runs until its input ends.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace MJpegDevice
{
    public class Telecamera
    {
        public const int LARGHEZZA = 320, ALTEZZA = 240;
        readonly TcpListener ascolto;
        readonly string credenziali;
        readonly List<TcpClient> clienti = new List<TcpClient>();
        int fotogramma;

        public Telecamera(int porta, string utente = null, string password = null)
        {
            if (utente != null)
                credenziali = "Basic " + Convert.ToBase64String(Encoding.ASCII.GetBytes(utente + ":" + password));
            ascolto = new TcpListener(IPAddress.Loopback, porta);
            ascolto.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
            ascolto.Start();
            new Thread(Accetta) { IsBackground = true }.Start();
        }

        static void Main(string[] args)
        {
            new Telecamera(int.Parse(args[0]), args.Length > 2 ? args[1] : null, args.Length > 2 ? args[2] : null);
            Console.WriteLine("MJPEG camera on http://127.0.0.1:" + args[0] + "/");
            while (Console.ReadLine() != null) { }
        }

        // Closes the listener and every open stream, as a camera that goes off.
        public void Ferma()
        {
            ascolto.Stop();
            lock (clienti) foreach (TcpClient c in clienti) c.Close();
        }

        void Accetta()
        {
            try
            {
                while (true)
                {
                    TcpClient c = ascolto.AcceptTcpClient();
                    lock (clienti) clienti.Add(c);
                    new Thread(() => Servi(c)) { IsBackground = true }.Start();
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }

        void Servi(TcpClient c)
        {
            try
            {
                NetworkStream rete = c.GetStream();
                StreamReader richiesta = new StreamReader(rete, Encoding.ASCII);
                string riga, autorizzazione = null;
                while (!string.IsNullOrEmpty(riga = richiesta.ReadLine()))
                    if (riga.StartsWith("Authorization:", StringComparison.OrdinalIgnoreCase))
                        autorizzazione = riga.Substring(14).Trim();
                if (credenziali != null && autorizzazione != credenziali)
                {
                    Scrivi(rete, "HTTP/1.0 401 Unauthorized\r\nWWW-Authenticate: Basic realm=\"camera\"\r\nContent-Length: 0\r\n\r\n");
                    return;
                }
                Scrivi(rete, "HTTP/1.0 200 OK\r\nContent-Type: multipart/x-mixed-replace; boundary=fotogramma\r\n\r\n");
                while (true)
                {
                    byte[] jpeg = Genera(Interlocked.Increment(ref fotogramma));
                    Scrivi(rete, "--fotogramma\r\nContent-Type: image/jpeg\r\nContent-Length: " + jpeg.Length + "\r\n\r\n");
                    rete.Write(jpeg, 0, jpeg.Length);
                    Scrivi(rete, "\r\n");
                    Thread.Sleep(100);
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
            finally
            {
                lock (clienti) clienti.Remove(c);
                c.Close();
            }
        }

        static void Scrivi(Stream s, string testo)
        {
            byte[] b = Encoding.ASCII.GetBytes(testo);
            s.Write(b, 0, b.Length);
        }

        static byte[] Genera(int n)
        {
            using (Bitmap bmp = new Bitmap(LARGHEZZA, ALTEZZA))
            using (Graphics g = Graphics.FromImage(bmp))
            using (MemoryStream ms = new MemoryStream())
            {
                g.Clear(Color.Gray);
                g.FillRectangle(Brushes.Red, (n * 8) % (LARGHEZZA - 40), 100, 40, 40);
                g.DrawString("MJPEG " + n, SystemFonts.DefaultFont, Brushes.White, 4, 4);
                bmp.Save(ms, ImageFormat.Jpeg);
                return ms.ToArray();
            }
        }
    }
}
