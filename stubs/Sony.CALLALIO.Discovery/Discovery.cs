// Stand-in for the camera vendor's managed discovery library Sony.CALLALIO.Discovery, which is not
// served: the types and the call that Sony's SonySearch and SonyProvider use. SyncDiscover sends one
// UDP probe, the ASCII text "DISCOVER", to the address (host or host:port, port DiscoveryPort when
// left out) that the environment variable CALLALIO_DISCOVERY_TARGET names: this machine, 127.0.0.1,
// when it is not set (255.255.255.255 searches the adapter's network). Each camera answers the
// sender with ASCII lines key=value (name, serial, version, channel, port, mac as 6 hex bytes);
// every answer that comes within ReplyWindowMs becomes a DeviceProfile whose address is the one
// the answer came from, and is handed to the callback.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Net;
using System.Net.Sockets;
using System.Text;
using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.Discovery
{
    public struct ConnectInfo
    {
        public IpAddress ip_addr_;
        public ushort port_;
    }

    public struct GeneralInfo
    {
        public string name_;
        public int channel_id_;
        public string serial_;
        public string version_;
    }

    public struct NetworkInfo
    {
        public MacAddress mac_addr_;
    }

    public struct DeviceProfile
    {
        public ConnectInfo connect_info_;
        public GeneralInfo general_info_;
        public NetworkInfo network_info_;
        public IpAddress adapter_ip_addr_;
    }

    public struct AdapterProfile
    {
        public IpAddress ip_addr_;
    }

    /// <summary>Called once for each camera found; returning false ends the search.</summary>
    public delegate bool CallbackSyncDiscover(ref DeviceProfile profile, IntPtr param);

    public static class ATDCV
    {
        public const int DiscoveryPort = 16500;
        public const int ReplyWindowMs = 2000;

        /// <summary>Searches the network of the adapter (0.0.0.0: any) and returns when the reply window closes.</summary>
        public static CALLALIO_ERROR SyncDiscover(IpAddress adapter, CallbackSyncDiscover callback, IntPtr param)
        {
            if (callback == null) return CALLALIO_ERROR.SNCERR_INVALID_PARAMETER;
            string[] setting = (Environment.GetEnvironmentVariable("CALLALIO_DISCOVERY_TARGET") ?? "127.0.0.1").Split(':');
            IPEndPoint target = new IPEndPoint(IPAddress.Parse(setting[0]), setting.Length > 1 ? int.Parse(setting[1]) : DiscoveryPort);
            using (Socket socket = new Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp))
            {
                try
                {
                    socket.EnableBroadcast = true;
                    socket.Bind(new IPEndPoint(IPAddress.Parse(adapter.ToString()), 0));
                    socket.SendTo(Encoding.ASCII.GetBytes("DISCOVER"), target);
                }
                catch (SocketException) { return CALLALIO_ERROR.SNCERR_NOT_CONNECTED; }
                DateTime end = DateTime.UtcNow.AddMilliseconds(ReplyWindowMs);
                byte[] buf = new byte[2048];
                while (DateTime.UtcNow < end)
                {
                    socket.ReceiveTimeout = Math.Max(1, (int)(end - DateTime.UtcNow).TotalMilliseconds);
                    EndPoint from = new IPEndPoint(IPAddress.Any, 0);
                    int len;
                    try { len = socket.ReceiveFrom(buf, ref from); }
                    catch (SocketException) { break; }
                    DeviceProfile profile = Profile(Encoding.ASCII.GetString(buf, 0, len), ((IPEndPoint)from).Address, adapter);
                    if (!callback(ref profile, param)) break;
                }
            }
            return CALLALIO_ERROR.CALLALIO_ERR_NONE;
        }

        private static DeviceProfile Profile(string reply, IPAddress from, IpAddress adapter)
        {
            Dictionary<string, string> values = new Dictionary<string, string>();
            foreach (string line in reply.Split('\n'))
            {
                int eq = line.IndexOf('=');
                if (eq > 0) values[line.Substring(0, eq).Trim()] = line.Substring(eq + 1).Trim();
            }
            Func<string, string> value = key => values.ContainsKey(key) ? values[key] : "";
            DeviceProfile profile = new DeviceProfile();
            profile.connect_info_.ip_addr_.Parse(from.ToString());
            ushort.TryParse(value("port"), out profile.connect_info_.port_);
            profile.general_info_.name_ = value("name");
            profile.general_info_.serial_ = value("serial");
            profile.general_info_.version_ = value("version");
            int.TryParse(value("channel"), out profile.general_info_.channel_id_);
            profile.network_info_.mac_addr_.addr_ = new byte[6];
            string mac = value("mac").Replace(":", "").Replace("-", "");
            for (int i = 0; i < 6 && 2 * i + 2 <= mac.Length; i++)
                profile.network_info_.mac_addr_.addr_[i] = byte.Parse(mac.Substring(2 * i, 2), NumberStyles.HexNumber);
            profile.adapter_ip_addr_ = adapter;
            return profile;
        }
    }
}
