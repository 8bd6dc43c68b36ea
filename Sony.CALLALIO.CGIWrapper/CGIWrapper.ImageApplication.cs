/*
 * Wraps native setting calls made through Proxy for image encoding, superimposed on-screen text,
 * FTP backup, serial port, default homepage, detection, date format and wireless settings. Each
 * static method takes an int Handle and passes it on unchanged. Scalar getters fill a ref argument
 * straight from the native call. String getters hand over a fixed MAX_BUF_SMALL byte buffer and
 * get back the written length. Two option queries copy a native array of uint values into a
 * List<uint>. No state is kept between calls, and the code imposes no call order between the
 * Options, SupportTypes, Get and Set methods of a setting.
 */
using System;
using System.Collections.Generic;

using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.CGIWrapper
{
    public partial class CGIWrapper
    {
        #region IMAGE

        /// <summary>
        /// Every wrapper in this file passes the native result through MapErrCode, so callers only
        /// see CALLALIO_ERROR values. Options, Get and Set calls come in groups for one setting, and the
        /// id selects which stream instance the setting belongs to.
        /// </summary>
        public static CALLALIO_ERROR OptionsIframeIntervalEx(int Handle, uint id, ref RangeUint val)
        {
            // The RangeUint is filled in place by the native call. The wrapper does not reset it,
            // so on a non-OK result it holds whatever the caller passed in or the native side left
            // in it.
            return helper.MapErrCode(Proxy.sncwOptionsIframeIntervalEx(Handle, id, ref val));
        }

        public static CALLALIO_ERROR GetIframeIntervalEx(int Handle, uint id, ref uint val)
        {
            // Reads the current value for stream id into val. On a non-OK result val is not reset
            // here.
            return helper.MapErrCode(Proxy.sncwGetIframeIntervalEx(Handle, id, ref val));
        }

        public static CALLALIO_ERROR SetIframeIntervalEx(int Handle, uint id, uint val)
        {
            // The value is sent without being compared to the range from OptionsIframeIntervalEx.
            // Any rejection of an out-of-range value must come from the native side as a mapped
            // error code.
            return helper.MapErrCode(Proxy.sncwSetIframeIntervalEx(Handle, id, val));
        }

        public static CALLALIO_ERROR GetAutoRateControlEx(int Handle, uint id, ref bool val)
        {
            // Rate control is a plain on/off flag per stream id, so this pair has no Options
            // method.
            return helper.MapErrCode(Proxy.sncwGetAutoRateControlEx(Handle, id, ref val));
        }

        public static CALLALIO_ERROR SetAutoRateControlEx(int Handle, uint id, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetAutoRateControlEx(Handle, id, val));
        }

        /// <summary>
        /// Has no Get or Options partner. It only sends the flag for the given stream id.
        /// </summary>
        public static CALLALIO_ERROR SetInsertIFrameEx(int Handle, uint id, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetInsertIFrameEx(Handle, id, val));
        }

        /// <summary>
        /// Quality uses the same three-call shape as the I-frame interval: a RangeUint from
        /// Options, then a uint for Get and Set, all keyed by id.
        /// </summary>
        public static CALLALIO_ERROR OptionsImageQualityEx(int Handle, uint id, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsImageQualityEx(Handle, id, ref val));
        }

        public static CALLALIO_ERROR GetImageQualityEx(int Handle, uint id, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetImageQualityEx(Handle, id, ref val));
        }

        public static CALLALIO_ERROR SetImageQualityEx(int Handle, uint id, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetImageQualityEx(Handle, id, val));
        }

        /// <summary>
        /// The target ratio follows the same RangeUint and uint pattern, again per stream id.
        /// </summary>
        public static CALLALIO_ERROR OptionsTargetRatioEx(int Handle, uint id, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsTargetRatioEx(Handle, id, ref val));
        }

        public static CALLALIO_ERROR GetTargetRatioEx(int Handle, uint id, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetTargetRatioEx(Handle, id, ref val));
        }

        public static CALLALIO_ERROR SetTargetRatioEx(int Handle, uint id, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetTargetRatioEx(Handle, id, val));
        }


        /// <summary>
        /// Options reports a plain uint, while Get and Set use the SUPERIMPOSE_FONT_SIZE enum.
        /// Relating the two is left to the caller. These superimpose calls take no id and act on
        /// the handle as a whole.
        /// </summary>
        public static CALLALIO_ERROR OptionsSuperimposeFontSize(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSuperimposeFontSize(Handle, ref val));
        }

        public static CALLALIO_ERROR GetSuperimposeFontSize(int Handle, ref SUPERIMPOSE_FONT_SIZE val)
        {
            return helper.MapErrCode(Proxy.sncwGetSuperimposeFontSize(Handle, ref val));
        }

        /// <summary>
        /// The enum value is passed through as is, with no check against what
        /// OptionsSuperimposeFontSize reported.
        /// </summary>
        public static CALLALIO_ERROR SetSuperimposeFontSize(int Handle, SUPERIMPOSE_FONT_SIZE val)
        {
            return helper.MapErrCode(Proxy.sncwSetSuperimposeFontSize(Handle, val));
        }

        /// <summary>
        /// The enable flag is handle-wide, unlike the Ex settings above.
        /// </summary>
        public static CALLALIO_ERROR GetSuperimposeEnable(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetSuperimposeEnable(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSuperimposeEnable(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetSuperimposeEnable(Handle, val));
        }

        /// <summary>
        /// Unlike the scalar getters, val is cleared first, so a failed call leaves the caller with
        /// an empty string rather than the old value.
        /// </summary>
        public static CALLALIO_ERROR GetSuperimposeFormat(int Handle, uint id, ref string val)
        {
            val = "";
            // A fresh buffer is allocated on every call, so bytes from an earlier call never end
            // up in the result. buf.Length is passed as the capacity, and len receives the count
            // the native side wrote.
            byte[] buf = new byte[MAX_BUF_SMALL];
            int len = 0;
            // The mapped code is kept in errcode so the early return below can pass it to the
            // caller unchanged.
            CALLALIO_ERROR errcode = helper.MapErrCode(Proxy.sncwGetSuperimposeFormat(Handle, id, buf, buf.Length, ref len));
            if (errcode != CALLALIO_ERROR.CALLALIO_ERR_OK)
            {
                return errcode;
            }
            // Reached only when the mapped code is CALLALIO_ERR_OK. With len = 0 the string is built
            // from no bytes.
            val = helper.GetStringFromBuffer(buf, len);
            return CALLALIO_ERROR.CALLALIO_ERR_OK;
        }

        /// <summary>
        /// The managed string goes straight to the proxy. How it is marshalled depends on the proxy
        /// declaration.
        /// </summary>
        public static CALLALIO_ERROR SetSuperimposeFormat(int Handle, uint id, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetSuperimposeFormat(Handle, id, val));
        }

        /// <summary>
        /// Same buffer pattern as GetSuperimposeFormat, but without a stream id. There is no
        /// matching setter here.
        /// </summary>
        public static CALLALIO_ERROR GetSuperimposeFormatTag(int Handle, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int len = 0;
            CALLALIO_ERROR errcode = helper.MapErrCode(Proxy.sncwGetSuperimposeFormatTag(Handle, buf, buf.Length, ref len));
            if (errcode != CALLALIO_ERROR.CALLALIO_ERR_OK)
            {
                return errcode;
            }
            // Runs only after an OK result. It turns the first len bytes' worth of buffer into val
            // through the helper.
            val = helper.GetStringFromBuffer(buf, len);
            return CALLALIO_ERROR.CALLALIO_ERR_OK;
        }

        /// <summary>
        /// Options returns a uint, while Get and Set use the SUPERIMPOSE_POSITION enum, all keyed
        /// by stream id.
        /// </summary>
        public static CALLALIO_ERROR OptionsSuperimposePositionEx(int Handle, uint id, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSuperimposePositionEx(Handle, id, ref val));
        }

        public static CALLALIO_ERROR GetSuperimposePositionEx(int Handle, uint id, ref SUPERIMPOSE_POSITION val)
        {
            return helper.MapErrCode(Proxy.sncwGetSuperimposePositionEx(Handle, id, ref val));
        }

        public static CALLALIO_ERROR SetSuperimposePositionEx(int Handle, uint id, SUPERIMPOSE_POSITION val)
        {
            return helper.MapErrCode(Proxy.sncwSetSuperimposePositionEx(Handle, id, val));
        }

        /// <summary>
        /// The logo enable flag is separate from the text superimpose enable flag and takes no id.
        /// </summary>
        public static CALLALIO_ERROR GetSuperimposeLogoEnable(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetSuperimposeLogoEnable(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSuperimposeLogoEnable(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetSuperimposeLogoEnable(Handle, val));
        }

        /// <summary>
        /// 登録済みロゴを削除する
        /// </summary>
        public static CALLALIO_ERROR SetSuperimposeLogoDelete(int Handle)
        {
            return helper.MapErrCode(Proxy.sncwSetSuperimposeLogoDelete(Handle));
        }


        /// <summary>
        /// The date separator is described by a RangeUint and read and written as a uint, unlike
        /// the date format just below, which uses an enum.
        /// </summary>
        public static CALLALIO_ERROR OptionsSuperimposeDateSeparator(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSuperimposeDateSeparator(Handle, ref val));
        }

        public static CALLALIO_ERROR GetSuperimposeDateSeparator(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetSuperimposeDateSeparator(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSuperimposeDateSeparator(int Handle, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetSuperimposeDateSeparator(Handle, val));
        }

        /// <summary>
        /// Options returns a uint, while Get and Set use DATE_FORMAT. This is the superimpose date
        /// format, reached through native calls separate from GetDateFormat and SetDateFormat
        /// further down.
        /// </summary>
        public static CALLALIO_ERROR OptionsSuperimposeDateFormat(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSuperimposeDateFormat(Handle, ref val));
        }

        public static CALLALIO_ERROR GetSuperimposeDateFormat(int Handle, ref DATE_FORMAT val)
        {
            return helper.MapErrCode(Proxy.sncwGetSuperimposeDateFormat(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSuperimposeDateFormat(int Handle, DATE_FORMAT val)
        {
            return helper.MapErrCode(Proxy.sncwSetSuperimposeDateFormat(Handle, val));
        }

        /// <summary>
        /// A handle-wide on/off flag with no Options method.
        /// </summary>
        public static CALLALIO_ERROR GetSuperimposePresetPositionFunction(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetSuperimposePresetPositionFunction(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSuperimposePresetPositionFunction(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetSuperimposePresetPositionFunction(Handle, val));
        }

        /// <summary>
        /// Direction mode follows the uint Options plus enum Get and Set pattern.
        /// </summary>
        public static CALLALIO_ERROR OptionsSuperimposeDirectionMode(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSuperimposeDirectionMode(Handle, ref val));
        }

        public static CALLALIO_ERROR GetSuperimposeDirectionMode(int Handle, ref SUPERIMPOSE_DIRECTION_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetSuperimposeDirectionMode(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSuperimposeDirectionMode(int Handle, SUPERIMPOSE_DIRECTION_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetSuperimposeDirectionMode(Handle, val));
        }

        /// <summary>
        /// Reports a uint for the tag styles. Get and Set then pick one tag through
        /// SUPERIMPOSE_TAG_TYPE rather than a numeric id.
        /// </summary>
        public static CALLALIO_ERROR SupportTypesSuperimposeTagStyle(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwSupportTypesSuperimposeTagStyle(Handle, ref val));
        }

        /// <summary>
        /// The style struct for the chosen tag type is filled through val.
        /// </summary>
        public static CALLALIO_ERROR GetSuperimposeTagStyle(int Handle, SUPERIMPOSE_TAG_TYPE type, ref SuperimposeWordStyle val)
        {
            return helper.MapErrCode(Proxy.sncwGetSuperimposeTagStyle(Handle, type, ref val));
        }

        public static CALLALIO_ERROR SetSuperimposeTagStyle(int Handle, SUPERIMPOSE_TAG_TYPE type, SuperimposeWordStyle val)
        {
            // val is passed to the proxy by ref because that is how the proxy call takes it. The
            // caller's argument itself is passed by value, so it is not a ref parameter of this
            // method.
            return helper.MapErrCode(Proxy.sncwSetSuperimposeTagStyle(Handle, type, ref val));
        }
        #endregion


        #region APPLICATION

        /// <summary>
        /// val is replaced only on the OK path. On an error the caller's list is left as it was,
        /// unlike the string getters, which clear their output first.
        /// </summary>
        public static CALLALIO_ERROR OptionsAlarmBufferInstance(int Handle, ref List<uint> val)
        {
            // If the count stays 0, the loop body never runs and the caller receives an empty list
            // with CALLALIO_ERR_OK.
            int iConnum = 0;
            // Receives the address of the native array. Its element count arrives separately in
            // iConnum.
            UIntPtr aString = UIntPtr.Zero;

            // Both the address and the count come back through ref arguments in a single native
            // call.
            CALLALIO_ERROR ret = helper.MapErrCode(Proxy.sncwOptionsAlarmBufferInstance(Handle, ref aString, ref iConnum));
            if (ret != CALLALIO_ERROR.CALLALIO_ERR_OK)
            {
                return ret;
            }

            // A new list is built on each call, so a list the caller passed in is never modified,
            // only replaced.
            List<uint> opts = new List<uint>();

            for (int i = 0; i < iConnum; i++)
            {
                // Converts the UIntPtr to an IntPtr through a 64-bit cast when pointers are 8
                // bytes and a 32-bit cast otherwise, so the full address fits the target width.
                // The result is the same on every pass; the offset is applied by ReadInt32.
                IntPtr ptr = IntPtr.Size == 8 ? new IntPtr((long)(ulong)aString) : new IntPtr((int)(uint)aString);
                // Reads the i-th 32-bit element at offset i times the size of a uint. For i = 2
                // the offset is 8, the third element. ReadInt32 returns an int, and the cast
                // reinterprets it as a uint; in an unchecked context -1 becomes 4294967295.
                opts.Add((uint)System.Runtime.InteropServices.Marshal.ReadInt32(ptr, i * System.Runtime.InteropServices.Marshal.SizeOf(typeof(uint))));
            }

            // This release comes after the loop on purpose. Reading any element after it would
            // touch memory the native side has already taken back. The return value of the release
            // is not checked, so a failed release still reports CALLALIO_ERR_OK.
            Proxy.sncwReleaseWirelessChannelEnableList(Handle, ref aString);
            // Assigned only after the native list has been read in full and released.
            val = opts;
            return CALLALIO_ERROR.CALLALIO_ERR_OK;
        }

        /// <summary>
        /// Works on a single uint, the same element type that OptionsAlarmBufferInstance returns in
        /// its list.
        /// </summary>
        public static CALLALIO_ERROR GetAlarmBufferInstance(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetAlarmBufferInstance(Handle, ref val));
        }

        public static CALLALIO_ERROR SetAlarmBufferInstance(int Handle, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetAlarmBufferInstance(Handle, val));
        }

        /// <summary>
        /// The backup FTP client settings below take no id and act on the handle as a whole.
        /// </summary>
        public static CALLALIO_ERROR GetBackupFtpClientFunction(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetBackupFtpClientFunction(Handle, ref val));
        }

        public static CALLALIO_ERROR SetBackupFtpClientFunction(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetBackupFtpClientFunction(Handle, val));
        }

        /// <summary>
        /// Same clear-then-fill buffer pattern as the superimpose string getters, with its capacity
        /// limited to MAX_BUF_SMALL bytes.
        /// </summary>
        public static CALLALIO_ERROR GetBackupFtpClientRemotePath(int Handle, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int len = 0;
            CALLALIO_ERROR errcode = helper.MapErrCode(Proxy.sncwGetBackupFtpClientRemotePath(Handle, buf, buf.Length, ref len));
            if (errcode != CALLALIO_ERROR.CALLALIO_ERR_OK)
            {
                return errcode;
            }
            val = helper.GetStringFromBuffer(buf, len);
            return CALLALIO_ERROR.CALLALIO_ERR_OK;
        }
        /// <summary>
        /// Sends the path string as given, with no length check against MAX_BUF_SMALL in this
        /// wrapper.
        /// </summary>
        public static CALLALIO_ERROR SetBackupFtpClientRemotePath(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetBackupFtpClientRemotePath(Handle, val));
        }

        /// <summary>
        /// Same buffer pattern. On failure val stays empty.
        /// </summary>
        public static CALLALIO_ERROR GetBackupFtpClientAssignedName(int Handle, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int len = 0;
            CALLALIO_ERROR errcode = helper.MapErrCode(Proxy.sncwGetBackupFtpClientAssignedName(Handle, buf, buf.Length, ref len));
            if (errcode != CALLALIO_ERROR.CALLALIO_ERR_OK)
            {
                return errcode;
            }
            val = helper.GetStringFromBuffer(buf, len);
            return CALLALIO_ERROR.CALLALIO_ERR_OK;
        }

        public static CALLALIO_ERROR SetBackupFtpClientAssignedName(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetBackupFtpClientAssignedName(Handle, val));
        }

        /// <summary>
        /// Options returns a uint, while Get and Set use BACKUP_FTP_SUFFIX.
        /// </summary>
        public static CALLALIO_ERROR OptionsBackupFtpClientSuffix(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsBackupFtpClientSuffix(Handle, ref val));
        }

        public static CALLALIO_ERROR GetBackupFtpClientSuffix(int Handle, ref BACKUP_FTP_SUFFIX val)
        {
            return helper.MapErrCode(Proxy.sncwGetBackupFtpClientSuffix(Handle, ref val));
        }

        public static CALLALIO_ERROR SetBackupFtpClientSuffix(int Handle, BACKUP_FTP_SUFFIX val)
        {
            return helper.MapErrCode(Proxy.sncwSetBackupFtpClientSuffix(Handle, val));
        }

        /// <summary>
        /// Options returns a uint, while Get and Set use BACKUP_FTP_PERIOD_MODE.
        /// </summary>
        public static CALLALIO_ERROR OptionsBackupFtpClientPeriodMode(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsBackupFtpClientPeriodMode(Handle, ref val));
        }

        public static CALLALIO_ERROR GetBackupFtpClientPeriodMode(int Handle, ref BACKUP_FTP_PERIOD_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetBackupFtpClientPeriodMode(Handle, ref val));
        }

        public static CALLALIO_ERROR SetBackupFtpClientPeriodMode(int Handle, BACKUP_FTP_PERIOD_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetBackupFtpClientPeriodMode(Handle, val));
        }

        /// <summary>
        /// Returns a uint describing interval support. The three calls below select one interval
        /// with INTERVAL_TYPE.
        /// </summary>
        public static CALLALIO_ERROR SupportTypesInterval(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwSupportTypesInterval(Handle, ref val));
        }

        /// <summary>
        /// Each INTERVAL_TYPE has its own RangeUint, so the range must be fetched again for each
        /// type.
        /// </summary>
        public static CALLALIO_ERROR OptionsInterval(int Handle, INTERVAL_TYPE type, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsInterval(Handle, type, ref val));
        }

        public static CALLALIO_ERROR GetInterval(int Handle, INTERVAL_TYPE type, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetInterval(Handle, type, ref val));
        }

        /// <summary>
        /// Writes the interval for the given type only, with no range check in the wrapper.
        /// </summary>
        public static CALLALIO_ERROR SetInterval(int Handle, INTERVAL_TYPE type, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetInterval(Handle, type, val));

        }

        /// <summary>
        /// The alarm file number is a RangeUint plus uint setting.
        /// </summary>
        public static CALLALIO_ERROR OptionsBackupFtpClientAlarmFileNumber(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsBackupFtpClientAlarmFileNumber(Handle, ref val));
        }

        public static CALLALIO_ERROR GetBackupFtpClientAlarmFileNumber(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetBackupFtpClientAlarmFileNumber(Handle, ref val));
        }

        public static CALLALIO_ERROR SetBackupFtpClientAlarmFileNumber(int Handle, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetBackupFtpClientAlarmFileNumber(Handle, val));
        }

        /// <summary>
        /// Options returns a uint, while Get and Set use DRIVER_TYPE.
        /// </summary>
        public static CALLALIO_ERROR OptionsBackupFtpClientDriver(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsBackupFtpClientDriver(Handle, ref val));
        }

        public static CALLALIO_ERROR GetBackupFtpClientDriver(int Handle, ref DRIVER_TYPE val)
        {
            return helper.MapErrCode(Proxy.sncwGetBackupFtpClientDriver(Handle, ref val));
        }

        public static CALLALIO_ERROR SetBackupFtpClientDriver(int Handle, DRIVER_TYPE val)
        {
            return helper.MapErrCode(Proxy.sncwSetBackupFtpClientDriver(Handle, val));
        }

        /// <summary>
        /// A handle-wide on/off flag.
        /// </summary>
        public static CALLALIO_ERROR GetBackupFtpClientMailService(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetBackupFtpClientMailService(Handle, ref val));
        }

        public static CALLALIO_ERROR SetBackupFtpClientMailService(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetBackupFtpClientMailService(Handle, val));
        }

        /// <summary>
        /// Takes only the handle and sends no value. It triggers an action on the native side
        /// instead of storing a setting.
        /// </summary>
        public static CALLALIO_ERROR SetBackupFtpClearSequence(int Handle)
        {
            return helper.MapErrCode(Proxy.sncwSetBackupFtpClearSequence(Handle));
        }

        /// <summary>
        /// The serial settings follow the same Options, Get and Set grouping. None of them takes an
        /// id.
        /// </summary>
        public static CALLALIO_ERROR OptionsSerialType(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSerialType(Handle, ref val));
        }

        public static CALLALIO_ERROR GetSerialType(int Handle, ref SERIAL_TYPE val)
        {
            return helper.MapErrCode(Proxy.sncwGetSerialType(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSerialType(int Handle, SERIAL_TYPE val)
        {
            return helper.MapErrCode(Proxy.sncwSetSerialType(Handle, val));
        }

        /// <summary>
        /// Uses an IntPtr for the array address, where OptionsAlarmBufferInstance uses a UIntPtr.
        /// opts is replaced only on the OK path, and with a count of 0 the caller gets an empty
        /// list.
        /// </summary>
        public static CALLALIO_ERROR OptionsSerialBaudRate(int Handle, ref List<uint> opts)
        {
            int iNum = 0;
            IntPtr aString = IntPtr.Zero;

            CALLALIO_ERROR errcode = helper.MapErrCode(Proxy.sncwOptionsSerialBaudRate(Handle, ref aString, ref iNum));
            if (errcode != CALLALIO_ERROR.CALLALIO_ERR_OK)
            {
                return errcode;
            }

            List<uint> optlist = new List<uint>();

            // iNum is the element count reported by the native call. Each pass reads one uint.
            for (int i = 0; i < iNum; i++)
            {
                // Works out each element's address as the base address plus i times the size of a
                // uint. For i = 3 that is the base plus 12.
                IntPtr ptr = (IntPtr)((uint)(int)aString + (i * System.Runtime.InteropServices.Marshal.SizeOf(typeof(uint))));
                // PtrToStructure returns a boxed uint, and the cast unboxes it.
                optlist.Add((uint)System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, typeof(uint)));
            }

            opts = optlist;
            return CALLALIO_ERROR.CALLALIO_ERR_OK;
        }

        /// <summary>
        /// Reads the current baud rate as a plain uint, the same element type as the options list.
        /// </summary>
        public static CALLALIO_ERROR GetSerialBaudRate(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetSerialBaudRate(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSerialBaudRate(int Handle, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetSerialBaudRate(Handle, val));
        }

        /// <summary>
        /// Character length is a RangeUint plus uint setting.
        /// </summary>
        public static CALLALIO_ERROR OptionsSerialCharacterLength(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSerialCharacterLength(Handle, ref val));
        }

        public static CALLALIO_ERROR GetSerialCharacterLength(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetSerialCharacterLength(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSerialCharacterLength(int Handle, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetSerialCharacterLength(Handle, val));
        }

        /// <summary>
        /// Options returns a uint, while Get and Set use SERIAL_PARITY_BIT.
        /// </summary>
        public static CALLALIO_ERROR OptionsSerialParityBit(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSerialParityBit(Handle, ref val));
        }

        public static CALLALIO_ERROR GetSerialParityBit(int Handle, ref SERIAL_PARITY_BIT val)
        {
            return helper.MapErrCode(Proxy.sncwGetSerialParityBit(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSerialParityBit(int Handle, SERIAL_PARITY_BIT val)
        {
            return helper.MapErrCode(Proxy.sncwSetSerialParityBit(Handle, val));
        }
        /// <summary>
        /// Stop bit is a RangeUint plus uint setting, unlike parity, which uses an enum.
        /// </summary>
        public static CALLALIO_ERROR OptionsSerialStopBit(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSerialStopBit(Handle, ref val));
        }

        public static CALLALIO_ERROR GetSerialStopBit(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetSerialStopBit(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSerialStopBit(int Handle, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetSerialStopBit(Handle, val));
        }

        /// <summary>
        /// Options returns a uint, while Get and Set use SERIAL_STANDARD_TYPE.
        /// </summary>
        public static CALLALIO_ERROR OptionsSerialStandardType(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSerialStandardType(Handle, ref val));
        }

        public static CALLALIO_ERROR GetSerialStandardType(int Handle, ref SERIAL_STANDARD_TYPE val)
        {
            return helper.MapErrCode(Proxy.sncwGetSerialStandardType(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSerialStandardType(int Handle, SERIAL_STANDARD_TYPE val)
        {
            return helper.MapErrCode(Proxy.sncwSetSerialStandardType(Handle, val));
        }

        /// <summary>
        /// Options returns a uint, while Get and Set use DEFAULT_HOMEPAGE_MODE.
        /// </summary>
        public static CALLALIO_ERROR OptionsDefaultHomepageMode(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsDefaultHomepageMode(Handle, ref val));
        }

        public static CALLALIO_ERROR GetDefaultHomepageMode(int Handle, ref DEFAULT_HOMEPAGE_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetDefaultHomepageMode(Handle, ref val));
        }

        public static CALLALIO_ERROR SetDefaultHomepageMode(int Handle, DEFAULT_HOMEPAGE_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetDefaultHomepageMode(Handle, val));
        }

        /// <summary>
        /// Returns a uint describing detection support. Get and Set then address one detection kind
        /// through DETECTION_TYPE.
        /// </summary>
        public static CALLALIO_ERROR SupportTypesDetectionType(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwSupportTypesDetectionType(Handle, ref val));
        }

        /// <summary>
        /// Each DETECTION_TYPE has its own on/off flag.
        /// </summary>
        public static CALLALIO_ERROR GetDetectionFunction(int Handle, DETECTION_TYPE type, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetDetectionFunction(Handle, type, ref val));
        }

        public static CALLALIO_ERROR SetDetectionFunction(int Handle, DETECTION_TYPE type, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetDetectionFunction(Handle, type, val));
        }

        /// <summary>
        /// Uses the same DATE_FORMAT enum as the superimpose date format, but different native
        /// calls, so the two settings are read and written separately.
        /// </summary>
        public static CALLALIO_ERROR OptionsDateFormat(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsDateFormat(Handle, ref val));
        }

        public static CALLALIO_ERROR GetDateFormat(int Handle, ref DATE_FORMAT val)
        {
            return helper.MapErrCode(Proxy.sncwGetDateFormat(Handle, ref val));
        }

        public static CALLALIO_ERROR SetDateFormat(int Handle, DATE_FORMAT val)
        {
            return helper.MapErrCode(Proxy.sncwSetDateFormat(Handle, val));
        }


        /// <summary>
        /// Same clear-then-fill buffer pattern. The pass phrase is returned as a plain managed
        /// string.
        /// </summary>
        public static CALLALIO_ERROR GetWirelessPassPhrase(int Handle, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int len = 0;
            CALLALIO_ERROR errcode = helper.MapErrCode(Proxy.sncwGetWirelessPassPhrase(Handle, buf, buf.Length, ref len));
            if (errcode != CALLALIO_ERROR.CALLALIO_ERR_OK)
            {
                return errcode;
            }
            val = helper.GetStringFromBuffer(buf, len);
            return CALLALIO_ERROR.CALLALIO_ERR_OK;
        }

        /// <summary>
        /// The parameter is named pBuf but holds the string itself, passed straight to the proxy.
        /// </summary>
        public static CALLALIO_ERROR SetWirelessPassPhrase(int Handle, string pBuf)
        {
            return helper.MapErrCode(Proxy.sncwSetWirelessPassPhrase(Handle, pBuf));
        }

        /// <summary>
        /// Same buffer pattern as GetWirelessPassPhrase, capped at MAX_BUF_SMALL bytes.
        /// </summary>
        public static CALLALIO_ERROR GetWirelessPinNumber(int Handle, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int len = 0;

            CALLALIO_ERROR errcode = helper.MapErrCode(Proxy.sncwGetWirelessPinNumber(Handle, buf, buf.Length, ref len));
            if (errcode != CALLALIO_ERROR.CALLALIO_ERR_OK)
            {
                return errcode;
            }
            val = helper.GetStringFromBuffer(buf, len);
            return CALLALIO_ERROR.CALLALIO_ERR_OK;
        }

        public static CALLALIO_ERROR SetWirelessPinNumber(int Handle, string pBuf)
        {
            return helper.MapErrCode(Proxy.sncwSetWirelessPinNumber(Handle, pBuf));
        }

        /// <summary>
        /// Takes only the handle, so it acts on whatever the native side holds for that handle. The
        /// wrapper enforces no order relative to the pass phrase and PIN setters.
        /// </summary>
        public static CALLALIO_ERROR SetWirelessExecute(int Handle)
        {
            return helper.MapErrCode(Proxy.sncwSetWirelessExecute(Handle));
        }

        /// <summary>
        /// Returns a uint describing VMF type support. This region has no Get or Set for it.
        /// </summary>
        public static CALLALIO_ERROR SupportTypesVmfType(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwSupportTypesVmfType(Handle, ref val));
        }
        #endregion
    }
}
