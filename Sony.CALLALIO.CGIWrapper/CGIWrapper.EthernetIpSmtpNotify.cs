using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.CGIWrapper
{
    public partial class CGIWrapper
    {
        //
        // AutoSlowShutter -
        //
        #region AutoSlowShutter

        /**
         * <summary> Gets the range of applicable setting of 'minimum speed allowed for auto-slow shutter'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="opts">The track of the range of applicable setting of 'minimum speed allowed for auto-slow shutter'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR OptionsAutoSlowShutterMinSpeed(Int32 Handle,
            ref List<ShutterSpeedType> opts) {
            // num and ptr are filled by the native call; on failure they are never read, and the
            // caller's opts keeps whatever it held before.
            Int32 num = 0;
            IntPtr ptr = IntPtr.Zero;

            CALLALIO_ERROR err = (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwOptionsAutoSlowShutterMinSpeed(Handle, out ptr, out num));
            if (err != CALLALIO_ERROR.CALLALIO_OK)
            {
                return err;
            }

            // Each element is copied out of native memory into a new managed struct, so the list
            // does not depend on ptr after the loop. A count of zero gives an empty list, not
            // null.
            List<ShutterSpeedType> list = new List<ShutterSpeedType>();
            for (int i = 0; i < num; i++)
            {
                // Elements are contiguous at the marshaled struct size. If that size were 12
                // bytes, element 2 would start 24 bytes past ptr.
                IntPtr iptr = (IntPtr)(ptr.ToInt64() + (i * Marshal.SizeOf(typeof(ShutterSpeedType))));
                list.Add((ShutterSpeedType)Marshal.PtrToStructure(iptr, typeof(ShutterSpeedType)));
            }
            // opts is replaced only after every element has been copied. A failing call never
            // returns a partial list.
            opts = list;

            return CALLALIO_ERROR.CALLALIO_OK;
        }

        /**
         * <summary> Gets the 'minimum speed allowed for auto-slow shutter'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'minimum speed allowed for auto-slow shutter'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetAutoSlowShutterMinSpeed(Int32 Handle,
            ref ShutterSpeedType val)
        {
            // The native result goes through helper.MapErrCode before the cast, so callers only
            // see CALLALIO_ERROR values. val is written by the native side through out, even when it
            // reports an error.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetAutoSlowShutterMinSpeed(Handle, out val));
        }

        /**
         * <summary> Sets the 'minimum speed allowed for auto-slow shutter'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'minimum speed allowed for auto-slow shutter'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetAutoSlowShutterMinSpeed(Int32 Handle,
            ShutterSpeedType val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetAutoSlowShutterMinSpeed(Handle, out val));
        }

        #endregion

        //
        // DayNight -
        //
        #region DayNight

        /**
         * <summary> Gets the current operation state of day/night. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The current operation state of day/night.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetDayNightCurrentStatus(Int32 Handle,
            ref Boolean val)
        {
            // val is filled by the native call. Its meaning on a non-OK result depends on the
            // native side, so check the returned code before using it.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetDayNightCurrentStatus(Handle, out val));
        }

        #endregion

        //
        // EthernetStatus -
        //
        #region EthernetStatus

        /**
         * <summary> Gets the range of applicable setting of speed of Ethernet communication. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The range of applicable setting of speed of Ethernet communication.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR OptionsEthernetSpeed(Int32 Handle,
            ref UInt32 val)
        {
            // The options value comes back as a single UInt32, and this wrapper does not interpret
            // it. Pass it on as received.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwOptionsEthernetSpeed(Handle, out val));
        }

        /**
         * <summary> Gets the speed of Ethernet communication. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The speed of Ethernet communication.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetEthernetSpeed(Int32 Handle,
            ref ETHERNET_SPEED val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetEthernetSpeed(Handle, out val));
        }

        /**
         * <summary> Sets the speed of Ethernet communication. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The speed of Ethernet communication.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetEthernetSpeed(Int32 Handle,
            ETHERNET_SPEED val)
        {
            // The enum is passed by value, so the native side gets its underlying integer.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetEthernetSpeed(Handle, val));
        }

        /**
         * <summary> Gets the range of applicable setting of mode of Ethernet communication. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The range of applicable setting of mode of Ethernet communication.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR OptionsEthernetDuplexMode(Int32 Handle,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwOptionsEthernetDuplexMode(Handle, out val));
        }

        /**
         * <summary> Gets the mode of Ethernet communication. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The mode of Ethernet communication.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetEthernetDuplexMode(Int32 Handle,
            ref ETHERNET_DUPLEX_MODE val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetEthernetDuplexMode(Handle, out val));
        }

        /**
         * <summary> Sets the mode of Ethernet communication. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The mode of Ethernet communication.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetEthernetDuplexMode(Int32 Handle,
            ETHERNET_DUPLEX_MODE val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetEthernetDuplexMode(Handle, val));
        }

        /**
         * <summary> Gets the operation state of auto-negotiation. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The operation state of auto-negotiation.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetEthernetAutoNegotiation(Int32 Handle,
            ref Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetEthernetAutoNegotiation(Handle, out val));
        }

        /**
         * <summary> Sets the operation state of auto-negotiation. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The operation state of auto-negotiation.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetEthernetAutoNegotiation(Int32 Handle,
            Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetEthernetAutoNegotiation(Handle, val));
        }

        /**
         * <summary> Gets the current status of connection of Ethernet communication. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The current status of connection of Ethernet communication.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetEthernetStatus(Int32 Handle,
            ref ETHERNET_STATUS val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetEthernetStatus(Handle, out val));
        }

        /**
         * <summary> Gets the range of applicable setting of MDI mode of Ethernet communication. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The range of applicable setting of MDI mode of Ethernet communication.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR OptionsEthernetMdiMode(Int32 Handle,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwOptionsEthernetMdiMode(Handle, out val));
        }

        /**
         * <summary> Gets the MDI mode of Ethernet communication. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The MDI mode of Ethernet communication.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetEthernetMdiMode(Int32 Handle,
            ref ETHERNET_MDI_MODE val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetEthernetMdiMode(Handle, out val));
        }

        /**
         * <summary> Sets the MDI mode of Ethernet communication. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The MDI mode of Ethernet communication.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetEthernetMdiMode(Int32 Handle,
            ETHERNET_MDI_MODE val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetEthernetMdiMode(Handle, val));
        }

        /**
         * <summary> Gets the current status of MDI of Ethernet communication. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The current status of MDI of Ethernet communication.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetEthernetMdiStatus(Int32 Handle,
            ref ETHERNET_MDI_STATUS val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetEthernetMdiStatus(Handle, out val));
        }

        #endregion

        //
        // IpNetwork -
        //
        #region IpNetwork

        /**
         * <summary> Gets the range of applicable setting of MTU of each network. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The network type of each network.</param>
         * <param name="val">The range of applicable setting of MTU of each network.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR OptionsMtu(Int32 Handle,
            NETWORK_TYPE type,
            ref RangeUint val)
        {
            // The applicable range is returned as a RangeUint for the given network type, so each
            // NETWORK_TYPE can report different limits.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwOptionsMtu(Handle, type, out val));
        }

        /**
         * <summary> Gets the MTU of each network. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The network type of each network.</param>
         * <param name="val">The MTU of each network.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetMtu(Int32 Handle,
            NETWORK_TYPE type,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetMtu(Handle, type, out val));
        }

        /**
         * <summary> Sets the MTU of each network. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The network type of each network.</param>
         * <param name="val">The MTU of each network.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetMtu(Int32 Handle,
            NETWORK_TYPE type,
            UInt32 val)
        {
            // The value is passed through unchecked. Read OptionsMtu for the same type first if
            // the value must fall within the device's range.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetMtu(Handle, type, val));
        }

        /**
         * <summary> Gets the status of network type. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The network type.</param>
         * <param name="val">The status of network type.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetNetworkTypeStatus(Int32 Handle,
            NETWORK_TYPE type,
            ref Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetNetworkTypeStatus(Handle, type, out val));
        }

        /**
         * <summary> Sets the status of network type. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The network type.</param>
         * <param name="val">The status of network type.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetNetworkTypeStatus(Int32 Handle,
            NETWORK_TYPE type,
            Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetNetworkTypeStatus(Handle, type, val));
        }

        /**
         * <summary> Gets the applicable setting of prefix length of each network. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The network type of each network.</param>
         * <param name="val">The applicable setting of prefix length of each network.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR OptionsIpPrefix(Int32 Handle,
            NETWORK_TYPE type,
            ref RangeUint val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwOptionsIpPrefix(Handle, type, out val));
        }

        /**
         * <summary> Gets the prefix length of each network. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The network type of each network.</param>
         * <param name="val">The prefix length of each network.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetIpPrefix(Int32 Handle,
            NETWORK_TYPE type,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetIpPrefix(Handle, type, out val));
        }

        /**
         * <summary> Sets the prefix length of each network. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The network type of each network.</param>
         * <param name="val">The prefix length of each network.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetIpPrefix(Int32 Handle,
            NETWORK_TYPE type,
            UInt32 val)
        {
            // No range check happens here. OptionsIpPrefix for the same type gives the applicable
            // range.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetIpPrefix(Handle, type, val));
        }

        /**
         * <summary> Gets the range of applicable setting of 'wireless antenna'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The range of applicable setting of 'wireless antenna'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR OptionsWirelessAntenna(Int32 Handle,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwOptionsWirelessAntenna(Handle, out val));
        }

        /**
         * <summary> Gets the 'wireless antenna'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'wireless antenna'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetWirelessAntenna(Int32 Handle,
            ref WIRELESS_ANTENNA_MODE val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetWirelessAntenna(Handle, out val));
        }

        /**
         * <summary> Sets the 'wireless antenna'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'wireless antenna'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetWirelessAntenna(Int32 Handle,
            WIRELESS_ANTENNA_MODE val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetWirelessAntenna(Handle, val));
        }

        #endregion

        //
        // NtpServer -
        //
        #region NtpServer

        /**
         * <summary> Gets the range of applicable setting of 'NTP server address mode'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The range of applicable setting of 'NTP server address mode'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR OptionsNtpServerAddressMode(Int32 Handle,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwOptionsNtpServerAddressMode(Handle, out val));
        }

        /**
         * <summary> Gets the 'NTP server address mode'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'NTP server address mode'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetNtpServerAddressMode(Int32 Handle,
            ref NTP_SERVER_ADDRESS_MODE val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetNtpServerAddressMode(Handle, out val));
        }

        /**
         * <summary> Sets the 'NTP server address mode'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'NTP server address mode'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetNtpServerAddressMode(Int32 Handle,
            NTP_SERVER_ADDRESS_MODE val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetNtpServerAddressMode(Handle, val));
        }

        /**
         * <summary> Gets the range of applicable setting of 'NTP server ID'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The range of applicable setting of 'NTP server ID'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR IdRangeNtpServerEx(Int32 Handle,
            ref RangeUint val)
        {
            // The ids accepted by GetNtpServerEx and SetNtpServerEx are meant to fall within this
            // range.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwIdRangeNtpServerEx(Handle, out val));
        }

        /**
         * <summary> Gets the 'NTP server address'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="id">The 'NTP server ID'.</param>
         * <param name="val">The 'NTP server address'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetNtpServerEx(Int32 Handle,
            UInt32 id,
            ref String val)
        {
            // val is cleared first, so on any error the caller gets an empty string instead of a
            // stale value.
            val = "";
            // A fixed MAX_BUF_SMALL buffer is handed to the native side together with its length.
            // The native side reports the string's length in required_buff_size.
            Byte[] buff = new Byte[MAX_BUF_SMALL];
            Int32 required_buff_size = 0;

            // buff.Length is passed so the native side knows how many bytes it may write.
            CALLALIO_ERROR result = (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwGetNtpServerEx(Handle, id, buff, buff.Length, out required_buff_size ));
            if (result != CALLALIO_ERROR.CALLALIO_OK)
            {
                return result;
            }

            // BufferÅÀUsing the information of the required_buff_size which
            // returned by  sncwGetNtpServerEx at first, somstring is converted.
            val = helper.GetStringFromBuffer(buff, required_buff_size);

            return CALLALIO_ERROR.CALLALIO_OK;
        }

        /**
         * <summary> Sets the 'NTP server address'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="id">The 'NTP server ID'.</param>
         * <param name="val">The 'NTP server address'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetNtpServerEx(Int32 Handle,
            UInt32 id,
            String val)
        {
            // The string is marshaled by the P/Invoke declaration. No length check happens on this
            // side.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetNtpServerEx(Handle, id, val));
        }

        #endregion

        //
        // NetworkPort -
        //
        #region NetworkPort

        /**
         * <summary> Gets whether 'network port' is supported, and if supported, the number of supported
         * 'network port' types is gotten. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The number of supported 'network port' types.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SupportTypesNetworkPort(Int32 Handle,
            ref UInt32 val)
        {
            // The returned count is the number of port types the device supports. Query it before
            // calling GetNetworkPort with a PORT_TYPE.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSupportTypesNetworkPort(Handle, out val));
        }

        /**
         * <summary> Gets the 'network port'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The 'network port' type.</param>
         * <param name="val">The 'network port'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetNetworkPort(Int32 Handle,
            PORT_TYPE type,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetNetworkPort(Handle, type, out val));
        }

        /**
         * <summary> Sets the 'network port'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The 'network port' type.</param>
         * <param name="val">The 'network port'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetNetworkPort(Int32 Handle,
            PORT_TYPE type,
            UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetNetworkPort(Handle, type, val));
        }

        #endregion

        //
        // SmtpServer -
        //
        #region SmtpServer

        /**
         * <summary> Gets the range of applicable setting of 'SMTP authentication mode'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The range of applicable setting of 'SMTP authentication mode'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR OptionsSmtpAuthenticationMode(Int32 Handle,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwOptionsSmtpAuthenticationMode(Handle, out val));
        }

        /**
         * <summary> Gets the 'SMTP authentication mode'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'SMTP authentication mode'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetSmtpAuthenticationMode(Int32 Handle,
            ref SMTP_AUTHENTICATION_MODE val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetSmtpAuthenticationMode(Handle, out val));
        }

        /**
         * <summary> Sets the 'SMTP authentication mode'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'SMTP authentication mode'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetSmtpAuthenticationMode(Int32 Handle,
            SMTP_AUTHENTICATION_MODE val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetSmtpAuthenticationMode(Handle, val));
        }

        /**
         * <summary> Gets the range of applicable setting of 'SMTP POP mode'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The range of applicable setting of 'SMTP POP mode'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR OptionsSmtpPopMode(Int32 Handle,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwOptionsSmtpPopMode(Handle, out val));
        }

        /**
         * <summary> Gets the 'SMTP POP mode'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'SMTP POP mode'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetSmtpPopMode(Int32 Handle,
            ref POP_MODE val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetSmtpPopMode(Handle, out val));
        }

        /**
         * <summary> Sets the 'SMTP POP mode'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'SMTP POP mode'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetSmtpPopMode(Int32 Handle,
            POP_MODE val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetSmtpPopMode(Handle, val));
        }

        /**
         * <summary> Gets the range of applicable setting of 'SMTP POP after wait time'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The range of applicable setting of 'SMTP POP after wait time'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR OptionsSmtpPopAfterWaitTime(Int32 Handle,
            ref RangeUint val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwOptionsSmtpPopAfterWaitTime(Handle, out val));
        }

        /**
         * <summary> Gets the 'SMTP POP after wait time'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'SMTP POP after wait time'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetSmtpPopAfterWaitTime(Int32 Handle,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetSmtpPopAfterWaitTime(Handle, out val));
        }

        /**
         * <summary> Sets the 'SMTP POP after wait time'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'SMTP POP after wait time'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetSmtpPopAfterWaitTime(Int32 Handle,
            UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetSmtpPopAfterWaitTime(Handle, val));
        }

        /**
         * <summary> Gets whether 'server name' is supported, and if supported, the number of supported
         * 'server name' types is gotten. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The number of supported 'server name' types.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SupportTypesServerName(Int32 Handle,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSupportTypesServerName(Handle, out val));
        }

        /**
         * <summary> Gets the 'server name'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The 'server name' type.</param>
         * <param name="val">The 'server name'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetServerName(Int32 Handle,
            SERVER_TYPE type,
            ref String val)
        {
            // val is reset before the call, so a failed lookup leaves the caller with an empty
            // string.
            val = "";
            Byte[] buff = new Byte[MAX_BUF_SMALL];
            Int32 required_buff_size = 0;

            // The byte count reported in required_buff_size, not the buffer size, decides how much
            // of buff becomes the string.
            CALLALIO_ERROR result = (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwGetServerName(Handle, type, buff, buff.Length, out required_buff_size));
            if (result != CALLALIO_ERROR.CALLALIO_OK)
            {
                return result;
            }

            // BufferÅÀUsing the information of the required_buff_size which
            // returned by  sncwGetServerName at first, somstring is converted.
            val = helper.GetStringFromBuffer(buff, required_buff_size);

            return CALLALIO_ERROR.CALLALIO_OK;
        }

        /**
         * <summary> Sets the 'server name'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The 'server name' type.</param>
         * <param name="val">The 'server name'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetServerName(Int32 Handle,
            SERVER_TYPE type,
            String val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetServerName(Handle, type, val));
        }

        /**
         * <summary> Gets the range of applicable setting of 'SMTP authentication method'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The range of applicable setting of 'SMTP authentication method'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR OptionsSmtpAuthenticationMethod(Int32 Handle,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwOptionsSmtpAuthenticationMethod(Handle, out val));
        }

        /**
         * <summary> Gets the 'SMTP authentication method'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'SMTP authentication method'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetSmtpAuthenticationMethod(Int32 Handle,
            ref SMTP_AUTHENTICATION_METHOD val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetSmtpAuthenticationMethod(Handle, out val));
        }

        /**
         * <summary> Sets the 'SMTP authentication method'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'SMTP authentication method'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetSmtpAuthenticationMethod(Int32 Handle,
            SMTP_AUTHENTICATION_METHOD val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetSmtpAuthenticationMethod(Handle, val));
        }

        /**
         * <summary> Gets whether 'user name' is supported, and if supported, the number of supported
         * 'user name' types is gotten. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The number of supported 'user name' types.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SupportTypesUserName(Int32 Handle,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSupportTypesUserName(Handle, out val));
        }

        /**
         * <summary> Gets the 'user name'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The 'user name' type.</param>
         * <param name="val">The 'user name'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetUserName(Int32 Handle,
            USER_TYPE type,
            ref String val)
        {
            // As in the other string getters, val is emptied first and is only set from the buffer
            // on success.
            val = "";
            Byte[] buff = new Byte[MAX_BUF_SMALL];
            Int32 required_buff_size = 0;

            CALLALIO_ERROR result = (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwGetUserName(Handle, type, buff, buff.Length, out required_buff_size));
            if (result != CALLALIO_ERROR.CALLALIO_OK)
            {
                return result;
            }

            // BufferÅÀUsing the information of the required_buff_size which
            // returned by  sncwGetUserName at first, somstring is converted.
            val = helper.GetStringFromBuffer(buff, required_buff_size);

            return CALLALIO_ERROR.CALLALIO_OK;
        }

        /**
         * <summary> Sets the 'user name'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The 'user name' type.</param>
         * <param name="val">The 'user name'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetUserName(Int32 Handle,
            USER_TYPE type,
            String val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetUserName(Handle, type, val));
        }

        /**
         * <summary> Gets the 'password'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The 'user name' type.</param>
         * <param name="val">The 'password'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetPassword(Int32 Handle,
            USER_TYPE type,
            ref String val)
        {
            // The password comes back through the same fixed small buffer as the other strings. On
            // failure val stays empty.
            val = "";
            Byte[] buff = new Byte[MAX_BUF_SMALL];
            Int32 required_buff_size = 0;

            // required_buff_size is the length the native side reports for the password text
            // within buff.
            CALLALIO_ERROR result = (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwGetPassword(Handle, type, buff, buff.Length, out required_buff_size));
            if (result != CALLALIO_ERROR.CALLALIO_OK)
            {
                return result;
            }

            // BufferÅÀUsing the information of the required_buff_size which
            // returned by  sncwGetPassword at first, somstring is converted.
            val = helper.GetStringFromBuffer(buff, required_buff_size);

            return CALLALIO_ERROR.CALLALIO_OK;
        }

        /**
         * <summary> Sets the 'password'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The 'user name' type.</param>
         * <param name="val">The 'password'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetPassword(Int32 Handle,
            USER_TYPE type,
            String val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetPassword(Handle, type, val));
        }

        /**
         * <summary> Gets the operation state of TLS. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The operation state of TLS.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetSmtpTls(Int32 Handle,
            ref Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetSmtpTls(Handle, out val));
        }

        /**
         * <summary> Sets the operation state of TLS. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The operation state of TLS.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetSmtpTls(Int32 Handle,
            Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetSmtpTls(Handle, val));
        }

        /**
         * <summary> Gets the operation state of STARTTLS. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The operation state of STARTTLS.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetSmtpTlsStart(Int32 Handle,
            ref Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetSmtpTlsStart(Handle, out val));
        }

        /**
         * <summary> Sets the operation state of STARTTLS. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The operation state of STARTTLS.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetSmtpTlsStart(Int32 Handle,
            Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetSmtpTlsStart(Handle, val));
        }

        #endregion

        //
        // IpFilter -
        //
        #region IpFilter

        /**
         * <summary> Gets whether IP version is supported, and if supported, the number of supported
         * IP version is gotten. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The number of supported IP version.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SupportTypesIpVersion(Int32 Handle,
            ref UInt32 val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSupportTypesIpVersion(Handle, out val));
        }

        /**
         * <summary> Gets the operation state of 'IP address filtering function' of specified address version. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The specified address' version of 'IP address filtering function'.</param>
         * <param name="val">The operation state of 'IP address filtering function'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetIpFilterFunction(Int32 Handle,
            IP_VERSION_TYPE type,
            ref Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetIpFilterFunction(Handle, type, out val));
        }

        /**
         * <summary> Sets the operation state of 'IP address filtering function' of specified address version. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The specified address' version of 'IP address filtering function'.</param>
         * <param name="val">The operation state of 'IP address filtering function'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetIpFilterFunction(Int32 Handle,
            IP_VERSION_TYPE type,
            Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetIpFilterFunction(Handle, type, val));
        }

        /**
         * <summary> Gets the 'IP address filtering' rule list of specified address version. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The specified address' version of 'IP address filtering' rule list.</param>
         * <param name="val">The 'IP address filtering' rule list.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetIpFilterRuleList(Int32 Handle,
            IP_VERSION_TYPE type,
            ref List<IpFilterRule> val)
        {
            // num and ptr describe a native array owned by the native library until it is released
            // below.
            Int32 num = 0;
            IntPtr ptr = IntPtr.Zero;

            CALLALIO_ERROR err = (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwGetIpFilterRuleList(Handle, type, out ptr, out num));
            // On failure nothing was handed out, so no release call happens and val is left as the
            // caller passed it.
            if (err != CALLALIO_ERROR.CALLALIO_OK)
            {
                return err;
            }

            // A count of zero gives an empty list, and the release call below still runs with the
            // returned pointer.
            List<IpFilterRule> list = new List<IpFilterRule>();
            for (int i = 0; i < num; i++)
            {
                // Rule i lies i struct sizes past ptr. If an IpFilterRule marshaled to 40 bytes,
                // rule 3 would start at offset 120.
                IntPtr iptr = (IntPtr)(ptr.ToInt64() + (i * Marshal.SizeOf(typeof(IpFilterRule))));
                // PtrToStructure copies the rule into managed memory. That is why the native array
                // can be released right after the loop without affecting the list.
                list.Add((IpFilterRule)Marshal.PtrToStructure(iptr, typeof(IpFilterRule)));
            }

            // free
            Proxy.sncwReleaseIpFilterRuleList(Handle, out ptr);
            // The list is assigned only after the native array has been released, so val never
            // refers to native memory.
            val = list;

            return CALLALIO_ERROR.CALLALIO_OK;
        }

        /**
         * <summary> Sets the 'IP address filtering' rule list of specified address version. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The specified address' version of 'IP address filtering' rule list.</param>
         * <param name="val">The 'IP address filtering' rule list.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetIpFilterRuleList(Int32 Handle,
            IP_VERSION_TYPE type,
            List<IpFilterRule> val)
        {
            // The list is copied to an array because the native call takes an array and its
            // length. A null list throws here, before any native call.
            IpFilterRule[] ary = val.ToArray();
            // ary.Length tells the native side how many rules to read. An empty list sends a count
            // of 0.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetIpFilterRuleList(Handle, type, ary, ary.Length));
        }

        /**
         * <summary> Gets the rule sequence number list of specified address version. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The specified address' version of 'IP address filtering' rule sequence number list.</param>
         * <param name="val">The 'IP address filtering' rule sequence number list..</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetIpFilterRuleSequenceList(Int32 Handle,
            IP_VERSION_TYPE type,
            ref List<UInt32> val)
        {
            // The sequence list is a native array of 32-bit values, released once it has been
            // copied.
            Int32 num = 0;
            IntPtr ptr = IntPtr.Zero;

            CALLALIO_ERROR err = (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwGetIpFilterRuleSequenceList(Handle, type, out ptr, out num));
            if (err != CALLALIO_ERROR.CALLALIO_OK)
            {
                return err;
            }

            List<UInt32> list = new List<UInt32>();
            for (int i = 0; i < num; i++)
            {
                // Entries are 4 bytes apart, so entry 5 is read at offset 20.
                IntPtr iptr = (IntPtr)(ptr.ToInt64() + (i * Marshal.SizeOf(typeof(UInt32))));
                // ReadInt32 returns a signed value, and the cast keeps its bits. For example, -1
                // becomes 4294967295, so numbers above Int32.MaxValue survive the round trip.
                list.Add((UInt32)Marshal.ReadInt32(iptr));
            }

            // free
            Proxy.sncwReleaseIpFilterRuleSequenceList(Handle, out ptr);
            // The list is built in full and the native array released before val is replaced.
            val = list;

            return CALLALIO_ERROR.CALLALIO_OK;
        }

        /**
         * <summary> Sets the rule sequence number list of specified address version. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The specified address' version of 'IP address filtering' rule sequence number list.</param>
         * <param name="val">The 'IP address filtering' rule sequence number list..</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetIpFilterRuleSequenceList(Int32 Handle,
            IP_VERSION_TYPE type,
            List<UInt32> val)
        {
            // The array copy fixes the count at the moment of the call. Later changes to val do
            // not reach the device.
            UInt32[] ary = val.ToArray();
            // The sequence numbers are sent in list order, and ary.Length gives the count.
            return (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwSetIpFilterRuleSequenceList(Handle, type, ary, ary.Length));
        }

        #endregion

        //
        // IpMangle -
        //
        #region IpMangle

        /**
         * <summary> Gets the operation state of 'IP mangle function' of specified address version. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The specified address' version of 'IP mangle function'.</param>
         * <param name="val">The operation state of 'IP mangle function'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetIpMangleFunction(Int32 Handle,
            IP_VERSION_TYPE type,
            ref Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetIpMangleFunction(Handle, type, out val));
        }

        /**
         * <summary> Sets the operation state of 'IP mangle function' of specified address version. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The specified address' version of 'IP mangle function'.</param>
         * <param name="val">The operation state of 'IP mangle function'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetIpMangleFunction(Int32 Handle,
            IP_VERSION_TYPE type,
            Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetIpMangleFunction(Handle, type, val));
        }

        /**
         * <summary> Gets the 'IP mangle' rule list of specified address version. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The specified address' version of 'IP mangle' rule list.</param>
         * <param name="val">The 'IP mangle' rule list.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetIpMangleRuleList(Int32 Handle,
            IP_VERSION_TYPE type,
            ref List<IpMangleRule> val)
        {
            // Same ownership rule as the filter list: ptr belongs to the native library until the
            // release call.
            Int32 num = 0;
            IntPtr ptr = IntPtr.Zero;

            CALLALIO_ERROR err = (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwGetIpMangleRuleList(Handle, type, out ptr, out num));
            // An error returns before any release, since no array was handed out.
            if (err != CALLALIO_ERROR.CALLALIO_OK)
            {
                return err;
            }

            List<IpMangleRule> list = new List<IpMangleRule>();
            for (int i = 0; i < num; i++)
            {
                // Rule i starts at ptr plus i times the marshaled IpMangleRule size.
                IntPtr iptr = (IntPtr)(ptr.ToInt64() + (i * Marshal.SizeOf(typeof(IpMangleRule))));
                // Each rule is copied into a managed struct, so releasing the native array
                // afterward does not affect the list.
                list.Add((IpMangleRule)Marshal.PtrToStructure(iptr, typeof(IpMangleRule)));
            }

            // free
            Proxy.sncwReleaseIpMangleRuleList(Handle, out ptr);
            // val is set only after the copy and the release are done.
            val = list;

            return CALLALIO_ERROR.CALLALIO_OK;
        }

        /**
         * <summary> Sets the 'IP mangle' rule list of specified address version. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The specified address' version of 'IP mangle' rule list.</param>
         * <param name="val">The 'IP mangle' rule list.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetIpMangleRuleList(Int32 Handle,
            IP_VERSION_TYPE type,
            List<IpMangleRule> val)
        {
            // A null list throws here, before the native call. An empty list sends zero rules.
            IpMangleRule[] ary = val.ToArray();
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetIpMangleRuleList(Handle, type, ary, ary.Length));
        }

        /**
         * <summary> Gets the rule sequence number list of specified address version. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The specified address' version of 'IP mangle' rule sequence number list.</param>
         * <param name="val">The 'IP mangle' rule sequence number list.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetIpMangleRuleSequenceList(Int32 Handle,
            IP_VERSION_TYPE type,
            ref List<UInt32> val)
        {
            // num and ptr describe a native array of 32-bit sequence numbers.
            Int32 num = 0;
            IntPtr ptr = IntPtr.Zero;

            CALLALIO_ERROR err = (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwGetIpMangleRuleSequenceList(Handle, type, out ptr, out num));
            if (err != CALLALIO_ERROR.CALLALIO_OK)
            {
                return err;
            }

            List<UInt32> list = new List<UInt32>();
            for (int i = 0; i < num; i++)
            {
                // Entries are 4 bytes apart. With num equal to 3, the offsets read are 0, 4 and 8.
                IntPtr iptr = (IntPtr)(ptr.ToInt64() + (i * Marshal.SizeOf(typeof(UInt32))));
                // The signed read is cast to UInt32 without changing its bits.
                list.Add((UInt32)Marshal.ReadInt32(iptr));
            }

            // free
            Proxy.sncwReleaseIpMangleRuleSequenceList(Handle, out ptr);
            // The native array is released before val is replaced with the copied list.
            val = list;

            return CALLALIO_ERROR.CALLALIO_OK;
        }

        /**
         * <summary> Sets the rule sequence number list of specified address version. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The specified address' version of 'IP mangle' rule sequence number list.</param>
         * <param name="val">The 'IP mangle' rule sequence number list.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetIpMangleRuleSequenceList(Int32 Handle,
            IP_VERSION_TYPE type,
            List<UInt32> val)
        {
            // The count passed is the length of the array copy taken here.
            UInt32[] ary = val.ToArray();
            return (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwSetIpMangleRuleSequenceList(Handle, type, ary, ary.Length));
        }

        #endregion

        //
        // SmtpIpNotify -
        //
        #region SmtpIpNotify

        /**
         * <summary> Gets the operation state of 'SMTP/IP notify server'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The operation state of 'SMTP/IP notify server'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetSmtpIpNotifyService(Int32 Handle,
            ref Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetSmtpIpNotifyService(Handle, out val));
        }

        /**
         * <summary> Sets the operation state of 'SMTP/IP notify server'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The operation state of 'SMTP/IP notify server'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetSmtpIpNotifyService(Int32 Handle,
            Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetSmtpIpNotifyService(Handle, val));
        }

        /**
         * <summary> Gets whether 'Email address' is supported, and if
         * supported, the number of supported 'Email address' types is gotten. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The number of supported 'Email address' types.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SupportTypesEmailAddress(Int32 Handle,
            ref UInt32 val)
        {
            // The returned count is the number of supported EMAIL_ADDRESS_TYPE values for
            // GetEmailAddress and SetEmailAddress.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSupportTypesEmailAddress(Handle, out val));
        }

        /**
         * <summary> Gets the 'Email address'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The 'Email address' type.</param>
         * <param name="val">The 'Email address'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetEmailAddress(Int32 Handle,
            EMAIL_ADDRESS_TYPE type,
            ref String val)
        {
            // val is emptied first, so errors yield an empty string.
            val = "";
            Byte[] buff = new Byte[MAX_BUF_SMALL];
            Int32 required_buff_size = 0;

            CALLALIO_ERROR result = (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwGetEmailAddress(Handle, type, buff, buff.Length, out required_buff_size));
            if (result != CALLALIO_ERROR.CALLALIO_OK)
            {
                return result;
            }

            // BufferÅÀUsing the information of the required_buff_size which
            // returned by  sncwGetEmailAddress at first, somstring is converted.
            val = helper.GetStringFromBuffer(buff, required_buff_size);

            return CALLALIO_ERROR.CALLALIO_OK;
        }

        /**
         * <summary> Sets the 'Email address'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="type">The 'Email address' type.</param>
         * <param name="val">The 'Email address'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetEmailAddress(Int32 Handle,
            EMAIL_ADDRESS_TYPE type,
            String val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetEmailAddress(Handle, type, val));
        }

        /**
         * <summary> Gets the 'IP notify subject'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'IP notify subject'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetSmtpIpNotifySubject(Int32 Handle,
            ref String val)
        {
            // The subject uses the small buffer. On error val stays empty.
            val = "";
            Byte[] buff = new Byte[MAX_BUF_SMALL];
            Int32 required_buff_size = 0;

            CALLALIO_ERROR result = (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwGetSmtpIpNotifySubject(Handle, buff, buff.Length, out required_buff_size));
            if (result != CALLALIO_ERROR.CALLALIO_OK)
            {
                return result;
            }

            // BufferÅÀUsing the information of the required_buff_size which
            // returned by  sncwGetSmtpIpNotifySubject at first, somstring is converted.
            val = helper.GetStringFromBuffer(buff, required_buff_size);

            return CALLALIO_ERROR.CALLALIO_OK;
        }

        /**
         * <summary> Sets the 'IP notify subject'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'IP notify subject'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetSmtpIpNotifySubject(Int32 Handle,
            String val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetSmtpIpNotifySubject(Handle, val));
        }

        /**
         * <summary> Gets the 'IP notify message'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'IP notify message'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetSmtpIpNotifyMessage(Int32 Handle,
            ref String val)
        {
            // The notify message is read into MAX_BUF_LARGE instead of MAX_BUF_SMALL, so it can
            // hold longer text than the other string getters.
            val = "";
            Byte[] buff = new Byte[MAX_BUF_LARGE];
            Int32 required_buff_size = 0;

            // buff.Length here is the large buffer size, telling the native side how much room it
            // has.
            CALLALIO_ERROR result = (CALLALIO_ERROR) helper.MapErrCode(
            Proxy.sncwGetSmtpIpNotifyMessage(Handle, buff, buff.Length, out required_buff_size));
            if (result != CALLALIO_ERROR.CALLALIO_OK)
            {
                return result;
            }

            // BufferÅÀUsing the information of the required_buff_size which
            // returned by  sncwGetSmtpIpNotifyMessage at first, somstring is converted.
            val = helper.GetStringFromBuffer(buff, required_buff_size);

            return CALLALIO_ERROR.CALLALIO_OK;
        }

        /**
         * <summary> Sets the 'IP notify message'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'IP notify message'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetSmtpIpNotifyMessage(Int32 Handle,
            String val)
        {
            // The message is passed as is. Its length is checked only by the native side, if at
            // all.
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetSmtpIpNotifyMessage(Handle, val));
        }

        #endregion

        //
        // HttpIPnotify
        //
        #region HttpIPnotigy

        /**
         * <summary> Gets the operation state of 'HTTP/IP notify server'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The operation state of 'HTTP/IP notify server'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetHttpIpNotifyService(Int32 Handle,
            ref Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwGetHttpIpNotifyService(Handle, out val));
        }

        /**
         * <summary> Sets the operation state of 'HTTP/IP notify server'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The operation state of 'HTTP/IP notify server'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR SetHttpIpNotifyService(Int32 Handle,
            Boolean val)
        {
            return (CALLALIO_ERROR)helper.MapErrCode(Proxy.sncwSetHttpIpNotifyService(Handle, val));
        }

        /**
         * <summary> Gets the 'HTTP/IP notify URL'. </summary>
         *
         *
         * <param name="Handle">The handle of the control connection.</param>
         * <param name="val">The 'HTTP/IP notify URL'.</param>
         *
         * <return>It returns CALLALIO_ERROR.CALLALIO_OK if successful or returns corresponding error code otherwise.</return>   
         */
        public static CALLALIO_ERROR GetHttpIpNotifyUrl(Int32 Handle,
            ref String val)
        {
            // val is cleared first, and the URL is read into the small buffer.
            val = "";
            Byte[] buff = new Byte[MAX_BUF_SMALL];
            Int32 required_buff_size = 0;

            // required_buff_size reports the URL's byte length within buff, and that length is
            // used for the conversion below.
            CALLALIO_ERROR result = (CALLALIO_ERROR)helper.MapErrCode(
            Proxy.sncwGetHttpIpNotifyUrl(Handle, buff, buff.Length, out required_buff_size));
            if (result != CALLALIO_ERROR.CALLALIO_OK)
            {
                return result;
            }

            // BufferÅÀUsing the information of the required_buff_size which
            // returned by  sncwGetHttpIpNotifyUrl at first, somstring is converted.
            val = helper.GetStringFromBuffer(buff, required_buff_size);

            return CALLALIO_ERROR.CALLALIO_OK;
        }
        #endregion

    }
}
