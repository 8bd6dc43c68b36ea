/*
 * Exposes the camera control library as static C# methods. Each one forwards its arguments to a
 * matching Proxy.sncw* native call and returns that call's code after helper.MapErrCode has turned
 * it into a CALLALIO_ERROR. Most methods are one-line pass-throughs that keep the native
 * signature, and the native call fills their ref parameters directly. The string getters give the
 * native side a fixed-size byte buffer and its capacity, then turn the reported byte count into a
 * string through helper.GetStringFromBuffer. The time methods copy fields between System.DateTime
 * and the library's own DateTime struct, and OptionsTimeZone walks a native array of string
 * pointers.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.CGIWrapper
{
    public partial class CGIWrapper
    {

        /// <summary>
        /// Byte capacities for the buffers given to the native string getters, each passed with the
        /// buffer as its length. MAX_BUF_SMALL backs the model name, serial, version, superimpose
        /// text and time zone getters, and MAX_BUF_MIDDLE backs the NTP server getter. Changing a
        /// value changes how large a buffer the native side is told it has.
        /// </summary>
        private const int MAX_BUF_SMALL = 128;
        private const int MAX_BUF_MIDDLE = 256;
        private const int MAX_BUF_LARGE = 1024;


        // API not need IP address
        public static CALLALIO_ERROR GetLibraryVersion(
            ref LibraryVersion version)
        {
            // Reset first, so a failed call leaves the caller with a default LibraryVersion, not
            // whatever was passed in.
            version = new LibraryVersion();

            // Receives the packed version number that the native call writes.
            uint v = 0;
            // Every native return code goes through helper.MapErrCode, so callers only ever see
            // CALLALIO_ERROR values.
            CALLALIO_ERROR ret = helper.MapErrCode( Proxy.sncwGetLibraryVersion( ref v ) );
            // On failure the caller keeps the default version assigned above.
            if (ret != CALLALIO_ERROR.CALLALIO_ERR_NONE)
            {
                return ret;
            }
            // The raw packed version number v is split into fields by the helper. Its error code,
            // not CALLALIO_ERR_NONE, is returned.
            return helper.BuildLibraryVersion(v, ref version);
        }


        // API needs IP address
        public static CALLALIO_ERROR OpenCamera(int Handle)
        {
            // Handle is passed straight through. Every remaining method takes the same int Handle
            // as its first argument.
            return helper.MapErrCode( Proxy.sncwOpenCamera(Handle) );
        }

        /// <summary>
        /// Same as OpenCamera but with a timeout that is forwarded unchanged. The unit of the
        /// timeout is defined by the native side, not here.
        /// </summary>
        public static CALLALIO_ERROR OpenCameraTimeout(int Handle, uint timeout)
        {
            return helper.MapErrCode( Proxy.sncwOpenCameraTimeout(Handle, timeout) );
        }

        /// <summary>
        /// All three strings go to Proxy unchanged. An empty or null string reaches the native call
        /// as it is, because nothing here checks them.
        /// </summary>
        public static CALLALIO_ERROR OpenCameraVirtual(int Handle, string model_name, string version, string optional)
        {
            return helper.MapErrCode( Proxy.sncwOpenCameraVirtual(Handle, model_name, version, optional) );
        }

        /// <summary>
        /// The mapped error is returned as it is. Nothing here checks that the handle was opened
        /// before.
        /// </summary>
        public static CALLALIO_ERROR CloseCamera(int Handle)
        {
            return helper.MapErrCode( Proxy.sncwCloseCamera(Handle) );
        }

        /// <summary>
        /// Cache settings come in get/set pairs. Unlike the string getters, no default is assigned
        /// before the call, so val holds only what the native call leaves in it.
        /// </summary>
        public static CALLALIO_ERROR CtrlGetCacheMode(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwCtrlGetCacheMode(Handle, ref val) );
        }

        /// <summary>
        /// The bool goes to the native call unchanged. Like every setter here, it is not validated
        /// on the C# side.
        /// </summary>
        public static CALLALIO_ERROR CtrlSetCacheMode(int Handle, bool val)
        {
            return helper.MapErrCode( Proxy.sncwCtrlSetCacheMode(Handle, val) );
        }

        public static CALLALIO_ERROR CtrlGetCacheDiscardOnSetMode(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwCtrlGetCacheDiscardOnSetMode(Handle, ref val) );
        }

        public static CALLALIO_ERROR CtrlSetCacheDiscardOnSetMode(int Handle, bool val)
        {
            return helper.MapErrCode( Proxy.sncwCtrlSetCacheDiscardOnSetMode(Handle, val) );
        }

        /// <summary>
        /// The expiry comes back as a raw uint, with no unit conversion in the wrapper.
        /// </summary>
        public static CALLALIO_ERROR CtrlGetCacheExpire(int Handle, ref uint val)
        {
            return helper.MapErrCode( Proxy.sncwCtrlGetCacheExpire(Handle, ref val) );
        }

        /// <summary>
        /// The expiry value is forwarded as a raw uint. No unit conversion or range check happens
        /// here.
        /// </summary>
        public static CALLALIO_ERROR CtrlSetCacheExpire(int Handle, uint val)
        {
            return helper.MapErrCode( Proxy.sncwCtrlSetCacheExpire(Handle, val) );
        }

        /// <summary>
        /// Takes only the handle, and the discard happens entirely in the native call.
        /// </summary>
        public static CALLALIO_ERROR CtrlDiscardCache(int Handle)
        {
            return helper.MapErrCode( Proxy.sncwCtrlDiscardCache(Handle) );
        }

        /// <summary>
        /// Bundle mode is read and set like the cache flags, through one bool per call.
        /// </summary>
        public static CALLALIO_ERROR CtrlGetBundleMode(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwCtrlGetBundleMode(Handle, ref val) );
        }

        public static CALLALIO_ERROR CtrlSetBundleMode(int Handle, bool val)
        {
            return helper.MapErrCode( Proxy.sncwCtrlSetBundleMode(Handle, val) );
        }

        /// <summary>
        /// Start, commit and cancel are three separate native calls. This class tracks no bundle
        /// state, so pairing them correctly is left to the caller.
        /// </summary>
        public static CALLALIO_ERROR CtrlBundleStart(int Handle)
        {
            return helper.MapErrCode( Proxy.sncwCtrlBundleStart(Handle) );
        }

        public static CALLALIO_ERROR CtrlBundleCommit(int Handle)
        {
            return helper.MapErrCode( Proxy.sncwCtrlBundleCommit(Handle) );
        }

        public static CALLALIO_ERROR CtrlBundleCancel(int Handle)
        {
            return helper.MapErrCode( Proxy.sncwCtrlBundleCancel(Handle) );
        }

        /// <summary>
        /// COMMAND_TIMEOUT_TYPE selects which timeout is read. The enum is passed unconverted, as
        /// its underlying integer, so its numeric values must match what the native side expects.
        /// </summary>
        public static CALLALIO_ERROR CtrlGetCommandTimeout(int Handle, COMMAND_TIMEOUT_TYPE type, ref uint val)
        {
            return helper.MapErrCode( Proxy.sncwCtrlGetCommandTimeout(Handle, type, ref val) );
        }

        /// <summary>
        /// Sets the timeout chosen by type to a raw uint. The wrapper checks neither the type nor
        /// the value.
        /// </summary>
        public static CALLALIO_ERROR CtrlSetCommandTimeout(int Handle, COMMAND_TIMEOUT_TYPE type, uint val)
        {
            return helper.MapErrCode( Proxy.sncwCtrlSetCommandTimeout(Handle, type, val) );
        }

        public static CALLALIO_ERROR CtrlGetReuseConnectionMode(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwCtrlGetReuseConnectionMode(Handle, ref val) );
        }

        public static CALLALIO_ERROR CtrlSetReuseConnectionMode(int Handle, bool val)
        {
            return helper.MapErrCode( Proxy.sncwCtrlSetReuseConnectionMode(Handle, val) );
        }

        /// <summary>
        /// Pattern shared by every string getter below. val is cleared first, the native call fills
        /// c_val and reports the written length in c_size, and only on success is the buffer
        /// converted. On any error val stays an empty string.
        /// </summary>
        public static CALLALIO_ERROR GetModelName(int Handle, ref string val)
        {
            val = "";
            // 128 bytes. The length is passed along so the native side knows the limit.
            byte[] c_val = new byte[MAX_BUF_SMALL];
            int c_size = 0;
            // c_size comes back from the native call and, together with the buffer, is what
            // GetStringFromBuffer receives, rather than the 128-byte capacity.
            CALLALIO_ERROR ret = helper.MapErrCode( Proxy.sncwGetModelName(Handle, c_val, (int)c_val.Length, ref c_size) );
            if (ret != CALLALIO_ERROR.CALLALIO_ERR_NONE)
            {
                return ret;
            }
            // Example: if the native call writes 7 bytes and sets c_size to 7, the helper is given
            // the 128-byte array and 7.
            val = helper.GetStringFromBuffer(c_val, c_size);
            return CALLALIO_ERROR.CALLALIO_ERR_NONE;
        }

        /// <summary>
        /// Same buffer pattern as GetModelName, with the same 128-byte capacity.
        /// </summary>
        public static CALLALIO_ERROR GetSerial(int Handle, ref string val)
        {
            val = "";
            byte[] c_val = new byte[MAX_BUF_SMALL];
            int c_size = 0;
            CALLALIO_ERROR ret = helper.MapErrCode( Proxy.sncwGetSerial(Handle, c_val, (int)c_val.Length, ref c_size) );
            if (ret != CALLALIO_ERROR.CALLALIO_ERR_NONE)
            {
                return ret;
            }
            val = helper.GetStringFromBuffer(c_val, c_size);
            return CALLALIO_ERROR.CALLALIO_ERR_NONE;
        }

        /// <summary>
        /// Capability queries. Each one fills one bool through the native call and adds nothing on
        /// the C# side.
        /// </summary>
        public static CALLALIO_ERROR GetPanTiltAvailable(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetPanTiltAvailable(Handle, ref val) );
        }

        public static CALLALIO_ERROR GetZoomAvailable(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetZoomAvailable(Handle, ref val) );
        }

        public static CALLALIO_ERROR GetFocusAvailable(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetFocusAvailable(Handle, ref val) );
        }

        /// <summary>
        /// Reports through one bool whether pan, tilt and zoom can move together. The wrapper uses
        /// the result nowhere.
        /// </summary>
        public static CALLALIO_ERROR GetSimultaneousPanTiltZoomAvailable(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetSimultaneousPanTiltZoomAvailable(Handle, ref val) );
        }

        /// <summary>
        /// Takes a handle and returns a plain string, unlike GetLibraryVersion, which needs no
        /// handle and fills a LibraryVersion.
        /// </summary>
        public static CALLALIO_ERROR GetVersion(int Handle,
            ref string val)
        {
            val = "";
            byte[] c_val = new byte[MAX_BUF_SMALL];
            int c_size = 0;
            CALLALIO_ERROR ret = helper.MapErrCode( Proxy.sncwGetVersion(Handle, c_val, (int)c_val.Length, ref c_size) );
            if (ret != CALLALIO_ERROR.CALLALIO_ERR_NONE)
            {
                return ret;
            }
            val = helper.GetStringFromBuffer(c_val, c_size);
            return CALLALIO_ERROR.CALLALIO_ERR_NONE;
        }

        /// <summary>
        /// The supported LED types come back as one raw uint and are not decoded into LED_TYPE
        /// values here.
        /// </summary>
        public static CALLALIO_ERROR SupportTypesLedStatus(int Handle, ref uint val)
        {
            return helper.MapErrCode( Proxy.sncwSupportTypesLedStatus(Handle, ref val) );
        }

        /// <summary>
        /// LED_TYPE picks which LED is read, one bool per call.
        /// </summary>
        public static CALLALIO_ERROR GetLedStatus(int Handle, LED_TYPE type, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetLedStatus(Handle, type, ref val) );
        }

        public static CALLALIO_ERROR SetLedStatus(int Handle, LED_TYPE type, bool val)
        {
            return helper.MapErrCode( Proxy.sncwSetLedStatus(Handle, type, val) );
        }

        /// <summary>
        /// Command authentication is a get/set bool pair, passed straight through.
        /// </summary>
        public static CALLALIO_ERROR GetCommandAuthentication(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetCommandAuthentication(Handle, ref val) );
        }

        public static CALLALIO_ERROR SetCommandAuthentication(int Handle, bool val)
        {
            return helper.MapErrCode( Proxy.sncwSetCommandAuthentication(Handle, val) );
        }

        /// <summary>
        /// Panorama settings are plain bool pass-throughs. GetPanoramaPictureExist is read-only,
        /// with no matching setter.
        /// </summary>
        public static CALLALIO_ERROR GetPanoramaRotation(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetPanoramaRotation(Handle, ref val) );
        }

        public static CALLALIO_ERROR SetPanoramaRotation(int Handle, bool val)
        {
            return helper.MapErrCode( Proxy.sncwSetPanoramaRotation(Handle, val) );
        }

        public static CALLALIO_ERROR GetPanoramaPictureExist(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetPanoramaPictureExist(Handle, ref val) );
        }

        public static CALLALIO_ERROR GetBoundlessRotationAvailable(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetBoundlessRotationAvailable(Handle, ref val) );
        }

        /// <summary>
        /// The Options* methods return a raw uint here, or a RangeUint further below. The wrapper
        /// passes the value back without decoding it.
        /// </summary>
        public static CALLALIO_ERROR OptionsSuperimposeMode(int Handle, ref uint val)
        {
            return helper.MapErrCode( Proxy.sncwOptionsSuperimposeMode(Handle, ref val) );
        }

        /// <summary>
        /// The native call fills the enum directly. A value outside the declared SUPERIMPOSE_MODE
        /// members can still arrive and is not checked.
        /// </summary>
        public static CALLALIO_ERROR GetSuperimposeMode(int Handle, ref SUPERIMPOSE_MODE val)
        {
            return helper.MapErrCode( Proxy.sncwGetSuperimposeMode(Handle, ref val) );
        }

        public static CALLALIO_ERROR SetSuperimposeMode(int Handle, SUPERIMPOSE_MODE val)
        {
            return helper.MapErrCode( Proxy.sncwSetSuperimposeMode(Handle, val) );
        }

        public static CALLALIO_ERROR OptionsSuperimposePosition(int Handle, ref uint val)
        {
            return helper.MapErrCode( Proxy.sncwOptionsSuperimposePosition(Handle, ref val) );
        }

        /// <summary>
        /// Same enum pass-through as the mode. The position value is not compared with the
        /// OptionsSuperimposePosition result.
        /// </summary>
        public static CALLALIO_ERROR GetSuperimposePosition(int Handle, ref SUPERIMPOSE_POSITION val)
        {
            return helper.MapErrCode( Proxy.sncwGetSuperimposePosition(Handle, ref val) );
        }

        public static CALLALIO_ERROR SetSuperimposePosition(int Handle, SUPERIMPOSE_POSITION val)
        {
            return helper.MapErrCode( Proxy.sncwSetSuperimposePosition(Handle, val) );
        }

        /// <summary>
        /// Same 128-byte buffer pattern as GetModelName.
        /// </summary>
        public static CALLALIO_ERROR GetSuperimposeText(int Handle, ref string val)
        {
            val = "";
            byte[] c_val = new byte[MAX_BUF_SMALL];
            int c_size = 0;
            CALLALIO_ERROR ret = helper.MapErrCode( Proxy.sncwGetSuperimposeText(Handle, c_val, (int)c_val.Length, ref c_size) );
            if (ret != CALLALIO_ERROR.CALLALIO_ERR_NONE)
            {
                return ret;
            }
            val = helper.GetStringFromBuffer(c_val, c_size);
            return CALLALIO_ERROR.CALLALIO_ERR_NONE;
        }

        /// <summary>
        /// The C# string goes straight to Proxy. No buffer is built here, unlike in the matching
        /// getter.
        /// </summary>
        public static CALLALIO_ERROR SetSuperimposeText(int Handle, string val)
        {
            return helper.MapErrCode( Proxy.sncwSetSuperimposeText(Handle, val) );
        }

        public static CALLALIO_ERROR OptionsSuperimposeColorPattern(int Handle, ref uint val)
        {
            return helper.MapErrCode( Proxy.sncwOptionsSuperimposeColorPattern(Handle, ref val) );
        }

        /// <summary>
        /// The color pattern enum is filled directly by the native call, without checking.
        /// </summary>
        public static CALLALIO_ERROR GetSuperimposeColorPattern(int Handle, ref SUPERIMPOSE_COLOR_PATTERN val)
        {
            return helper.MapErrCode( Proxy.sncwGetSuperimposeColorPattern(Handle, ref val) );
        }

        public static CALLALIO_ERROR SetSuperimposeColorPattern(int Handle, SUPERIMPOSE_COLOR_PATTERN val)
        {
            return helper.MapErrCode( Proxy.sncwSetSuperimposeColorPattern(Handle, val) );
        }

        /// <summary>
        /// Fills a RangeUint through the native call. The id argument of the sensor methods below
        /// is a plain uint that is not checked against it here.
        /// </summary>
        public static CALLALIO_ERROR IdRangeSensor(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode( Proxy.sncwIdRangeSensor(Handle, ref val) );
        }

        /// <summary>
        /// id picks the sensor. The wrapper only forwards it along with the bool.
        /// </summary>
        public static CALLALIO_ERROR GetSensorMode(int Handle,
            uint id,
            ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetSensorMode(Handle, id, ref val) );
        }

        public static CALLALIO_ERROR SetSensorMode(int Handle,
            uint id,
            bool val)
        {
            return helper.MapErrCode( Proxy.sncwSetSensorMode(Handle, id, val) );
        }

        /// <summary>
        /// Like IdRangeSensor but for alarms. The alarm duration methods take an id from this kind
        /// of range without checking it.
        /// </summary>
        public static CALLALIO_ERROR IdRangeAlarm(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode( Proxy.sncwIdRangeAlarm(Handle, ref val) );
        }

        /// <summary>
        /// Takes an alarm id and fills a RangeUint. SetAlarmDuration does not check its value
        /// against that range in C#.
        /// </summary>
        public static CALLALIO_ERROR OptionsAlarmDuration(int Handle, uint id, ref RangeUint val)
        {
            return helper.MapErrCode( Proxy.sncwOptionsAlarmDuration(Handle, id, ref val) );
        }

        public static CALLALIO_ERROR GetAlarmDuration(int Handle, uint id, ref uint val)
        {
            return helper.MapErrCode( Proxy.sncwGetAlarmDuration(Handle, id, ref val) );
        }

        public static CALLALIO_ERROR SetAlarmDuration(int Handle, uint id, uint val)
        {
            return helper.MapErrCode( Proxy.sncwSetAlarmDuration(Handle, id, val) );
        }

        /// <summary>
        /// Exclusive control is switched by one bool. Its time slice and queue size follow the
        /// Options/Get/Set pattern below.
        /// </summary>
        public static CALLALIO_ERROR GetExclusiveControl(int Handle, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetExclusiveControl(Handle, ref val) );
        }

        public static CALLALIO_ERROR SetExclusiveControl(int Handle, bool val)
        {
            return helper.MapErrCode( Proxy.sncwSetExclusiveControl(Handle, val) );
        }

        /// <summary>
        /// The RangeUint from this Options call is only reported. The matching setter forwards any
        /// uint.
        /// </summary>
        public static CALLALIO_ERROR OptionsExclusiveControlTimeSlice(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode( Proxy.sncwOptionsExclusiveControlTimeSlice(Handle, ref val) );
        }

        public static CALLALIO_ERROR GetExclusiveControlTimeSlice(int Handle, ref uint val)
        {
            return helper.MapErrCode( Proxy.sncwGetExclusiveControlTimeSlice(Handle, ref val) );
        }

        public static CALLALIO_ERROR SetExclusiveControlTimeSlice(int Handle, uint val)
        {
            return helper.MapErrCode( Proxy.sncwSetExclusiveControlTimeSlice(Handle, val) );
        }

        /// <summary>
        /// Same Options/Get/Set pattern as the time slice, for the queue size.
        /// </summary>
        public static CALLALIO_ERROR OptionsExclusiveControlQueueSize(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode( Proxy.sncwOptionsExclusiveControlQueueSize(Handle, ref val) );
        }

        public static CALLALIO_ERROR GetExclusiveControlQueueSize(int Handle, ref uint val)
        {
            return helper.MapErrCode( Proxy.sncwGetExclusiveControlQueueSize(Handle, ref val) );
        }

        public static CALLALIO_ERROR SetExclusiveControlQueueSize(int Handle, uint val)
        {
            return helper.MapErrCode( Proxy.sncwSetExclusiveControlQueueSize(Handle, val) );
        }

        /// <summary>
        /// Reads the current state of the sensor chosen by id as one bool.
        /// </summary>
        public static CALLALIO_ERROR GetSensorStatus(int Handle, uint id, ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetSensorStatus(Handle, id, ref val) );
        }

        /// <summary>
        /// Reads into the library's own DateTime struct, then builds a System.DateTime from its six
        /// fields. val is assigned only after success, so on failure it keeps the value the caller
        /// passed in.
        /// </summary>
        public static CALLALIO_ERROR GetLocalTime(int Handle, ref System.DateTime val)
        {
            DateTime tmp_val = new DateTime();
            CALLALIO_ERROR ret = helper.MapErrCode( Proxy.sncwGetLocalTime(Handle, ref tmp_val) );

            if (ret != CALLALIO_ERROR.CALLALIO_ERR_NONE)
            {
                return ret;
            }
            // Each uint field is cast to int and given to the System.DateTime constructor. That
            // constructor throws ArgumentOutOfRangeException for an invalid combination, such as
            // month 0 or day 31 in April, so such a reply shows up as an exception and not as an
            // error code. The result has DateTimeKind.Unspecified and zero milliseconds.
            val = new System.DateTime((int)tmp_val.year,
                (int)tmp_val.month,
                (int)tmp_val.day,
                (int)tmp_val.hour,
                (int)tmp_val.minute,
                (int)tmp_val.second);

            // ret is always CALLALIO_ERR_NONE at this point, because any other value was returned
            // above.
            return ret;
        }

        /// <summary>
        /// The fields are read from val as they stand, and val.Kind is ignored, so no conversion to
        /// or from local time happens here.
        /// </summary>
        public static CALLALIO_ERROR SetLocalTime(int Handle, System.DateTime val)
        {
            // This DateTime is the native struct from Sony.CALLALIO.CommonDef, not System.DateTime.
            // Only whole seconds are copied, so milliseconds in val are dropped. For example,
            // 12:30:45.900 is sent as 12:30:45.
            DateTime c_val = new DateTime();

            // Each int is cast to uint. System.DateTime keeps every field positive, with the year
            // between 1 and 9999, so these casts never wrap.
            c_val.year = (uint)val.Year;
            c_val.month = (uint)val.Month;
            c_val.day = (uint)val.Day;
            c_val.hour = (uint)val.Hour;
            c_val.minute = (uint)val.Minute;
            c_val.second = (uint)val.Second;

            return helper.MapErrCode( Proxy.sncwSetLocalTime(Handle, ref c_val) );
        }

        /// <summary>
        /// Same as GetLocalTime but for GMT. The resulting System.DateTime still has
        /// DateTimeKind.Unspecified, not Utc, so it carries no marker that it is GMT.
        /// </summary>
        public static CALLALIO_ERROR GetGmt(int Handle, ref System.DateTime val)
        {
            DateTime tmp_val = new DateTime();
            CALLALIO_ERROR ret = helper.MapErrCode( Proxy.sncwGetGmt(Handle, ref tmp_val) );

            if (ret != CALLALIO_ERROR.CALLALIO_ERR_NONE)
            {
                return ret;
            }
            val = new System.DateTime((int)tmp_val.year,
                (int)tmp_val.month,
                (int)tmp_val.day,
                (int)tmp_val.hour,
                (int)tmp_val.minute,
                (int)tmp_val.second);

            return ret;
        }

        /// <summary>
        /// Like SetLocalTime, it sends whole seconds only and does no time-zone conversion. A
        /// local-kind val is sent with its local clock fields as if they were GMT. For example,
        /// 09:00 local in a +09:00 zone is sent as 09:00, not 00:00.
        /// </summary>
        public static CALLALIO_ERROR SetGmt(int Handle, System.DateTime val)
        {
            DateTime c_val = new DateTime();

            c_val.year = (uint)val.Year;
            c_val.month = (uint)val.Month;
            c_val.day = (uint)val.Day;
            c_val.hour = (uint)val.Hour;
            c_val.minute = (uint)val.Minute;
            c_val.second = (uint)val.Second;

            return helper.MapErrCode( Proxy.sncwSetGmt(Handle, ref c_val) );
        }

        public static CALLALIO_ERROR OptionsTimeZone(int Handle,
            ref List<string> opts)
        {
            // opts is set to null first, so on failure the caller gets null rather than an empty
            // list.
            opts = null;
            int size = 0;
            IntPtr sptr_opts = IntPtr.Zero;
            // The native call stores a pointer to an array of string pointers in sptr_opts and the
            // number of entries in size.
            CALLALIO_ERROR ret = helper.MapErrCode( Proxy.sncwOptionsTimeZone(Handle, ref sptr_opts, ref size) );
            if (ret != CALLALIO_ERROR.CALLALIO_ERR_NONE)
            {
                return ret;
            }

            /* ポインタの文字列を返す場合はこうするしかない */
            int INT_PTR_SIZE = IntPtr.Size;   // sizeof(IntPtr)
            List<string> tmp_opts = new List<string>();
            // Entry i sits at byte offset i * IntPtr.Size. With 8-byte pointers, entry 2 is read
            // from offset 16. If size is 0 the loop does not run and opts becomes an empty list.
            for (int i = 0; i < size; i++)
            {
                IntPtr str = Marshal.ReadIntPtr(sptr_opts, i * INT_PTR_SIZE);
                // Each entry is copied as a null-terminated ANSI string. This method only reads
                // the pointer array and its strings and never releases them.
                tmp_opts.Add(Marshal.PtrToStringAnsi(str));
            }
            // opts is assigned only after every entry has been copied, so the caller never sees a
            // partly filled list.
            opts = tmp_opts;

            return CALLALIO_ERROR.CALLALIO_ERR_NONE;
        }

        /// <summary>
        /// The time zone name is read with the same 128-byte buffer pattern as GetModelName.
        /// </summary>
        public static CALLALIO_ERROR GetTimeZone(int Handle,
            ref string val)
        {
            val = "";
            byte[] c_val = new byte[MAX_BUF_SMALL];
            int c_size = 0;
            CALLALIO_ERROR ret = helper.MapErrCode( Proxy.sncwGetTimeZone(Handle, c_val, (int)c_val.Length, ref c_size) );
            if (ret != CALLALIO_ERROR.CALLALIO_ERR_NONE)
            {
                return ret;
            }
            val = helper.GetStringFromBuffer(c_val, c_size);
            return CALLALIO_ERROR.CALLALIO_ERR_NONE;
        }

        public static CALLALIO_ERROR SetTimeZone(int Handle, string val)
        {
            return helper.MapErrCode( Proxy.sncwSetTimeZone(Handle, val) );
        }

        /// <summary>
        /// The time zone name is passed as given. The difference from GMT comes back as a double,
        /// in a unit that the native side defines.
        /// </summary>
        public static CALLALIO_ERROR GetTimeZoneDiffGmt(int Handle,
            string timezone,
            ref double val)
        {
            return helper.MapErrCode( Proxy.sncwGetTimeZoneDiffGmt(Handle, timezone, ref val) );
        }

        /// <summary>
        /// Daylight saving and NTP client settings are plain bool get/set pairs.
        /// </summary>
        public static CALLALIO_ERROR GetDaylightSavingTimeMode(int Handle,
            ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetDaylightSavingTimeMode(Handle, ref val) );
        }

        public static CALLALIO_ERROR SetDaylightSavingTimeMode(int Handle,
            bool val)
        {
            return helper.MapErrCode( Proxy.sncwSetDaylightSavingTimeMode(Handle, val) );
        }

        public static CALLALIO_ERROR GetNtpClientFunction(int Handle,
            ref bool val)
        {
            return helper.MapErrCode( Proxy.sncwGetNtpClientFunction(Handle, ref val) );
        }

        public static CALLALIO_ERROR SetNtpClientFunction(int Handle,
            bool val)
        {
            return helper.MapErrCode( Proxy.sncwSetNtpClientFunction(Handle, val) );
        }

        /// <summary>
        /// Uses the 256-byte MAX_BUF_MIDDLE buffer, so the native side is told it has twice the
        /// room of the 128-byte getters. The rest follows the GetModelName pattern.
        /// </summary>
        public static CALLALIO_ERROR GetNtpServer(int Handle,
            ref string val)
        {
            val = "";
            byte[] c_val = new byte[MAX_BUF_MIDDLE];
            int c_size = 0;
            CALLALIO_ERROR ret = helper.MapErrCode( Proxy.sncwGetNtpServer(Handle, c_val, (int)c_val.Length, ref c_size) );
            if (ret != CALLALIO_ERROR.CALLALIO_ERR_NONE)
            {
                return ret;
            }
            val = helper.GetStringFromBuffer(c_val, c_size);
            return CALLALIO_ERROR.CALLALIO_ERR_NONE;
        }

        public static CALLALIO_ERROR SetNtpServer(int Handle,
            string val)
        {
            return helper.MapErrCode( Proxy.sncwSetNtpServer(Handle, val) );
        }

        /// <summary>
        /// The NTP interval follows the Options/Get/Set pattern. The setter does not check its uint
        /// against the reported RangeUint.
        /// </summary>
        public static CALLALIO_ERROR OptionsNtpInterval(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode( Proxy.sncwOptionsNtpInterval(Handle, ref val) );
        }

        public static CALLALIO_ERROR GetNtpInterval(int Handle, ref uint val)
        {
            return helper.MapErrCode( Proxy.sncwGetNtpInterval(Handle, ref val) );
        }

        public static CALLALIO_ERROR SetNtpInterval(int Handle, uint val)
        {
            return helper.MapErrCode( Proxy.sncwSetNtpInterval(Handle, val) );
        }

        /// <summary>
        /// Video output mode follows the same raw-uint Options plus enum Get/Set pattern as the
        /// superimpose mode.
        /// </summary>
        public static CALLALIO_ERROR OptionsVideoOutputMode(int Handle,
            ref uint val)
        {
            return helper.MapErrCode( Proxy.sncwOptionsVideoOutputMode(Handle, ref val) );
        }

        public static CALLALIO_ERROR GetVideoOutputMode(int Handle,
            ref VIDEO_OUTPUT_MODE_TYPE val)
        {
            return helper.MapErrCode( Proxy.sncwGetVideoOutputMode(Handle, ref val) );
        }

        public static CALLALIO_ERROR SetVideoOutputMode(int Handle,
            VIDEO_OUTPUT_MODE_TYPE val)
        {
            return helper.MapErrCode( Proxy.sncwSetVideoOutputMode(Handle, val) );
        }

        /// <summary>
        /// The result is a raw uint. The start methods below take a direction enum and a uint speed
        /// that are not checked against it here.
        /// </summary>
        public static CALLALIO_ERROR OptionsMovePanTiltStart(int Handle, ref uint val)
        {
            return helper.MapErrCode( Proxy.sncwOptionsMovePanTiltStart(Handle, ref val) );
        }

        /// <summary>
        /// Each move method is a single native call, and this class keeps no movement state.
        /// Stopping is a separate call through SetMoveStop or SetMoveStopAll.
        /// </summary>
        public static CALLALIO_ERROR SetMovePanTiltStart(int Handle,
            MOVE_DIRECTION dir,
            uint speed)
        {
            return helper.MapErrCode( Proxy.sncwSetMovePanTiltStart(Handle, dir, speed) );
        }

        public static CALLALIO_ERROR SetMoveZoomStart(int Handle,
            ZOOM_DIRECTION dir,
            uint speed)
        {
            return helper.MapErrCode( Proxy.sncwSetMoveZoomStart(Handle, dir, speed) );
        }

        public static CALLALIO_ERROR SetMoveFocusStart(int Handle,
            FOCUS_TYPE dir,
            uint speed)
        {
            return helper.MapErrCode( Proxy.sncwSetMoveFocusStart(Handle, dir, speed) );
        }

        /// <summary>
        /// MOVE_TYPE chooses which kind of movement the stop call addresses. SetMoveStopAll takes
        /// no such argument.
        /// </summary>
        public static CALLALIO_ERROR SetMoveStop(int Handle,
            MOVE_TYPE type)
        {
            return helper.MapErrCode( Proxy.sncwSetMoveStop(Handle, type) );
        }

        /// <summary>
        /// The speeds here are signed ints, unlike the uint speeds of the start methods. They go to
        /// the native call unchanged, so negative values are not rejected in C#.
        /// </summary>
        public static CALLALIO_ERROR SetMovePanTiltZoom(int Handle,
                              int pan_speed,
                              int tilt_speed,
                              int zoom_speed)
        {
            return helper.MapErrCode( Proxy.sncwSetMovePanTiltZoom(Handle, pan_speed, tilt_speed, zoom_speed) );
        }

        public static CALLALIO_ERROR SetMovePanTiltRatio(int Handle,
            MOVE_DIRECTION dir,
            uint ratio)
        {
            return helper.MapErrCode( Proxy.sncwSetMovePanTiltRatio(Handle, dir, ratio) );
        }

        /// <summary>
        /// The absolute and relative variants take double positions or deltas. No unit or range
        /// conversion happens in the wrapper.
        /// </summary>
        public static CALLALIO_ERROR SetMovePanTiltAbsolute(int Handle,
            double pan_position,
            double tilt_position,
            uint speed)
        {
            return helper.MapErrCode( Proxy.sncwSetMovePanTiltAbsolute(Handle, pan_position, tilt_position, speed) );
        }

        public static CALLALIO_ERROR SetMovePanTiltRelative(int Handle,
            double pan_delta,
            double tilt_delta,
            uint speed)
        {
            return helper.MapErrCode( Proxy.sncwSetMovePanTiltRelative(Handle, pan_delta, tilt_delta, speed) );
        }

        public static CALLALIO_ERROR SetMoveZoomAbsolute(int Handle,
            double zoom_position,
            uint speed)
        {
            return helper.MapErrCode( Proxy.sncwSetMoveZoomAbsolute(Handle, zoom_position, speed) );
        }

        public static CALLALIO_ERROR SetMoveZoomRelative(int Handle,
            double zoom_delta,
            uint speed)
        {
            return helper.MapErrCode( Proxy.sncwSetMoveZoomRelative(Handle, zoom_delta, speed) );
        }

        public static CALLALIO_ERROR SetMoveFocusAbsolute(int Handle,
            double focus_position,
            uint speed)
        {
            return helper.MapErrCode( Proxy.sncwSetMoveFocusAbsolute(Handle, focus_position, speed) );
        }

        public static CALLALIO_ERROR SetMoveFocusRelative(int Handle,
            double focus_delta,
            uint speed)
        {
            return helper.MapErrCode( Proxy.sncwSetMoveFocusRelative(Handle, focus_delta, speed) );
        }

        /// <summary>
        /// Sets the pan, tilt, zoom and focus positions in one native call. Unlike the single-axis
        /// absolute methods, it takes no speed.
        /// </summary>
        public static CALLALIO_ERROR SetMoveAbsolute(int Handle,
            double pan_position,
            double tilt_position,
            double zoom_position,
            double focus_position)
        {
            return helper.MapErrCode( Proxy.sncwSetMoveAbsolute(Handle, pan_position, tilt_position, zoom_position, focus_position) );
        }

        /// <summary>
        /// The four doubles are forwarded in the order pan_min, pan_max, tilt_min, tilt_max.
        /// Nothing here checks that a minimum is below its maximum, so swapped bounds reach the
        /// native call as given.
        /// </summary>
        public static CALLALIO_ERROR SetMovePanTiltLimit(int Handle,
            double pan_min,
            double pan_max,
            double tilt_min,
            double tilt_max)
        {
            return helper.MapErrCode( Proxy.sncwSetMovePanTiltLimit(Handle, pan_min, pan_max, tilt_min, tilt_max) );
        }

        /// <summary>
        /// Takes only the handle and, unlike SetMoveStop, no MOVE_TYPE.
        /// </summary>
        public static CALLALIO_ERROR SetMoveStopAll(int Handle)
        {
            return helper.MapErrCode( Proxy.sncwSetMoveStopAll(Handle) );
        }
    }
}
