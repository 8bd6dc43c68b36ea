using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.CGIWrapper
{
    public partial class CGIWrapper
    {
        #region Methods of Wireless Parameters

        // [Wireless Parameters]
        // SetWirelessFunction
        /// <summary>
        /// Wireless: Sets a role of Wireless NET comes into effect.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">The wireless function enabled / disabled</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetWirelessFunction(int Handle, bool val) { return helper.MapErrCode(Proxy.sncwSetWirelessFunction(Handle, val)); }
        
        /// <summary>
        /// Wireless: Returns a set value of SSID. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">SSID string [32 chars]</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetWirelessSsid(int Handle, ref string val)
        {
            CALLALIO_ERROR res;

            // val is cleared before the call, so a failed read hands back an empty string rather
            // than the caller's old value.
            val = "";
            // The SSID is read into a fixed MAX_BUF_SMALL byte buffer whose size is passed along,
            // so the native side knows how much room it has.
            byte[] ssid = new byte[MAX_BUF_SMALL];
            int len = 0;
            // len receives how many bytes of the buffer hold the SSID text.
            res = helper.MapErrCode(Proxy.sncwGetWirelessSsid(Handle, ssid, ssid.Length, ref len));
            if (res != CALLALIO_ERROR.CALLALIO_NO_ERROR)
            {
                return res;
            }

            // Only the first len bytes are turned into text; the rest of the buffer is ignored.
            val = helper.GetStringFromBuffer(ssid, len);
            return CALLALIO_ERROR.CALLALIO_NO_ERROR;
        }
        
        /// <summary>
        /// Wireless: Change the value of SSID. 
        /// SSID is updated for the next connection. 
        /// Communication is stopped during setting value.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">SSID string [32 chars]</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetWirelessSsid(int Handle, string val) { return helper.MapErrCode(Proxy.sncwSetWirelessSsid(Handle, val)); }
        
        /// <summary>
        /// Wireless: Returns options of network type.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] OPT_WIRELESS_NETWORK_TYPE</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsWirelessNetworkType(int Handle, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwOptionsWirelessNetworkType(Handle, ref val)); }
       
        /// <summary>
        /// Wireless: Returns a setting type of network. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] Network type</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetWirelessNetworkType(int Handle, ref WIRELESS_NETWORK_TYPE val) { return helper.MapErrCode(Proxy.sncwGetWirelessNetworkType(Handle, ref val)); }

        /// <summary>
        /// Wireless: Change the network type. 
        /// Network Type is updated for the next connection. 
        /// Communication is stopped during setting value.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">Type of Wireless Network Mode</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetWirelessNetworkType(int Handle, WIRELESS_NETWORK_TYPE val) { return helper.MapErrCode(Proxy.sncwSetWirelessNetworkType(Handle, val)); }

        /// <summary>
        /// Wireless: Returns options of authentication mode. 
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] OPT_WIRELESS_AUTHENTICATION_MODE</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsWirelessAuthenticationMode(int Handle, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwOptionsWirelessAuthenticationMode(Handle, ref val)); }
        
        /// <summary>
        /// Wireless: Returns a setting value of authentication mode. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] Authentication Mode</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetWirelessAuthenticationMode(int Handle, ref WIRELESS_AUTHENTICATION_MODE val) { return helper.MapErrCode(Proxy.sncwGetWirelessAuthenticationMode(Handle, ref val)); }

        /// <summary>
        /// Wireless: Change the value of authentication mode. 
        /// Authentication Mode is updated for the next connection. 
        /// Communication is stopped during setting value.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">Type of Authentication Mode</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetWirelessAuthenticationMode(int Handle, WIRELESS_AUTHENTICATION_MODE val) { return helper.MapErrCode(Proxy.sncwSetWirelessAuthenticationMode(Handle, val)); }

        /// <summary>
        /// Wireless: Returns options of channel. 
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] OPT_WIRELESS_CHANNEL</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsWirelessChannel(int Handle, ref RangeUint val) { return helper.MapErrCode(Proxy.sncwOptionsWirelessChannel(Handle, ref val)); }
        
        /// <summary>
        /// Wireless: Returns a setting value of communication channel. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">Wireless Communication Channel</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetWirelessChannel(int Handle, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwGetWirelessChannel(Handle, ref val)); }
        
        /// <summary>
        /// Wireless: Change the value of communication channel. 
        /// Communication Channel is updated for the next connection. 
        /// Communication is stopped during setting value.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">Communication channel</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetWirelessChannel(int Handle, UInt32 val) { return helper.MapErrCode(Proxy.sncwSetWirelessChannel(Handle, val)); }

        /// <summary>
        /// Wireless: Returns a list of available channel. The list of channel depends on each region information. 
        /// (If available channel is changed, this list may be changed.)
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">List of available channel</param>
        /// <returns>error code</returns> 
        public static CALLALIO_ERROR GetWirelessChannelEnableList(int Handle, ref List<UInt32> val)
        {
            CALLALIO_ERROR res;

            int num = 0;
            UIntPtr dst = UIntPtr.Zero;
            // On success the native call fills dst with the start of a uint array and num with how
            // many entries it holds.
            res = helper.MapErrCode(Proxy.sncwGetWirelessChannelEnableList(Handle, ref dst, ref num));
            if (res != CALLALIO_ERROR.CALLALIO_NO_ERROR)
            {
                // On failure nothing was handed out, so there is nothing to release, and val keeps
                // whatever the caller passed in.
                return res;
            }

            List<UInt32> list = new List<UInt32>();
            // With a count of zero the loop does not run and the caller gets an empty list; the
            // release call still follows.
            for (int i = 0; i < num; i++)
            {
                // Each element sits one uint past the previous one, so element i is read at the
                // start address plus i times four bytes; for example, element 3 is read 12 bytes
                // past the start.
                IntPtr t = IntPtr.Size == 8 ? new IntPtr((long)(ulong)dst) : new IntPtr((int)(uint)dst);
                list.Add((uint)Marshal.ReadInt32(t, i * Marshal.SizeOf(typeof(uint))));
            }
            // The list memory was handed out by the native side, so it goes back through its
            // matching release call only after every element has been copied into the managed
            // list; reading the elements after this call would touch released memory.
            Proxy.sncwReleaseWirelessChannelEnableList(Handle, ref dst);

            // val is only replaced after a complete, successful read, so the caller never sees a
            // partial list.
            val = list;
            return CALLALIO_ERROR.CALLALIO_NO_ERROR;
        }

        /// <summary>
        /// Wireless: Returns option of WEP Key ID
        /// For infrastructure, if there is only one WEP key in camera, this data shows min and max. 
        /// If there is more than one WEP key, newly registered WEP key is shown.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] OPT_WIRELESS_WEP_KEY_IN_USE</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsWirelessWepKeyInUse(int Handle, ref RangeUint val) { return helper.MapErrCode(Proxy.sncwOptionsWirelessWepKeyInUse(Handle, ref val)); }
        
        /// <summary>
        /// Wireless: Returns a currently used WEP key ID. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">WEP Key ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetWirelessWepKeyInUse(int Handle, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwGetWirelessWepKeyInUse(Handle, ref val)); }

        /// <summary>
        /// Wireless: Select WEP Key ID to use. 
        /// WEP Key ID is updated for the next connection. 
        /// Communication is stopped during setting value.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">WEP Key ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetWirelessWepKeyInUse(int Handle, UInt32 val) { return helper.MapErrCode(Proxy.sncwSetWirelessWepKeyInUse(Handle, val)); }

        /// <summary>
        /// Wireless: Returns a WEP setting value. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">WEP on / off</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetWirelessWep(int Handle, ref bool val) { return helper.MapErrCode(Proxy.sncwGetWirelessWep(Handle, ref val)); }
        
        /// <summary>
        /// Wireless: Change the WEP setting value. 
        /// WEP value is updated for the next connection. 
        /// Communication is stopped during setting value.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">WEP on / off</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetWirelessWep(int Handle, bool val) { return helper.MapErrCode(Proxy.sncwSetWirelessWep(Handle, val)); }

        /// <summary>
        /// Wireless: Returns the range of WEP key ID. 
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] RangeUint32</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR IdRangeWirelessWepKey(int Handle, ref RangeUint val) { return helper.MapErrCode(Proxy.sncwIdRangeWirelessWepKey(Handle, ref val)); }
        
        /// <summary>
        /// Wireless: Returns WEP key value in the specified ID. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">WEP key ID [1-4]</param>
        /// <param name="val">WEP key [26 or 10 chars]</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetWirelessWepKey(int Handle, uint id, ref string val)
        {
            CALLALIO_ERROR res;

            // val starts as an empty string, so a caller that ignores the error code gets an empty
            // key rather than a stale one.
            val = "";
            byte[] key = new byte[MAX_BUF_SMALL];
            int len = 0;
            // The key ID selects which stored WEP key is read; len reports how many bytes were
            // written.
            res = helper.MapErrCode(Proxy.sncwGetWirelessWepKey(Handle, id, key, key.Length, ref len));
            if (res != CALLALIO_ERROR.CALLALIO_NO_ERROR)
            {
                return res;
            }

            // The key text is taken from the first len bytes only.
            val = helper.GetStringFromBuffer(key, len);
            return CALLALIO_ERROR.CALLALIO_NO_ERROR;
        }
       
        /// <summary>
        /// Wireless: Change WEP Key value. 
        /// WEP Key is updated for the next connection.
        /// Communication is stopped during setting value.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">WEP key ID [1-4]</param>
        /// <param name="val">WEP key [26 or 10 chars]</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetWirelessWepKey(int Handle, uint id, string val) { return helper.MapErrCode(Proxy.sncwSetWirelessWepKey(Handle, id, val)); }
        #endregion

        #region Methods of IP Address Filtering Parameters

        // [IP Address Filtering Parameters]
        // GetViewerAuthenticationMode
        /// <summary>
        /// Viewer Authentication: Returns set value of viewer authentication. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">viewer authentication mode</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetViewerAuthenticationMode(int Handle, ref Boolean val) { return helper.MapErrCode(Proxy.sncwGetViewerAuthenticationMode(Handle, ref val)); }
        
        // SetViewerAuthenticationMode
        /// <summary>
        /// Viewer Authentication: Change the setting of viewer authentication.
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">viewer authentication mode</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetViewerAuthenticationMode(int Handle, Boolean val) { return helper.MapErrCode(Proxy.sncwSetViewerAuthenticationMode(Handle, val)); }
        
        /// <summary>
        /// IP Address Filtering: Returns IP Address Filtering mode setting.
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">the management function enabled / disabled</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetIpLimitFunction(int Handle, ref Boolean val) { return helper.MapErrCode(Proxy.sncwGetIpLimitFunction(Handle, ref val)); }

        /// <summary>
        /// IP Address Filtering: Change the IP Address Filtering mode setting. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">the management function enabled / disabled</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetIpLimitFunction(int Handle, Boolean val) { return helper.MapErrCode(Proxy.sncwSetIpLimitFunction(Handle, val)); }
        
        /// <summary>
        /// IP Address Filtering: Returns options of the default request accept / refused.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] OPT_IP_LIMIT_POLICY</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsIpLimitDefaultPolicy(int Handle, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwOptionsIpLimitDefaultPolicy(Handle, ref val)); }

        /// <summary>
        /// IP Address Filtering: Returns default request accept / refused as setting value. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">the default request accept / refused</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetIpLimitDefaultPolicy(int Handle, ref IP_LIMIT_POLICY val) { return helper.MapErrCode(Proxy.sncwGetIpLimitDefaultPolicy(Handle, ref val)); }
        
        /// <summary>
        /// IP Address Filtering: Change the setting of default request accept / refused. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">the default request accept / refused</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetIpLimitDefaultPolicy(int Handle, IP_LIMIT_POLICY val) { return helper.MapErrCode(Proxy.sncwSetIpLimitDefaultPolicy(Handle, val)); }
        
        /// <summary>
        /// IP Address Filtering: Returns ID range of the IP Limit.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] RangeUint32</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR IdRangeIpLimit(int Handle, ref RangeUint val) { return helper.MapErrCode(Proxy.sncwIdRangeIpLimit(Handle, ref val)); }

        /// <summary>
        /// IP Address Filtering: Returns set value of IP Limit setting of specified ID. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">a setting of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetIpLimit(int Handle, uint id, ref IpLimitType val) { return helper.MapErrCode(Proxy.sncwGetIpLimit(Handle, id, ref val)); }

        /// <summary>
        /// IP Address Filtering: Change the IP Limit setting of specified ID. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">ID [1-10] to be registered</param>
        /// <param name="val">Request Policy / request destination IP address</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetIpLimit(int Handle, uint id, IpLimitType val) { return helper.MapErrCode(Proxy.sncwSetIpLimit(Handle, id, ref val)); }
        #endregion

        #region Methods of Preset Position Parameters

        // [Preset Position Parameters]
        // IdRangePresetPosition
        /// <summary>
        /// PTZ Preset: Returns ID range of Preset position.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] RangeUint32</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR IdRangePresetPosition(int Handle, ref RangeUint val) { return helper.MapErrCode(Proxy.sncwIdRangePresetPosition(Handle, ref val)); }
        
        /// <summary>
        /// PTZ Preset: Moves the camera to preset position of specified ID.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="speed">move speed setting</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetPresetPositionMove(int Handle, uint id, uint speed) { return helper.MapErrCode(Proxy.sncwSetPresetPositionMove(Handle, id, speed)); }

        /// <summary>
        /// PTZ Preset: Register the current position with the ID. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">ID [1-24] to be registered</param>
        /// <param name="val">name of the preset position</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetPresetPositionSetCurrent(int Handle, uint id, string val) { return helper.MapErrCode(Proxy.sncwSetPresetPositionSetCurrent(Handle, id, val)); }
        
        /// <summary>
        /// PTZ Preset: Delete the registration of the specified ID. 
        /// (Delete the setting of the camera corresponding to the specified ID. 
        /// It also deletes Preset Tour sequence setting corresponding to the ID.) 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">list of ID clear</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetPresetPositionClear(int Handle, List<uint> val) 
        {
            // The native call takes a plain array with an explicit count, so the list is copied
            // into one first; an empty list sends a count of zero, and a null list throws before
            // anything is sent.
            UInt32[] list = val.ToArray();
            // The count passed is the array length, so every ID in the list, duplicates included,
            // is sent in a single call.
            return helper.MapErrCode(Proxy.sncwSetPresetPositionClear(Handle, list, list.Length));
        }

        /// <summary>
        /// PTZ Preset: Returns the position registration setting. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">position registration information</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetPresetPositionList(int Handle, ref List<PresetPositionName> val)
        {
            CALLALIO_ERROR res;

            int num = 0;
            IntPtr dst = IntPtr.Zero;
            // On success dst points at num consecutive PresetPositionName records owned by the
            // native side.
            res = helper.MapErrCode(Proxy.sncwGetPresetPositionList(Handle, ref dst, ref num));
            if (res != CALLALIO_ERROR.CALLALIO_NO_ERROR)
            {
                // On failure val is left untouched and no release is needed, because no list was
                // handed out.
                return res;
            }

            List<PresetPositionName> list = new List<PresetPositionName>();
            for (int i = 0; i < num; i++)
            {
                // Each record is one marshalled PresetPositionName wide, so record i starts at the
                // list start plus i times that size; with a 40-byte record, record 2 would start
                // 80 bytes in.
                IntPtr t = (IntPtr)((int)dst + i * Marshal.SizeOf(typeof(PresetPositionName)));
                // PtrToStructure copies the native record into a new managed value, so the list
                // does not point into native memory once it is released below.
                list.Add((PresetPositionName)Marshal.PtrToStructure(t, typeof(PresetPositionName)));
            }
            // The preset list must be given back through its own release call after the copy loop;
            // the elements were copied, not referenced, so they stay valid afterwards.
            Proxy.sncwReleasePresetPositionList(Handle, ref dst);

            val = list;
            return CALLALIO_ERROR.CALLALIO_NO_ERROR;
        }
        
        /// <summary>
        /// PTZ Preset: Register the position with the ID. 
        /// If information of position that isn't registered is specified, occurs error. 
        /// (If there is no preset position information in the list, this operation is no effect. 
        /// If same ID exist, set new position information.)
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">position registered information</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetPresetPositionList(int Handle, List<PresetPositionName> val) 
        {
            // The records are copied into an array so they can be marshalled as a contiguous block
            // with an explicit count; a null list throws here before any call is made.
            PresetPositionName[] list = val.ToArray();
            return helper.MapErrCode(Proxy.sncwSetPresetPositionList(Handle, list, list.Length));
        }

        /// <summary>
        /// PTZ Preset: Returns the operation setting when moving the camera to preset position. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">operational setting when moving the camera to preset position</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetPresetPositionMoveOnSensor(int Handle, uint id, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwGetPresetPositionMoveOnSensor(Handle, id, ref val)); }

        /// <summary>
        /// PTZ Preset: Change the operation setting when moving the camera to preset position. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">operational setting when moving the camera to preset position</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetPresetPositionMoveOnSensor(int Handle, uint id, UInt32 val) { return helper.MapErrCode(Proxy.sncwSetPresetPositionMoveOnSensor(Handle, id, val)); }
        #endregion

        #region Methods of Home Position Parameters

        // [Home Position Parameters]
        // OptionsHomePosition
        /// <summary>
        /// Home Position: Returns a list of available operations for home position.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] </param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsHomePosition(int Handle, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwOptionsHomePosition(Handle, ref val)); }
        
        /// <summary>
        /// Home Position: Set command to change home position/go to home position/reset pan setting
        /// Command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">operation type of the home position</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetHomePosition(int Handle, HOME_POSITION_OPERATION_TYPE val) { return helper.MapErrCode(Proxy.sncwSetHomePosition(Handle, val)); }

        /// <summary>
        /// Home Position: Returns the home position of the current settings. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="pan_position">pan position</param>
        /// <param name="tilt_position">tilt position</param>
        /// <param name="zoom_position">zoom position</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetHomePositionProperty(int Handle, ref double pan_position, ref double tilt_position, ref double zoom_position) { return helper.MapErrCode(Proxy.sncwGetHomePositionProperty(Handle, ref pan_position, ref tilt_position, ref zoom_position)); }
        #endregion

        #region Methods of Preset Tour Parameters

        // [Preset Tour Parameters]
        // Tour Settings
        /// <summary>
        /// Preset Tour: Returns a current setting of Patrol Tour operation. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">Status of the Preset Tour</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetTourFunction(int Handle, ref Boolean val) { return helper.MapErrCode(Proxy.sncwGetTourFunction(Handle, ref val)); }
        
        /// <summary>
        /// Preset Tour: Setting to change preset tour Activation/Deactivation.
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">operation of the Preset Tour</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetTourFunction(int Handle, Boolean val) { return helper.MapErrCode(Proxy.sncwSetTourFunction(Handle, val)); }

        /// <summary>
        /// Preset Tour: Returns ID range of Tour Setting.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] RangeUint32</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR IdRangeTour(int Handle, ref RangeUint val) { return helper.MapErrCode(Proxy.sncwIdRangeTour(Handle, ref val)); }

        /// <summary>
        /// Preset Tour: Returns a current setting of Tour operation. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">settings of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetTourStatus(int Handle, uint id, ref Boolean val) { return helper.MapErrCode(Proxy.sncwGetTourStatus(Handle, id, ref val)); }

        /// <summary>
        /// Preset Tour: Setting to change Activation/Deactivation of tour.
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">settings of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetTourStatus(int Handle, uint id, Boolean val) { return helper.MapErrCode(Proxy.sncwSetTourStatus(Handle, id, val)); }

        /// <summary>
        /// Preset Tour: Returns a current setting of the Tour Sequence. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">settings of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetTourSequenceList(int Handle, uint id, ref List<UInt32> val)
        {
            CALLALIO_ERROR res;

            int num = 0;
            IntPtr dst = IntPtr.Zero;
            // The tour ID picks which sequence is read, and dst with num describe that tour's
            // native array of preset IDs.
            res = helper.MapErrCode(Proxy.sncwGetTourSequenceList(Handle, id, ref dst, ref num));
            if (res != CALLALIO_ERROR.CALLALIO_NO_ERROR)
            {
                // No buffer exists on failure, so the method returns without a release call and
                // leaves val unchanged.
                return res;
            }

            List<UInt32> list = new List<UInt32>();
            for (int i = 0; i < num; i++)
            {
                // Entries are consecutive UInt32 values, so entry i lies i times four bytes past
                // the start; a sequence of five presets covers 20 bytes.
                IntPtr t = (IntPtr)((int)dst + i * Marshal.SizeOf(typeof(UInt32)));
                list.Add((uint)Marshal.ReadInt32(t));
            }
            // The sequence buffer belongs to the native side and is released through its matching
            // call once every entry has been copied out.
            Proxy.sncwReleaseTourSequenceList(Handle, ref dst);

            val = list;
            return CALLALIO_ERROR.CALLALIO_NO_ERROR;
        }
        
        /// <summary>
        /// Preset Tour: Setting to change the Tour Sequence. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">settings of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetTourSequenceList(int Handle, uint id, List<UInt32> val) 
        {
            // The sequence is sent in list order as an array with its length, so the order of the
            // list is the order given to the camera.
            UInt32[] list = val.ToArray();
            return helper.MapErrCode(Proxy.sncwSetTourSequenceList(Handle, id, list, list.Length));
        }
        
        /// <summary>
        /// Preset Tour: Returns options of available setting for Tour Stay time.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">[out] OPT_PRESET_TOUR_STAY_TIME</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsTourStayTime(int Handle, uint id, ref RangeUint val) { return helper.MapErrCode(Proxy.sncwOptionsTourStayTime(Handle, id, ref val)); }
        
        /// <summary>
        /// Preset Tour: Returns a current setting of the Tour Stay time. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">settings of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetTourStayTime(int Handle, uint id, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwGetTourStayTime(Handle, id, ref val)); }
        
        /// <summary>
        /// Preset Tour: Setting to change the Tour Stay Time. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">settings of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetTourStayTime(int Handle, uint id, UInt32 val) { return helper.MapErrCode(Proxy.sncwSetTourStayTime(Handle, id, val)); }
        
        /// <summary>
        /// Preset Tour: Returns options of available setting for Tour Period setting.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">[out] OPT_PRESET_TOUR_PERIOD_MODE</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsTourPeriodMode(int Handle, uint id, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwOptionsTourPeriodMode(Handle, id, ref val)); }
        
        /// <summary>
        /// Preset Tour: Returns a current setting of the Tour Period mode.
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">Current value of the Tour operation period</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetTourPeriodMode(int Handle, uint id, ref PERIOD_MODE val) { return helper.MapErrCode(Proxy.sncwGetTourPeriodMode(Handle, id, ref val)); }
        
        /// <summary>
        /// Preset Tour: Setting to change the Tour Execution Period Mode.
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">settings of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetTourPeriodMode(int Handle, uint id, PERIOD_MODE val) { return helper.MapErrCode(Proxy.sncwSetTourPeriodMode(Handle, id, val)); }
        
        /// <summary>
        /// Preset Tour: Returns a current setting of the Tour Period weekly schedule. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">settings of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetTourPeriodWeeklySchedule(int Handle, uint id, ref WeeklyScheduleType val) { return helper.MapErrCode(Proxy.sncwGetTourPeriodWeeklySchedule(Handle, id, ref val)); }
        
        /// <summary>
        /// Preset Tour: Setting to change the Tour Execution Period Weekly Schedule. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">settings of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetTourPeriodWeeklySchedule(int Handle, uint id, WeeklyScheduleType val) { return helper.MapErrCode(Proxy.sncwSetTourPeriodWeeklySchedule(Handle, id, ref val)); }
        
        /// <summary>
        /// Preset Tour: Returns options of available setting for Tour Speed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">[out] OPT_PRESET_TOUR_SPEED</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsTourSpeed(int Handle, uint id, ref RangeUint val) { return helper.MapErrCode(Proxy.sncwOptionsTourSpeed(Handle, id, ref val)); }
        
        /// <summary>
        /// Preset Tour: Returns a current setting of the Tour Speed. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">settings of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetTourSpeed(int Handle, uint id, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwGetTourSpeed(Handle, id, ref val)); }
        
        /// <summary>
        /// Preset Tour: Setting to change the Tour Speed. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">settings of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetTourSpeed(int Handle, uint id, UInt32 val) { return helper.MapErrCode(Proxy.sncwSetTourSpeed(Handle, id, val)); }
        
        /// <summary>
        /// Preset Tour: Returns a current setting of Resume operation/return timeout. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">settings of the specified ID</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetTourResumeMode(int Handle, ref Boolean val) { return helper.MapErrCode(Proxy.sncwGetTourResumeMode(Handle, ref val)); }
        
        /// <summary>
        /// Preset Tour: Setting to change Tour Resume operation.
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">current value of the Tour operation</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetTourResumeMode(int Handle, Boolean val) { return helper.MapErrCode(Proxy.sncwSetTourResumeMode(Handle, val)); }
        
        /// <summary>
        /// Preset Tour: Returns options of available setting for Tour Resume Time.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] OPT_PRESET_TOUR_RESUME_TIME</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsTourResumeTime(int Handle, ref RangeUint val) { return helper.MapErrCode(Proxy.sncwOptionsTourResumeTime(Handle, ref val)); }
        
        /// <summary>
        /// Preset Tour: Returns a current Resume Time parameter. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">Resume Time</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetTourResumeTime(int Handle, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwGetTourResumeTime(Handle, ref val)); }

        /// <summary>
        /// Preset Tour: Setting to change the Tour Resume Time. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">Resume Time</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetTourResumeTime(int Handle, UInt32 val) { return helper.MapErrCode(Proxy.sncwSetTourResumeTime(Handle, val)); }
        #endregion

        #region Methods of Schedule Parameters

        // [Schedule Parameters]
        // FTP Client
        /// <summary>
        /// Schedule: Returns a current setting of FTP client function on / off. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">the FTP client function enabled / disabled</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetFtpClientFunction(int Handle, ref Boolean val) { return helper.MapErrCode(Proxy.sncwGetFtpClientFunction(Handle, ref val)); }
        
        /// <summary>
        /// Schedule: Setting to change ftp client on / off.
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">the FTP client function enabled / disabled</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetFtpClientFunction(int Handle, Boolean val) { return helper.MapErrCode(Proxy.sncwSetFtpClientFunction(Handle, val)); }

        /// <summary>
        /// Schedule: Returns the server name or IP address for ftp client function. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">server name or IP Address," validity of input is not supported. Upper 128 characters"</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetFtpClientServerName(int Handle, ref string val) 
        {
            CALLALIO_ERROR res;

            // Cleared first so a failed call yields an empty server name.
            val = "";
            // Server names use the larger MAX_BUF_MIDDLE buffer, unlike the user name and password
            // below, which use MAX_BUF_SMALL.
            byte[] name = new byte[MAX_BUF_MIDDLE];
            int len = 0;
            res = helper.MapErrCode(Proxy.sncwGetFtpClientServerName(Handle, name, name.Length, ref len));
            if (res != CALLALIO_ERROR.CALLALIO_NO_ERROR)
            {
                return res;
            }

            // Only the len bytes filled by the native side become the returned name.
            val = helper.GetStringFromBuffer(name, len);
            return CALLALIO_ERROR.CALLALIO_NO_ERROR;
        }

        /// <summary>
        /// Schedule: Change the setting of server name or IP address for ftp client function. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">server name or IP Address," validity of input is not supported. Upper 128 characters"</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetFtpClientServerName(int Handle, string val) { return helper.MapErrCode(Proxy.sncwSetFtpClientServerName(Handle, val)); }

        /// <summary>
        /// Schedule: Returns setting of username for FTP client. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">user name, upper 32 characters</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetFtpClientUserName(int Handle, ref string val) 
        {
            CALLALIO_ERROR res;

            // Cleared first so a failed call yields an empty user name.
            val = "";
            byte[] name = new byte[MAX_BUF_SMALL];
            int len = 0;
            // The buffer length is passed so the native side can bound what it writes.
            res = helper.MapErrCode(Proxy.sncwGetFtpClientUserName(Handle, name, name.Length, ref len));
            if (res != CALLALIO_ERROR.CALLALIO_NO_ERROR)
            {
                return res;
            }

            // The returned text is limited to the len bytes that were written.
            val = helper.GetStringFromBuffer(name, len);
            return CALLALIO_ERROR.CALLALIO_NO_ERROR;
        }
        
        /// <summary>
        /// Schedule: Change the setting of username for FTP client. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">user name, upper 32 characters</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetFtpClientUserName(int Handle, string val) 
        {
            // The user name is passed straight through; any length limit is left to the native
            // side and the camera.
            return helper.MapErrCode(Proxy.sncwSetFtpClientUserName(Handle, val)); 
        }
        
        /// <summary>
        /// Schedule: Returns the setting of the password. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">user password, upper 32 characters</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetFtpClientPassword(int Handle, ref string val) 
        {
            CALLALIO_ERROR res;

            // Cleared first so a failed call never returns an earlier password string.
            val = "";
            byte[] passwd = new byte[MAX_BUF_SMALL];
            int len = 0;
            // The password is read into a MAX_BUF_SMALL buffer, and len gives the number of bytes
            // used.
            res = helper.MapErrCode(Proxy.sncwGetFtpClientPassword(Handle, passwd, passwd.Length, ref len));
            if (res != CALLALIO_ERROR.CALLALIO_NO_ERROR)
            {
                return res;
            }

            // Only the len bytes of password text are turned into the string.
            val = helper.GetStringFromBuffer(passwd, len);
            return CALLALIO_ERROR.CALLALIO_NO_ERROR;
        }

        /// <summary>
        /// Schedule: Change the setting of the password. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">user password, upper 32 characters</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetFtpClientPassword(int Handle, string val) { return helper.MapErrCode(Proxy.sncwSetFtpClientPassword(Handle, val)); }

        /// <summary>
        /// Schedule: Returns the setting of passive mode at ftp protocol. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">the passive mode enabled / disabled</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetFtpClientPassiveMode(int Handle, ref Boolean val) { return helper.MapErrCode(Proxy.sncwGetFtpClientPassiveMode(Handle, ref val)); }

        /// <summary>
        /// Schedule: Change the passive mode at ftp protocol. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">the passive mode enabled / disabled</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetFtpClientPassiveMode(int Handle, Boolean val) { return helper.MapErrCode(Proxy.sncwSetFtpClientPassiveMode(Handle, val)); }

        /// <summary>
        /// Schedule: Returns options of how to process if the file name is identical in the destination.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] OPT_FTP_CLIENT_FILE_EXIST_RULE</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsFtpClientFileExistRule(int Handle, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwOptionsFtpClientFileExistRule(Handle, ref val)); }

        /// <summary>
        /// Schedule: Returns a setting value for how to process if the file name is identical in destination. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">how to process if the file name is identical in destination</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetFtpClientFileExistRule(int Handle, ref FTP_CLIENT_FILE_EXIST_RULE val) { return helper.MapErrCode(Proxy.sncwGetFtpClientFileExistRule(Handle, ref val)); }

        /// <summary>
        /// Schedule: Change the setting of how to process if the file name is the same in destination. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">how to process if the file name is identical in destination</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetFtpClientFileExistRule(int Handle, FTP_CLIENT_FILE_EXIST_RULE val) { return helper.MapErrCode(Proxy.sncwSetFtpClientFileExistRule(Handle, val)); }
        
        /// <summary>
        /// Schedule: Returns the settings of available function for each type. 
        /// The supported value of each command depends on the types described below.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="val">[out] 0:FTP Client, 1:HTTP Client, 2:Network Disk</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SupportTypesOutputType(int Handle, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwSupportTypesOutputType(Handle, ref val)); }

        /// <summary>
        /// Schedule: Returns a current setting of the specified function's on / off.
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">the specified function enabled / disabled</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetAlarmFunction(int Handle, OUTPUT_TYPE type, ref Boolean val) { return helper.MapErrCode(Proxy.sncwGetAlarmFunction(Handle, type, ref val)); }

        /// <summary>
        /// Schedule: Setting to change on / off of specified function. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">the specified function enabled / disabled</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetAlarmFunction(int Handle, OUTPUT_TYPE type, Boolean val) { return helper.MapErrCode(Proxy.sncwSetAlarmFunction(Handle, type, val)); }
        
        /// <summary>
        /// Schedule: Returns the set value of the destination directory name. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">destination directory name, upper 128 characters</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetAlarmRemotePath(int Handle, OUTPUT_TYPE type, ref string val) 
        {
            CALLALIO_ERROR res;

            // Cleared first so a failed call yields an empty path.
            val = "";
            // Remote paths use the larger MAX_BUF_MIDDLE buffer.
            byte[] path = new byte[MAX_BUF_MIDDLE];
            int len = 0;
            // The output type chooses which destination's path is read.
            res = helper.MapErrCode(Proxy.sncwGetAlarmRemotePath(Handle, type, path, path.Length, ref len));
            if (res != CALLALIO_ERROR.CALLALIO_NO_ERROR)
            {
                return res;
            }

            // The path text is built from the first len bytes only.
            val = helper.GetStringFromBuffer(path, len);
            return CALLALIO_ERROR.CALLALIO_NO_ERROR;
        }

        /// <summary>
        /// Schedule: Change the setting of the destination directory name. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">destination directory name, upper 128 characters</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetAlarmRemotePath(int Handle, OUTPUT_TYPE type, string val) { return helper.MapErrCode(Proxy.sncwSetAlarmRemotePath(Handle, type, val)); }

        /// <summary>
        /// Schedule: Returns a setting value of an assigned name. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">an assigned name, upper 32 characters</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetAlarmAssignedName(int Handle, OUTPUT_TYPE type, ref string val) 
        {
            CALLALIO_ERROR res;

            // Cleared first so a failed call yields an empty name.
            val = "";
            byte[] name = new byte[MAX_BUF_SMALL];
            int len = 0;
            // The output type chooses whose assigned name is read into the small buffer.
            res = helper.MapErrCode(Proxy.sncwGetAlarmAssignedName(Handle, type, name, name.Length, ref len));
            if (res != CALLALIO_ERROR.CALLALIO_NO_ERROR)
            {
                return res;
            }

            // The name is taken from the first len bytes of the buffer.
            val = helper.GetStringFromBuffer(name, len);
            return CALLALIO_ERROR.CALLALIO_NO_ERROR;
        }

        /// <summary>
        /// Schedule: Change the setting of an assigned name.  
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">an assigned name, upper 32 characters</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetAlarmAssignedName(int Handle, OUTPUT_TYPE type, string val) { return helper.MapErrCode(Proxy.sncwSetAlarmAssignedName(Handle, type, val)); }
        
        /// <summary>
        /// Schedule: Returns options of suffix mode. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">[out] OPT_OUTPUT_SUFFIX_MODE</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsAlarmSuffixMode(int Handle, OUTPUT_TYPE type, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwOptionsAlarmSuffixMode(Handle, type, ref val)); }

        /// <summary>
        /// Schedule: Returns a setting value of the suffix mode. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">suffix mode</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetAlarmSuffixMode(int Handle, OUTPUT_TYPE type, ref OUTPUT_SUFFIX_MODE val) { return helper.MapErrCode(Proxy.sncwGetAlarmSuffixMode(Handle, type, ref val)); }

        /// <summary>
        /// Schedule: Change the setting of the suffix mode. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">suffix mode</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetAlarmSuffixMode(int Handle, OUTPUT_TYPE type, OUTPUT_SUFFIX_MODE val) { return helper.MapErrCode(Proxy.sncwSetAlarmSuffixMode(Handle, type, val)); }
        
        /// <summary>
        /// Schedule: Returns a specified event for file transfer. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">a specified event for file transfer</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetAlarmOnSensor(int Handle, OUTPUT_TYPE type, uint id, ref Boolean val) { return helper.MapErrCode(Proxy.sncwGetAlarmOnSensor(Handle, type, id, ref val)); }

        /// <summary>
        /// Schedule: Change the setting of specified event for file transfer. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="id">a specified ID</param>
        /// <param name="val">a specified event for file transfer</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetAlarmOnSensor(int Handle, OUTPUT_TYPE type, uint id, Boolean val) { return helper.MapErrCode(Proxy.sncwSetAlarmOnSensor(Handle, type, id, val)); }
        
        /// <summary>
        /// Schedule: Returns the setting value of temporary storge function. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">the temporary storge function enabled / disabled</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetAlarmBuffer(int Handle, OUTPUT_TYPE type, ref bool val) { return helper.MapErrCode(Proxy.sncwGetAlarmBuffer(Handle, type, ref val)); }

        /// <summary>
        /// Schedule: Change the setting of the temporary storge function. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">the temporary storge function enabled / disabled</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetAlarmBuffer(int Handle, OUTPUT_TYPE type, Boolean val) { return helper.MapErrCode(Proxy.sncwSetAlarmBuffer(Handle, type, val)); }
        
        /// <summary>
        /// Schedule: Returns options of Period Mode. 
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">[out] OPT_OUTPUT_PERIOD_MODE</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR OptionsAlarmPeriodMode(int Handle, OUTPUT_TYPE type, ref UInt32 val) { return helper.MapErrCode(Proxy.sncwOptionsAlarmPeriodMode(Handle, type, ref val)); }
        
        /// <summary>
        /// Schedule: Returns a setting value of Period Mode. 
        /// Returns the latest value which is set.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">Period Mode</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR GetAlarmPeriodMode(int Handle, OUTPUT_TYPE type, ref PERIOD_MODE val) { return helper.MapErrCode(Proxy.sncwGetAlarmPeriodMode(Handle, type, ref val)); }
        
        /// <summary>
        /// Schedule: Change the setting of the Period Mode. 
        /// Setting is updated when command is executed.
        /// </summary>
        /// <param name="Handle">camera-instance</param>
        /// <param name="type">Setting to execute transmitting of the schedule</param>
        /// <param name="val">Period Mode</param>
        /// <returns>error code</returns>
        public static CALLALIO_ERROR SetAlarmPeriodMode(int Handle, OUTPUT_TYPE type, PERIOD_MODE val) { return helper.MapErrCode(Proxy.sncwSetAlarmPeriodMode(Handle, type, val)); }
        #endregion
    }
}
