// Stand-in for a CALLALIO network camera on the discovery side: it answers the probe ("DISCOVER")
// of stubs/Sony.CALLALIO.Discovery on UDP 127.0.0.1 (port 16500, or the first argument) with the
// key=value lines of one camera. Its video comes from the native stand-in stubs/SonySdkNative.
using System;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace CallalioCamera
{
    public static class Program
    {
        public const string Profilo = "name=IPCAM-1\nserial=0001\nversion=1.0\nchannel=1\nport=80\nmac=00:11:22:33:44:55";

        public static void Main(string[] args)
        {
            using (UdpClient udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, args.Length > 0 ? int.Parse(args[0]) : 16500)))
                Rispondi(udp);
        }

        /// <summary>Answers every probe that reaches udp, until udp is closed.</summary>
        public static void Rispondi(UdpClient udp)
        {
            byte[] risposta = Encoding.ASCII.GetBytes(Profilo);
            try
            {
                while (true)
                {
                    IPEndPoint da = null;
                    if (Encoding.ASCII.GetString(udp.Receive(ref da)) == "DISCOVER") udp.Send(risposta, risposta.Length, da);
                }
            }
            catch (Exception ex) when (ex is SocketException || ex is ObjectDisposedException) { }
        }
    }
}
