namespace Sony.CALLALIO.CGIWrapper
{
    using System;
    using Sony.CALLALIO.CommonDef;

    /// <summary>
    /// External sense wrapper interfaces.
    /// These function will generate and read httpd CGI commands.
    /// </summary>
    public partial class CGIWrapper
    {
        /// <summary>
        /// Get external output signal pattern of alarm period weekly schedule.
        /// </summary>
        /// <returns>Weekly schedule pattern.</returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Weekly schedule pattern retrieved.</param>
        public static CALLALIO_ERROR GetAlarmPeriodWeeklySchedule(int Handle, OUTPUT_TYPE type, ref WeeklyScheduleType val)
        {
            // Device results are translated by MapErrCode, so callers only ever see CALLALIO_ERROR
            // values.
            return helper.MapErrCode(Proxy.sncwGetAlarmPeriodWeeklySchedule(Handle, type, ref val));
        }

        /// <summary>
        /// Set external output signal pattern of alarm period weekly schedule.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Weekly schedule pattern to be set.</param>
        public static CALLALIO_ERROR SetAlarmPeriodWeeklySchedule(int Handle, OUTPUT_TYPE type, WeeklyScheduleType val)
        {
            // The native call takes the schedule by reference, so this method's own parameter is
            // what is passed, not the caller's variable.
            return helper.MapErrCode(Proxy.sncwSetAlarmPeriodWeeklySchedule(Handle, type, ref val));
        }

        /// <summary>
        /// Set external output signal clear sequence.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        public static CALLALIO_ERROR SetAlarmClearSequence(int Handle, OUTPUT_TYPE type)
        {
            return helper.MapErrCode(Proxy.sncwSetAlarmClearSequence(Handle, type));
        }

        /// <summary>
        /// Get external output signal function of periodical transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Enable or disable periodical transmitting the external output signal retrieved.</param>
        public static CALLALIO_ERROR GetPeriodicalFunction(int Handle, OUTPUT_TYPE type, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetPeriodicalFunction(Handle, type, ref val));
        }

        /// <summary>
        /// Set external output signal function of periodical transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Enable or disable periodical transmitting the external output signal to be set.</param>
        public static CALLALIO_ERROR SetPeriodicalFunction(int Handle, OUTPUT_TYPE type, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetPeriodicalFunction(Handle, type, val));
        }

        /// <summary>
        /// Get destination URL of transmitting the external output signal (periodical transmission function).
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Destination URL retrieved.</param>
        public static CALLALIO_ERROR GetPeriodicalRemotePath(int Handle, OUTPUT_TYPE type, ref string val)
        {
            // Cleared before the call so a failed read hands back an empty string, never the
            // caller's earlier value.
            val = "";

            byte[] _val = new byte[MAX_BUF_MIDDLE];
            int _size = 0;

            CALLALIO_ERROR ret;
            // The buffer length is passed so the native layer knows how much it may write, and it
            // reports the used length in _size.
            ret = helper.MapErrCode(Proxy.sncwGetPeriodicalRemotePath(Handle, type, _val, _val.Length, ref _size));
            if (ret != CALLALIO_ERROR.SNCEC_NOERROR)
            {
                return ret;
            }

            // Only the first _size bytes are turned into text; the remainder of the buffer is
            // ignored.
            val = helper.GetStringFromBuffer(_val, _size);
            return CALLALIO_ERROR.SNCEC_NOERROR;
        }

        /// <summary>
        /// Set destination URL of transmitting the external output signal (periodical transmission function).
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Destination URL of the external output signal to be set.</param>
        public static CALLALIO_ERROR SetPeriodicalRemotePath(int Handle, OUTPUT_TYPE type, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetPeriodicalRemotePath(Handle, type, val));
        }

        /// <summary>
        /// Get the assigned name of the external output signal (periodical transmission function).
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">The attached file name retrieved.</param>
        public static CALLALIO_ERROR GetPeriodicalAssignedName(int Handle, OUTPUT_TYPE type, ref string val)
        {
            val = "";

            // Assigned names use the small buffer, while remote paths use the middle one.
            byte[] _val = new byte[MAX_BUF_SMALL];
            int _size = 0;

            CALLALIO_ERROR ret;
            ret = helper.MapErrCode(Proxy.sncwGetPeriodicalAssignedName(Handle, type, _val, _val.Length, ref _size));
            if (ret != CALLALIO_ERROR.SNCEC_NOERROR)
            {
                return ret;
            }

            val = helper.GetStringFromBuffer(_val, _size);
            return CALLALIO_ERROR.SNCEC_NOERROR;
        }

        /// <summary>
        /// Set the assigned name of the external output signal (periodical transmission function).
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">The assigned name of the external output signal to be set..</param>
        public static CALLALIO_ERROR SetPeriodicalAssignedName(int Handle, OUTPUT_TYPE type, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetPeriodicalAssignedName(Handle, type, val));
        }

        /// <summary>
        /// Get available SUFFIX functions of periodical transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Available SUFFIX modes of the external device (bit OR expression of OUTPUT_SUFFIX_MODE enumeration type).</param>
        public static CALLALIO_ERROR OptionsPeriodicalSuffixMode(int Handle, OUTPUT_TYPE type, ref uint val)
        {
            // The result is a bit mask; test each OUTPUT_SUFFIX_MODE value with a bitwise AND
            // rather than comparing for equality.
            return helper.MapErrCode(Proxy.sncwOptionsPeriodicalSuffixMode(Handle, type, ref val));
        }

        /// <summary>
        /// Get SUFFIX function of periodical transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">SUFFIX mode retrieved.</param>
        public static CALLALIO_ERROR GetPeriodicalSuffixMode(int Handle, OUTPUT_TYPE type, ref OUTPUT_SUFFIX_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetPeriodicalSuffixMode(Handle, type, ref val));
        }

        /// <summary>
        /// Set SUFFIX function of periodical transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">SUFFIX mode to be set.</param>
        public static CALLALIO_ERROR SetPeriodicalSuffixMode(int Handle, OUTPUT_TYPE type, OUTPUT_SUFFIX_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetPeriodicalSuffixMode(Handle, type, val));
        }

        /// <summary>
        /// Get operation mode of the periodical transmission function.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Periodical modes that the external device has (bit OR expression of OUTPUT_PERIODICAL_MODE enumerateon type).</param>
        public static CALLALIO_ERROR OptionsPeriodicalMode(int Handle, OUTPUT_TYPE type, ref uint val)
        {
            // A bit mask of OUTPUT_PERIODICAL_MODE values, so several modes can be reported at
            // once.
            return helper.MapErrCode(Proxy.sncwOptionsPeriodicalMode(Handle, type, ref val));
        }

        /// <summary>
        /// Get operation mode of the periodical transmission function.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Periodical mode retrieved.</param>
        public static CALLALIO_ERROR GetPeriodicalMode(int Handle, OUTPUT_TYPE type, ref OUTPUT_PERIODICAL_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetPeriodicalMode(Handle, type, ref val));
        }

        /// <summary>
        /// Set operation mode of the periodical transmission function.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Periodical mode to be set.</param>
        public static CALLALIO_ERROR SetPeriodicalMode(int Handle, OUTPUT_TYPE type, OUTPUT_PERIODICAL_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetPeriodicalMode(Handle, type, val));
        }

        /// <summary>
        /// Get available periodical transmission intervals.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Available transmission interval pattern.</param>
        public static CALLALIO_ERROR OptionsPeriodicalPeriodMode(int Handle, OUTPUT_TYPE type, ref uint val)
        {
            // A bit mask of available intervals; check it before calling SetPeriodicalPeriodMode
            // with a value the device may not offer.
            return helper.MapErrCode(Proxy.sncwOptionsPeriodicalPeriodMode(Handle, type, ref val));
        }

        /// <summary>
        /// Get transmission interval of periodical transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Transmission interval retrieved.</param>
        public static CALLALIO_ERROR GetPeriodicalPeriodMode(int Handle, OUTPUT_TYPE type, ref PERIOD_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetPeriodicalPeriodMode(Handle, type, ref val));
        }

        /// <summary>
        /// Set transmission interval of periodical transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Transmission interval to be set.</param>
        public static CALLALIO_ERROR SetPeriodicalPeriodMode(int Handle, OUTPUT_TYPE type, PERIOD_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetPeriodicalPeriodMode(Handle, type, val));
        }

        /// <summary>
        /// Get interval mode of periodical transmission weekly schedule.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Weekly schedule pattern retrieved.</param>
        public static CALLALIO_ERROR GetPeriodicalPeriodWeeklySchedule(int Handle, OUTPUT_TYPE type, ref WeeklyScheduleType val)
        {
            return helper.MapErrCode(Proxy.sncwGetPeriodicalPeriodWeeklySchedule(Handle, type, ref val));
        }

        /// <summary>
        /// Set interval mode of periodical transmission weekly schedule.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Weekly schedule pattern to be set.</param>
        public static CALLALIO_ERROR SetPeriodicalPeriodWeeklySchedule(int Handle, OUTPUT_TYPE type, WeeklyScheduleType val)
        {
            // The schedule is passed by reference to the native call through this method's own
            // parameter, so the caller's variable cannot be reassigned by it.
            return helper.MapErrCode(Proxy.sncwSetPeriodicalPeriodWeeklySchedule(Handle, type, ref val));
        }

        /// <summary>
        /// Get interval time of periodical transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device identification (SNCDI_OUTPUT_1 or SNCDI_OUTPUT_2).</param>
        /// <param name="val">Periodical transmission interval(x10) retrieved [10 sec - 3600 sec]</param>
        public static CALLALIO_ERROR GetPeriodicalIntervalTime(int Handle, OUTPUT_TYPE type, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetPeriodicalIntervalTime(Handle, type, ref val));
        }

        /// <summary>
        /// Set interval time of periodical transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device identification (SNCDI_OUTPUT_1 or SNCDI_OUTPUT_2).</param>
        /// <param name="val">Periodical transmission interval(x10) to be set [10 sec - 3600 sec]</param>
        public static CALLALIO_ERROR SetPeriodicalIntervalTime(int Handle, OUTPUT_TYPE type, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetPeriodicalIntervalTime(Handle, type, val));
        }

        /// <summary>
        /// Set periodical transmission clear sequence.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        public static CALLALIO_ERROR SetPeriodicalClearSequence(int Handle, OUTPUT_TYPE type)
        {
            return helper.MapErrCode(Proxy.sncwSetPeriodicalClearSequence(Handle, type));
        }

        /// <summary>
        /// Get manual transmission function.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Enable or disable manual transmitting function retrieved.</param>
        public static CALLALIO_ERROR GetManualFunction(int Handle, OUTPUT_TYPE type, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetManualFunction(Handle, type, ref val));
        }

        /// <summary>
        /// Set manual transmission function.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Enable or disable manual transmitting function to be set.</param>
        public static CALLALIO_ERROR SetManualFunction(int Handle, OUTPUT_TYPE type, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetManualFunction(Handle, type, val));
        }

        /// <summary>
        /// Get destination URL of transmitting the external output signal (manual transmission function).
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Destination URL retrieved.</param>
        public static CALLALIO_ERROR GetManualRemotePath(int Handle, OUTPUT_TYPE type, ref string val)
        {
            // Cleared first so any error return leaves an empty string.
            val = "";

            byte[] _val = new byte[MAX_BUF_MIDDLE];
            int _size = 0;

            CALLALIO_ERROR ret;
            // The used length comes back in _size and limits the text that is read out.
            ret = helper.MapErrCode(Proxy.sncwGetManualRemotePath(Handle, type, _val, _val.Length, ref _size));
            if (ret != CALLALIO_ERROR.SNCEC_NOERROR)
            {
                return ret;
            }

            val = helper.GetStringFromBuffer(_val, _size);
            return CALLALIO_ERROR.SNCEC_NOERROR;
        }

        /// <summary>
        /// Set destination URL of transmitting the external output signal (manual transmission function).
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Destination URL of the external output signal to be set.</param>
        public static CALLALIO_ERROR SetManualRemotePath(int Handle, OUTPUT_TYPE type, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetManualRemotePath(Handle, type, val));
        }

        /// <summary>
        /// Get the assigned name of the external output signal (manual transmission function).
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Assigned name retrieved.</param>
        public static CALLALIO_ERROR GetManualAssignedName(int Handle, OUTPUT_TYPE type, ref string val)
        {
            // Cleared first so any error return leaves an empty string.
            val = "";

            byte[] _val = new byte[MAX_BUF_SMALL];
            int _size = 0;

            CALLALIO_ERROR ret;
            // The small buffer bounds the name; the reported size limits the text that is read
            // out.
            ret = helper.MapErrCode(Proxy.sncwGetManualAssignedName(Handle, type, _val, _val.Length, ref _size));
            if (ret != CALLALIO_ERROR.SNCEC_NOERROR)
            {
                return ret;
            }

            val = helper.GetStringFromBuffer(_val, _size);
            return CALLALIO_ERROR.SNCEC_NOERROR;
        }

        /// <summary>
        /// Set the assigned name of the external output signal (manual transmission function).
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Assigned name to be set.</param>
        public static CALLALIO_ERROR SetManualAssignedName(int Handle, OUTPUT_TYPE type, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetManualAssignedName(Handle, type, val));
        }

        /// <summary>
        /// Get available SUFFIX functions of manual transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">Available SUFFIX modes of the external device (bit OR expression of OUTPUT_SUFFIX_MODE enumeration type).</param>
        public static CALLALIO_ERROR OptionsManualSuffixMode(int Handle, OUTPUT_TYPE type, ref uint val)
        {
            // A bit mask of OUTPUT_SUFFIX_MODE values for manual transmission.
            return helper.MapErrCode(Proxy.sncwOptionsManualSuffixMode(Handle, type, ref val));
        }

        /// <summary>
        /// Get SUFFIX function of manual transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">SUFFIX mode retrieved.</param>
        public static CALLALIO_ERROR GetManualSuffixMode(int Handle, OUTPUT_TYPE type, ref OUTPUT_SUFFIX_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetManualSuffixMode(Handle, type, ref val));
        }

        /// <summary>
        /// Set SUFFIX function of manual transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        /// <param name="val">SUFFIX mode to be set.</param>
        public static CALLALIO_ERROR SetManualSuffixMode(int Handle, OUTPUT_TYPE type, OUTPUT_SUFFIX_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetManualSuffixMode(Handle, type, val));
        }

        /// <summary>
        /// Set manual transmission clear sequence.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="type">External device type.</param>
        public static CALLALIO_ERROR SetManualClearSequence(int Handle, OUTPUT_TYPE type)
        {
            return helper.MapErrCode(Proxy.sncwSetManualClearSequence(Handle, type));
        }

        /// <summary>
        /// Get and set FTP server function.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Enable or disable FTP server function retrieved or to be set.</param>
        public static CALLALIO_ERROR GetFtpServerFunction(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetFtpServerFunction(Handle, ref val));
        }

        /// <summary>
        /// Enables or disables the FTP server function.
        /// </summary>
        public static CALLALIO_ERROR SetFtpServerFunction(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetFtpServerFunction(Handle, val));
        }

        /// <summary>
        /// Get accessible root directry options.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Accessible root directry (Extended driver type!).</param>
        public static CALLALIO_ERROR OptionsFtpServerRootDirectory(int Handle, ref uint val)
        {
            // A bit mask of DRIVER_TYPE values that may be chosen as the root directory.
            return helper.MapErrCode(Proxy.sncwOptionsFtpServerRootDirectory(Handle, ref val));
        }

        /// <summary>
        /// Get and set accessible root directry.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Accessible root directry (Extended driver type!) retrieved or to be set.</param>
        public static CALLALIO_ERROR GetFtpServerRootDirectory(int Handle, ref DRIVER_TYPE val)
        {
            return helper.MapErrCode(Proxy.sncwGetFtpServerRootDirectory(Handle, ref val));
        }

        /// <summary>
        /// Sets the accessible root directory; pick a value offered by
        /// OptionsFtpServerRootDirectory.
        /// </summary>
        public static CALLALIO_ERROR SetFtpServerRootDirectory(int Handle, DRIVER_TYPE val)
        {
            return helper.MapErrCode(Proxy.sncwSetFtpServerRootDirectory(Handle, val));
        }

        /// <summary>
        /// Get and set the name and password of the FTP user.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">User ID.</param>
        /// <param name="name">Account name retrieved or to be set.</param>
        /// <param name="pass">Password retrieved or to be set.</param>
        public static CALLALIO_ERROR GetFtpServerUser(int Handle, uint id, ref string name, ref string pass)
        {
            // Both outputs are cleared so a failed read leaves neither name nor password from an
            // earlier call.
            name = "";
            pass = "";

            byte[] _name = new byte[MAX_BUF_SMALL];
            byte[] _pass = new byte[MAX_BUF_SMALL];

            int _nameSize = 0;
            int _passSize = 0;

            CALLALIO_ERROR ret;
            // One call fills two separate buffers, each with its own capacity and reported length.
            ret = helper.MapErrCode(Proxy.sncwGetFtpServerUser(Handle, id, _name, _name.Length, ref _nameSize, _pass, _pass.Length, ref _passSize));
            if (ret != CALLALIO_ERROR.SNCEC_NOERROR)
            {
                return ret;
            }

            // Each string is cut to its own reported length; the two sizes are independent.
            name = helper.GetStringFromBuffer(_name, _nameSize);
            pass = helper.GetStringFromBuffer(_pass, _passSize);
            return CALLALIO_ERROR.SNCEC_NOERROR;
        }

        /// <summary>
        /// in1 is the account name and in2 the password, in the same order as GetFtpServerUser
        /// returns them.
        /// </summary>
        public static CALLALIO_ERROR SetFtpServerUser(int Handle, uint id, string in1, string in2)
        {
            return helper.MapErrCode(Proxy.sncwSetFtpServerUser(Handle, id, in1, in2));
        }

        /// <summary>
        /// Get and set FTP server control port.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Port number retrieved or to be set.</param>
        public static CALLALIO_ERROR GetFtpServerControlPort(int Handle, ref ushort val)
        {
            return helper.MapErrCode(Proxy.sncwGetFtpServerControlPort(Handle, ref val));
        }

        /// <summary>
        /// Sets the FTP control port as a 16-bit port number.
        /// </summary>
        public static CALLALIO_ERROR SetFtpServerControlPort(int Handle, ushort val)
        {
            return helper.MapErrCode(Proxy.sncwSetFtpServerControlPort(Handle, val));
        }


        /// <summary>
        /// Get and set SMTP function.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Enable or Disable SMTP function retrieved or to be set.</param>
        public static CALLALIO_ERROR GetSmtpFunction(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetSmtpFunction(Handle, ref val));
        }

        /// <summary>
        /// Enables or disables the SMTP function.
        /// </summary>
        public static CALLALIO_ERROR SetSmtpFunction(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetSmtpFunction(Handle, val));
        }

        /// <summary>
        /// Get and set SMTP Server Name.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Server name retrieved or to be set.</param>
        public static CALLALIO_ERROR GetSmtpServerName(int Handle, ref string val)
        {
            // Cleared first so any error return leaves an empty string.
            val = "";

            byte[] _val = new byte[MAX_BUF_MIDDLE];
            int _size = 0;

            CALLALIO_ERROR ret;
            ret = helper.MapErrCode(Proxy.sncwGetSmtpServerName(Handle, _val, _val.Length, ref _size));
            if (ret != CALLALIO_ERROR.SNCEC_NOERROR)
            {
                return ret;
            }

            val = helper.GetStringFromBuffer(_val, _size);
            return CALLALIO_ERROR.SNCEC_NOERROR;
        }

        /// <summary>
        /// Sets the SMTP server name.
        /// </summary>
        public static CALLALIO_ERROR SetSmtpServerName(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetSmtpServerName(Handle, val));
        }

        /// <summary>
        /// Get and set SMTP destination E-mail address.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Address Number.</param>
        /// <param name="val">E-mail address retrieved or to be set.</param>
        public static CALLALIO_ERROR GetSmtpRecipientEmailAddress(int Handle, uint id, ref string val)
        {
            // Cleared first so any error return leaves an empty string.
            val = "";

            byte[] _val = new byte[MAX_BUF_MIDDLE];
            int _size = 0;

            CALLALIO_ERROR ret;
            ret = helper.MapErrCode(Proxy.sncwGetSmtpRecipientEmailAddress(Handle, id, _val, _val.Length, ref _size));
            if (ret != CALLALIO_ERROR.SNCEC_NOERROR)
            {
                return ret;
            }

            val = helper.GetStringFromBuffer(_val, _size);
            return CALLALIO_ERROR.SNCEC_NOERROR;
        }

        /// <summary>
        /// Sets the recipient address stored under the given address number.
        /// </summary>
        public static CALLALIO_ERROR SetSmtpRecipientEmailAddress(int Handle, uint id, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetSmtpRecipientEmailAddress(Handle, id, val));
        }

        /// <summary>
        /// Get and set SMTP administrator E-mail address.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Administrator E-mail address retrieved or to be set.</param>
        public static CALLALIO_ERROR GetSmtpAdminEmailAddress(int Handle, ref string val)
        {
            val = "";

            byte[] _val = new byte[MAX_BUF_MIDDLE];
            int _size = 0;

            CALLALIO_ERROR ret;
            ret = helper.MapErrCode(Proxy.sncwGetSmtpAdminEmailAddress(Handle, _val, _val.Length, ref _size));
            if (ret != CALLALIO_ERROR.SNCEC_NOERROR)
            {
                return ret;
            }

            val = helper.GetStringFromBuffer(_val, _size);
            return CALLALIO_ERROR.SNCEC_NOERROR;
        }

        /// <summary>
        /// Sets the administrator e-mail address.
        /// </summary>
        public static CALLALIO_ERROR SetSmtpAdminEmailAddress(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetSmtpAdminEmailAddress(Handle, val));
        }

        /// <summary>
        /// Get and set subject template.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Subject template retrieved or to be set.</param>
        public static CALLALIO_ERROR GetSmtpSubjectTemplate(int Handle, ref string val)
        {
            val = "";

            // Templates use the large buffer, unlike addresses and names.
            byte[] _val = new byte[MAX_BUF_LARGE];
            int _size = 0;

            CALLALIO_ERROR ret;
            ret = helper.MapErrCode(Proxy.sncwGetSmtpSubjectTemplate(Handle, _val, _val.Length, ref _size));
            if (ret != CALLALIO_ERROR.SNCEC_NOERROR)
            {
                return ret;
            }

            val = helper.GetStringFromBuffer(_val, _size);
            return CALLALIO_ERROR.SNCEC_NOERROR;
        }

        /// <summary>
        /// Sets the subject template.
        /// </summary>
        public static CALLALIO_ERROR SetSmtpSubjectTemplate(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetSmtpSubjectTemplate(Handle, val));
        }

        /// <summary>
        /// Get and set SMTP message template.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Message template retrieved  or to be set.</param>
        public static CALLALIO_ERROR GetSmtpMessageTemplate(int Handle, ref string val)
        {
            val = "";

            // Message templates also use the large buffer.
            byte[] _val = new byte[MAX_BUF_LARGE];
            int _size = 0;

            CALLALIO_ERROR ret;
            ret = helper.MapErrCode(Proxy.sncwGetSmtpMessageTemplate(Handle, _val, _val.Length, ref _size));
            if (ret != CALLALIO_ERROR.SNCEC_NOERROR)
            {
                return ret;
            }

            val = helper.GetStringFromBuffer(_val, _size);
            return CALLALIO_ERROR.SNCEC_NOERROR;
        }

        /// <summary>
        /// Sets the message template.
        /// </summary>
        public static CALLALIO_ERROR SetSmtpMessageTemplate(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetSmtpMessageTemplate(Handle, val));
        }

        /// <summary>
        /// Set all of SMTP settings to default.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        public static CALLALIO_ERROR SetSmtpClearSequence(int Handle)
        {
            // Resets every SMTP setting at once, including server, addresses and templates.
            return helper.MapErrCode(Proxy.sncwSetSmtpClearSequence(Handle));
        }

        /// <summary>
        /// Get and set SMTP alarm temporary image file attached function.
	    /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Attachment of alarm temporary image file is enable or disable retrieved or to be set.</param>
        public static CALLALIO_ERROR GetSmtpAlarmFileAttachment(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetSmtpAlarmFileAttachment(Handle, ref val));
        }

        /// <summary>
        /// Enables or disables attaching the alarm temporary image file.
        /// </summary>
        public static CALLALIO_ERROR SetSmtpAlarmFileAttachment(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetSmtpAlarmFileAttachment(Handle, val));
        }


        /// <summary>
        /// Get Range of Alarm Output ID.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Range of ID (Structure type).</param>
        public static CALLALIO_ERROR IdRangeAlarmOutput(int Handle, ref RangeUint val)
        {
            // Use the returned range to pick valid output port IDs for the AlarmOutput methods.
            return helper.MapErrCode(Proxy.sncwIdRangeAlarmOutput(Handle, ref val));
        }

        /// <summary>
        /// Get and set alarm output function.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Alarm output function retrieved or to be set.</param>
        public static CALLALIO_ERROR GetAlarmOutputFunction(int Handle, uint id, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetAlarmOutputFunction(Handle, id, ref val));
        }

        /// <summary>
        /// Enables or disables the alarm output function of the given port.
        /// </summary>
        public static CALLALIO_ERROR SetAlarmOutputFunction(int Handle, uint id, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetAlarmOutputFunction(Handle, id, val));
        }

        /// <summary>
        /// Get available alarm output trigger modes.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Trigger mode options (bit OR expression of ALARM_TRIGGER_MODE enumeration type).</param>
        public static CALLALIO_ERROR OptionsAlarmOutputTriggerMode(int Handle, uint id, ref uint val)
        {
            // A bit mask of ALARM_TRIGGER_MODE values available for this port.
            return helper.MapErrCode(Proxy.sncwOptionsAlarmOutputTriggerMode(Handle, id, ref val));
        }

        /// <summary>
        /// Get alarm output trigger mode.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Trigger mode retrieved.</param>
        public static CALLALIO_ERROR GetAlarmOutputTriggerMode(int Handle, uint id, ref ALARM_TRIGGER_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetAlarmOutputTriggerMode(Handle, id, ref val));
        }

        /// <summary>
        /// Set alarm output trigger mode.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Trigger mode to be set.</param>
        public static CALLALIO_ERROR SetAlarmOutputTriggerMode(int Handle, uint id, ALARM_TRIGGER_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetAlarmOutputTriggerMode(Handle, id, val));
        }

        /// <summary>
        /// Get linkage of the external output signal and the sensor shading function.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id1">Output port ID.</param>
        /// <param name="id2">Sensor ID.</param>
        /// <param name="val">Sensor shading linkage retrieved.</param>
        public static CALLALIO_ERROR GetAlarmOutputOnSensor(int Handle, uint id1, uint id2, ref bool val)
        {
            // id1 selects the output port and id2 the sensor; keep the order.
            return helper.MapErrCode(Proxy.sncwGetAlarmOutputOnSensor(Handle, id1, id2, ref val));
        }

        /// <summary>
        /// Set linkage of the external output signal and the sensor shading function.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id1">Output port ID.</param>
        /// <param name="id2">Sensor ID.</param>
        /// <param name="val">Sensor shading linkage to be set.</param>
        public static CALLALIO_ERROR SetAlarmOutputOnSensor(int Handle, uint id1, uint id2, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetAlarmOutputOnSensor(Handle, id1, id2, val));
        }

        /// <summary>
        /// Get available period modes.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Available period modes (bit OR expression of PERIOD_MODE enumeration type).</param>
        public static CALLALIO_ERROR OptionsAlarmOutputPeriodMode(int Handle, uint id, ref uint val)
        {
            // A bit mask of PERIOD_MODE values available for this port.
            return helper.MapErrCode(Proxy.sncwOptionsAlarmOutputPeriodMode(Handle, id, ref val));
        }

        /// <summary>
        /// Get period mode of alarm output.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Period mode of alarm output retrieved.</param>
        public static CALLALIO_ERROR GetAlarmOutputPeriodMode(int Handle, uint id, ref PERIOD_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetAlarmOutputPeriodMode(Handle, id, ref val));
        }

        /// <summary>
        /// Set period mode of alarm output.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Period mode of alarm output to be set.</param>
        public static CALLALIO_ERROR SetAlarmOutputPeriodMode(int Handle, uint id, PERIOD_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetAlarmOutputPeriodMode(Handle, id, val));
        }

        /// <summary>
        /// Get ON period of alarm output weekly schedule.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID</param>
        /// <param name="val">Weekly schedule retrieved.</param>
        public static CALLALIO_ERROR GetAlarmOutputPeriodWeeklySchedule(int Handle, uint id, ref WeeklyScheduleType val)
        {
            return helper.MapErrCode(Proxy.sncwGetAlarmOutputPeriodWeeklySchedule(Handle, id, ref val));
        }

        /// <summary>
        /// Set ON period of alarm output weekly schedule.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Weekly schedule to be set.</param>
        public static CALLALIO_ERROR SetAlarmOutputPeriodWeeklySchedule(int Handle, uint id, WeeklyScheduleType val)
        {
            // The native call receives this method's parameter by reference; the caller's variable
            // itself is never passed.
            return helper.MapErrCode(Proxy.sncwSetAlarmOutputPeriodWeeklySchedule(Handle, id, ref val));
        }

        /// <summary>
        /// Get available duration options.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Available duration time (Structure type).</param>
        public static CALLALIO_ERROR OptionsAlarmOutputDuration(int Handle, uint id, ref RangeUint val)
        {
            // The returned range bounds the values accepted by SetAlarmOutputDuration.
            return helper.MapErrCode(Proxy.sncwOptionsAlarmOutputDuration(Handle, id, ref val));
        }

        /// <summary>
        /// Get duration of alarm output.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Duration time(x10) of alarm output retrieved.</param>
        public static CALLALIO_ERROR GetAlarmOutputDuration(int Handle, uint id, ref uint val)
        {
            // The value is in the same scaled units as the range from OptionsAlarmOutputDuration.
            return helper.MapErrCode(Proxy.sncwGetAlarmOutputDuration(Handle, id, ref val));
        }

        /// <summary>
        /// Set duration of alarm output.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Duration time(x10) of alarm output to be set.</param>
        public static CALLALIO_ERROR SetAlarmOutputDuration(int Handle, uint id, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetAlarmOutputDuration(Handle, id, val));
        }

        /// <summary>
        /// Get ON period of timer output weekly schedule.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Weekly schedule retrieved.</param>
        public static CALLALIO_ERROR GetAlarmOutputTimerWeeklySchedule(int Handle, uint id, ref WeeklyScheduleType val)
        {
            return helper.MapErrCode(Proxy.sncwGetAlarmOutputTimerWeeklySchedule(Handle, id, ref val));
        }

        /// <summary>
        /// Set ON period of timer output weekly schedule.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Weekly schedule to be set.</param>
        public static CALLALIO_ERROR SetAlarmOutputTimerWeeklySchedule(int Handle, uint id, WeeklyScheduleType val)
        {
            // Passed by reference from this method's parameter, as in the other schedule setters.
            return helper.MapErrCode(Proxy.sncwSetAlarmOutputTimerWeeklySchedule(Handle, id, ref val));
        }

        /// <summary>
        /// Get enable of manual external output signal transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Signal transmission retrieved.</param>
        public static CALLALIO_ERROR GetAlarmOutputManualFunction(int Handle, uint id, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetAlarmOutputManualFunction(Handle, id, ref val));
        }

        /// <summary>
        /// Set enable of manual external output signal transmission.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="id">Output port ID.</param>
        /// <param name="val">Signal transmission to be set.</param>
        public static CALLALIO_ERROR SetAlarmOutputManualFunction(int Handle, uint id, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetAlarmOutputManualFunction(Handle, id, val));
        }

        /// <summary>
        /// Get and set image memory function.
	    /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Image memory function is enable or disable retrieved or to be set.</param>
        public static CALLALIO_ERROR GetImageMemoryFunction(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetImageMemoryFunction(Handle, ref val));
        }

        /// <summary>
        /// Enables or disables the image memory function.
        /// </summary>
        public static CALLALIO_ERROR SetImageMemoryFunction(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetImageMemoryFunction(Handle, val));
        }

        /// <summary>
        /// Print available SUFFIX functions.
	    /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Available SUFFIX modes (Bit OR expression of OUTPUT_SUFFIX_MODE enumeration type).</param>
        public static CALLALIO_ERROR OptionsImageMemorySuffixMode(int Handle, ref uint val)
        {
            // A bit mask of OUTPUT_SUFFIX_MODE values for image memory.
            return helper.MapErrCode(Proxy.sncwOptionsImageMemorySuffixMode(Handle, ref val));
        }

        /// <summary>
        /// Get SUFFIX mode of image memory.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">SUFFIX mode retrieved.</param>
        public static CALLALIO_ERROR GetImageMemorySuffixMode(int Handle, ref OUTPUT_SUFFIX_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetImageMemorySuffixMode(Handle, ref val));
        }

        /// <summary>
        /// Set SUFFIX mode of image memory.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">SUFFIX mode to be set.</param>
        public static CALLALIO_ERROR SetImageMemorySuffixMode(int Handle, OUTPUT_SUFFIX_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetImageMemorySuffixMode(Handle, val));
        }

        /// <summary>
        /// Print drivers available as image memory function.
	    /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Available extended driver types (Bit OR expression of DRIVER_TYPE enumeration type).</param>
        public static CALLALIO_ERROR OptionsImageMemoryDriver(int Handle, ref uint val)
        {
            // A bit mask of DRIVER_TYPE values usable for image memory.
            return helper.MapErrCode(Proxy.sncwOptionsImageMemoryDriver(Handle, ref val));
        }

        /// <summary>
        /// Get and set driver of image memory.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Driver of image memory retrieved or to be set.</param>
        public static CALLALIO_ERROR GetImageMemoryDriver(int Handle, ref DRIVER_TYPE val)
        {
            return helper.MapErrCode(Proxy.sncwGetImageMemoryDriver(Handle, ref val));
        }
        /// <summary>
        /// Sets the image memory driver; pick a value offered by OptionsImageMemoryDriver.
        /// </summary>
        public static CALLALIO_ERROR SetImageMemoryDriver(int Handle, DRIVER_TYPE val)
        {
            return helper.MapErrCode(Proxy.sncwSetImageMemoryDriver(Handle, val));
        }

        /// <summary>
        /// Print name of image memory.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Name of image memory retrieved.</param>
        public static CALLALIO_ERROR GetImageMemoryAssignedName(int Handle, ref string val)
        {
            // Cleared first so any error return leaves an empty string.
            val = "";

            byte[] _val = new byte[MAX_BUF_SMALL];
            int _size = 0;

            CALLALIO_ERROR ret;
            // The small buffer bounds the name; the reported size limits the text that is read
            // out.
            ret = helper.MapErrCode(Proxy.sncwGetImageMemoryAssignedName(Handle, _val, _val.Length, ref _size));
            if (ret != CALLALIO_ERROR.SNCEC_NOERROR)
            {
                return ret;
            }

            val = helper.GetStringFromBuffer(_val, _size);
            return CALLALIO_ERROR.SNCEC_NOERROR;
        }

        /// <summary>
        /// Set name of image memory.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Name of image memory to be set.</param>
        public static CALLALIO_ERROR SetImageMemoryAssignedName(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetImageMemoryAssignedName(Handle, val));
        }

        /// <summary>
        /// Clear set data of image memory.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        public static CALLALIO_ERROR SetImageMemoryClearSequence(int Handle)
        {
            return helper.MapErrCode(Proxy.sncwSetImageMemoryClearSequence(Handle));
        }

        /// <summary>
        /// Get and set overwriting of image memory data.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Enable or disable overwriting of image memory data retrieved or to be set.</param>
        public static CALLALIO_ERROR GetImageMemoryOverwrite(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetImageMemoryOverwrite(Handle, ref val));
        }

        /// <summary>
        /// Enables or disables overwriting of image memory data.
        /// </summary>
        public static CALLALIO_ERROR SetImageMemoryOverwrite(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetImageMemoryOverwrite(Handle, val));
        }

        /// <summary>
        /// Get and set alarm display for remaining capacity image memory.
        /// </summary>
        /// <returns></returns>
        /// <param name="Handle">Device handle.</param>
        /// <param name="val">Enable or disable alarm display for remaining capacity of image memory retrieved or to be set.</param>
        public static CALLALIO_ERROR GetImageMemoryCapacityWarning(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetImageMemoryCapacityWarning(Handle, ref val));
        }

        /// <summary>
        /// Enables or disables the remaining-capacity alarm display.
        /// </summary>
        public static CALLALIO_ERROR SetImageMemoryCapacityWarning(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetImageMemoryCapacityWarning(Handle, val));
        }
    }
}
