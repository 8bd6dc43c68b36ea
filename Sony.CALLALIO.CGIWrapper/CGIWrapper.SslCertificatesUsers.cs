/*
 * Wraps native Proxy calls that read and write device settings as static methods on the partial
 * CGIWrapper class. By name, they cover notification, user URL paths, drives, recall and reset,
 * SSL and certificates, Dot1x, accounts, viewer authentication and per-stream image settings. Each
 * method forwards its handle and arguments to one matching Proxy call and passes the native return
 * through helper.MapErrCode. String getters let the native call fill a byte buffer and report a
 * size, and build the string only after success. List getters receive a native pointer and element
 * count and copy each element into a new managed list; nothing is kept between calls.
 */
namespace Sony.CALLALIO.CGIWrapper
{
    using System;
    using System.Runtime.InteropServices;
    using Sony.CALLALIO.CommonDef;

    public partial class CGIWrapper
    {
        /// <summary>
        /// Setters pass the managed string straight to the native call, and the result is only
        /// mapped to CALLALIO_ERROR.
        /// </summary>
        public static CALLALIO_ERROR SetHttpIpNotifyUrl(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetHttpIpNotifyUrl(Handle, val));
        }

        /// <summary>
        /// Options methods hand back the raw uint the native call writes into val. Nothing here
        /// decodes it, so the caller must interpret the value itself.
        /// </summary>
        public static CALLALIO_ERROR OptionsHttpIpNotifyMethod(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsHttpIpNotifyMethod(Handle, ref val));
        }

        /// <summary>
        /// The native call writes the enum value straight through the ref parameter. Unlike the
        /// string getters, val is not reset first, so after a failed call the caller should not
        /// rely on it.
        /// </summary>
        public static CALLALIO_ERROR GetHttpIpNotifyMethod(int Handle, ref HTTP_METHOD val)
        {
            return helper.MapErrCode(Proxy.sncwGetHttpIpNotifyMethod(Handle, ref val));
        }

        /// <summary>
        /// The enum value is passed through with no range check here, so an undefined value reaches
        /// the native call unchanged.
        /// </summary>
        public static CALLALIO_ERROR SetHttpIpNotifyMethod(int Handle, HTTP_METHOD val)
        {
            return helper.MapErrCode(Proxy.sncwSetHttpIpNotifyMethod(Handle, val));
        }

        /// <summary>
        /// val is cleared before anything else, so a failed call hands the caller an empty string
        /// rather than its old value.
        /// </summary>
        public static CALLALIO_ERROR GetUserUrlPathRoot(int Handle, ref string val)
        {
            val = "";
            // The buffer holds MAX_BUF_SMALL bytes, and its length travels with it so the native
            // call knows how much it may write. size starts at 0 and is filled in by the call.
            byte[] buf = new byte[MAX_BUF_SMALL]; 
            int	size = 0;

            // Any mapped result other than OK returns at once, leaving val as the empty string set
            // above.
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetUserUrlPathRoot(Handle, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            // The string is built only after success, from the buffer and the size the native call
            // reported rather than the full buffer length.
            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// Follows the same clear, fill and convert pattern as GetUserUrlPathRoot, with its own
        /// native call.
        /// </summary>
        public static CALLALIO_ERROR GetUserUrlPath(int Handle, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetUserUrlPath(Handle, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// No length or content check is made on val before it goes to the native call.
        /// </summary>
        public static CALLALIO_ERROR SetUserUrlPath(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetUserUrlPath(Handle, val));
        }

        /// <summary>
        /// Like the Options methods, SupportTypes methods return only a raw uint that this code
        /// does not interpret.
        /// </summary>
        public static CALLALIO_ERROR SupportTypesDriverType(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwSupportTypesDriverType(Handle, ref val));
        }

        /// <summary>
        /// The drive type selects what is queried. The result comes back as text built from the
        /// buffer and is not parsed into a number here, so callers must parse it if they need one.
        /// </summary>
        public static CALLALIO_ERROR GetDriverFreeSpace(int Handle, DRIVER_TYPE type, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetDriverFreeSpace(Handle, type, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// The Options and Set calls are independent: nothing here checks a value given to
        /// SetSystemRecall against what OptionsSystemRecall returned, so any ordering is up to the
        /// caller.
        /// </summary>
        public static CALLALIO_ERROR OptionsSystemRecall(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSystemRecall(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSystemRecall(int Handle, SYSTEM_RECALL val)
        {
            return helper.MapErrCode(Proxy.sncwSetSystemRecall(Handle, val));
        }

        /// <summary>
        /// Like the other Options calls, this returns a raw uint and leaves its meaning to the
        /// caller.
        /// </summary>
        public static CALLALIO_ERROR OptionsFactoryDefault(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsFactoryDefault(Handle, ref val));
        }

        /// <summary>
        /// The reset kind is passed through unchanged, and the device's answer is mapped to
        /// CALLALIO_ERROR.
        /// </summary>
        public static CALLALIO_ERROR SetFactoryDefault(int Handle, FACTORY_DEFAULT val)
        {
            return helper.MapErrCode(Proxy.sncwSetFactoryDefault(Handle, val));
        }

        public static CALLALIO_ERROR OptionsDriverFormat(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsDriverFormat(Handle, ref val));
        }

        /// <summary>
        /// Takes the same DRIVER_TYPE that GetDriverFreeSpace uses to pick a drive, and forwards it
        /// unchecked.
        /// </summary>
        public static CALLALIO_ERROR SetDriverFormat(int Handle, DRIVER_TYPE val)
        {
            return helper.MapErrCode(Proxy.sncwSetDriverFormat(Handle, val));
        }

        /// <summary>
        /// Needs nothing beyond the handle; the mapped native result is the only output.
        /// </summary>
        public static CALLALIO_ERROR SetCaptureFullImage(int Handle)
        {
            return helper.MapErrCode(Proxy.sncwSetCaptureFullImage(Handle));
        }

        /// <summary>
        /// Follows the Options and Set pattern; the DELETE_RECALL value in the setter is not
        /// checked against these options.
        /// </summary>
        public static CALLALIO_ERROR OptionsDeleteRecall(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsDeleteRecall(Handle, ref val));
        }

        public static CALLALIO_ERROR SetDeleteRecall(int Handle, DELETE_RECALL val)
        {
            return helper.MapErrCode(Proxy.sncwSetDeleteRecall(Handle, val));
        }

        /// <summary>
        /// The SSL settings use an Options, Get and Set triple. Options yields a raw uint, Get and
        /// Set use the typed enum, and each one is a single independent native call.
        /// </summary>
        public static CALLALIO_ERROR OptionsSslMode(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSslMode(Handle, ref val));
        }

        public static CALLALIO_ERROR GetSslMode(int Handle, ref SSL_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetSslMode(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSslMode(int Handle, SSL_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetSslMode(Handle, val));
        }

        public static CALLALIO_ERROR OptionsSslProtocol(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSslProtocol(Handle, ref val));
        }

        public static CALLALIO_ERROR GetSslProtocol(int Handle, ref SSL_PROTOCOL val)
        {
            return helper.MapErrCode(Proxy.sncwGetSslProtocol(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSslProtocol(int Handle, SSL_PROTOCOL val)
        {
            return helper.MapErrCode(Proxy.sncwSetSslProtocol(Handle, val));
        }

        /// <summary>
        /// Get and Set pair for a bool. The getter writes through ref without clearing val first.
        /// </summary>
        public static CALLALIO_ERROR GetSslSessionKeyChange(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetSslSessionKeyChange(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSslSessionKeyChange(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetSslSessionKeyChange(Handle, val));
        }

        public static CALLALIO_ERROR OptionsSslCertificateMode(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSslCertificateMode(Handle, ref val));
        }

        public static CALLALIO_ERROR GetSslCertificateMode(int Handle, ref SSL_CERTIFICATE_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetSslCertificateMode(Handle, ref val));
        }

        public static CALLALIO_ERROR SetSslCertificateMode(int Handle, SSL_CERTIFICATE_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetSslCertificateMode(Handle, val));
        }

        /// <summary>
        /// Raw uint again; the security type used by the calls below is chosen by the caller, not
        /// derived from this value here.
        /// </summary>
        public static CALLALIO_ERROR SupportTypesSecurity(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwSupportTypesSecurity(Handle, ref val));
        }

        /// <summary>
        /// The security type selects which password is read. As with the other string getters, the
        /// output is empty on failure and built from the reported size on success.
        /// </summary>
        public static CALLALIO_ERROR GetPrivatePassword(int Handle, SECURITY_TYPE type, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetPrivatePassword(Handle, type, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// The new password goes to the native call unchanged, with no length or content check
        /// here.
        /// </summary>
        public static CALLALIO_ERROR SetPrivatePassword(int Handle, SECURITY_TYPE type, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetPrivatePassword(Handle, type, val));
        }

        /// <summary>
        /// Presence comes back as a bool through val, which is not reset first.
        /// </summary>
        public static CALLALIO_ERROR GetClientCertificateInstalled(int Handle, SECURITY_TYPE type, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetClientCertificateInstalled(Handle, type, ref val));
        }

        /// <summary>
        /// Each client certificate text field costs its own native call with its own MAX_BUF_SMALL
        /// buffer, so reading all four fields means four separate calls. The fields can therefore
        /// come from different device states if settings change in between.
        /// </summary>
        public static CALLALIO_ERROR GetClientCertificateIssuerDomainName(int Handle, SECURITY_TYPE type, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetClientCertificateIssuerDomainName(Handle, type, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// Same pattern as the issuer getter, reading the subject field.
        /// </summary>
        public static CALLALIO_ERROR GetClientCertificateSubjectDomainName(int Handle, SECURITY_TYPE type, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetClientCertificateSubjectDomainName(Handle, type, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// Same pattern again; the value is returned as one string, not split into parts here.
        /// </summary>
        public static CALLALIO_ERROR GetClientCertificateExtendedKeyUsage(int Handle, SECURITY_TYPE type, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetClientCertificateExtendedKeyUsage(Handle, type, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// The period is returned as text exactly as the buffer gives it; nothing here parses it
        /// into dates.
        /// </summary>
        public static CALLALIO_ERROR GetClientCertificateValidityPeriod(int Handle, SECURITY_TYPE type, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetClientCertificateValidityPeriod(Handle, type, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// Bool getter that writes through ref without clearing val first.
        /// </summary>
        public static CALLALIO_ERROR GetClientCertificateAvailability(int Handle, SECURITY_TYPE type, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetClientCertificateAvailability(Handle, type, ref val));
        }

        public static CALLALIO_ERROR GetCaCertificateInstalled(int Handle, SECURITY_TYPE type, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetCaCertificateInstalled(Handle, type, ref val));
        }

        /// <summary>
        /// The CA getters add id, which is forwarded unchecked alongside the security type to
        /// select the entry being read.
        /// </summary>
        public static CALLALIO_ERROR GetCaCertificateIssuerDomainName(int Handle, SECURITY_TYPE type, uint id, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetCaCertificateIssuerDomainName(Handle, type, id, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// Same pattern as GetCaCertificateIssuerDomainName, reading the subject field for the same
        /// type and id.
        /// </summary>
        public static CALLALIO_ERROR GetCaCertificateSubjectDomainName(int Handle, SECURITY_TYPE type, uint id, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetCaCertificateSubjectDomainName(Handle, type, id, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// Same clear, fill and convert pattern, keyed by type and id.
        /// </summary>
        public static CALLALIO_ERROR GetCaCertificateExtendedKeyUsage(int Handle, SECURITY_TYPE type, uint id, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetCaCertificateExtendedKeyUsage(Handle, type, id, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// The period comes back as raw text for the given type and id and is not parsed here.
        /// </summary>
        public static CALLALIO_ERROR GetCaCertificateValidityPeriod(int Handle, SECURITY_TYPE type, uint id, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetCaCertificateValidityPeriod(Handle, type, id, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// Takes only the handle; the mapped result is the sole output.
        /// </summary>
        public static CALLALIO_ERROR SetSslCertificateGenerate(int Handle)
        {
            return helper.MapErrCode(Proxy.sncwSetSslCertificateGenerate(Handle));
        }

        /// <summary>
        /// Here val is a uint forwarded with the security type. The wrapper attaches no meaning to
        /// it beyond passing it on.
        /// </summary>
        public static CALLALIO_ERROR SetCertificateDelete(int Handle, SECURITY_TYPE type, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetCertificateDelete(Handle, type, val));
        }

        /// <summary>
        /// Get and Set pair for a bool; the getter writes through ref without clearing val first.
        /// </summary>
        public static CALLALIO_ERROR GetDot1xWiredFunction(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetDot1xWiredFunction(Handle, ref val));
        }

        public static CALLALIO_ERROR SetDot1xWiredFunction(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetDot1xWiredFunction(Handle, val));
        }

        /// <summary>
        /// Identity getter using the same clear, fill and convert pattern as the other
        /// single-string getters.
        /// </summary>
        public static CALLALIO_ERROR GetDot1xIdentity(int Handle, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetDot1xIdentity(Handle, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// The identity string is forwarded unchecked.
        /// </summary>
        public static CALLALIO_ERROR SetDot1xIdentity(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetDot1xIdentity(Handle, val));
        }

        /// <summary>
        /// Password getter using the same buffer pattern, so the result is empty whenever the call
        /// fails.
        /// </summary>
        public static CALLALIO_ERROR GetDot1xPassword(int Handle, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetDot1xPassword(Handle, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// The password string is forwarded unchecked.
        /// </summary>
        public static CALLALIO_ERROR SetDot1xPassword(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetDot1xPassword(Handle, val));
        }

        /// <summary>
        /// Options, Get and Set triple. Set values are not checked against the options here.
        /// </summary>
        public static CALLALIO_ERROR OptionsDot1xEapMethod(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsDot1xEapMethod(Handle, ref val));
        }

        public static CALLALIO_ERROR GetDot1xEapMethod(int Handle, ref DOT1X_EAP_METHOD val)
        {
            return helper.MapErrCode(Proxy.sncwGetDot1xEapMethod(Handle, ref val));
        }

        public static CALLALIO_ERROR SetDot1xEapMethod(int Handle, DOT1X_EAP_METHOD val)
        {
            return helper.MapErrCode(Proxy.sncwSetDot1xEapMethod(Handle, val));
        }

        /// <summary>
        /// Same triple as the EAP method, with DOT1X_TLS_MODE in place of the method enum.
        /// </summary>
        public static CALLALIO_ERROR OptionsDot1xTlsMode(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsDot1xTlsMode(Handle, ref val));
        }

        public static CALLALIO_ERROR GetDot1xTlsMode(int Handle, ref DOT1X_TLS_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetDot1xTlsMode(Handle, ref val));
        }

        public static CALLALIO_ERROR SetDot1xTlsMode(int Handle, DOT1X_TLS_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetDot1xTlsMode(Handle, val));
        }

        /// <summary>
        /// The status enum is forwarded with no range check.
        /// </summary>
        public static CALLALIO_ERROR SetDot1xNetworkStatus(int Handle, DOT1X_NETWORK_STATUS val)
        {
            return helper.MapErrCode(Proxy.sncwSetDot1xNetworkStatus(Handle, val));
        }

        /// <summary>
        /// One native call fills two separate buffers, each with its own length and reported size.
        /// Both outputs are cleared first, so on failure the caller gets two empty strings, never a
        /// name without its password.
        /// </summary>
        public static CALLALIO_ERROR GetAdministrator(int Handle, ref string name, ref string pass)
        {
            name = "";
            pass = "";
            byte[] nameBuf = new byte[MAX_BUF_SMALL];
            byte[] passBuf = new byte[MAX_BUF_SMALL];
            int nameSize = 0;
            int passSize = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetAdministrator(Handle, nameBuf, nameBuf.Length, ref nameSize, passBuf, passBuf.Length, ref passSize));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            // Each string is built from its own buffer and its own size; nameSize and passSize
            // must not be swapped.
            name = helper.GetStringFromBuffer(nameBuf, nameSize);
            pass = helper.GetStringFromBuffer(passBuf, passSize);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// The native call fills the RangeUint passed by ref; the wrapper does not check or adjust
        /// it.
        /// </summary>
        public static CALLALIO_ERROR IdRangeUser(int Handle, ref RangeUint pass)
        {
            return helper.MapErrCode(Proxy.sncwIdRangeUser(Handle, ref pass));
        }

        /// <summary>
        /// Name and password travel together in one native call, so they are set as a pair.
        /// </summary>
        public static CALLALIO_ERROR SetAdministrator(int Handle, string name, string pass)
        {
            return helper.MapErrCode(Proxy.sncwSetAdministrator(Handle, name, pass));
        }

        /// <summary>
        /// Same pattern as GetAdministrator, with a third buffer and an id that is forwarded
        /// unchecked. All three outputs are cleared first and set only after OK, so they always
        /// come from the same call.
        /// </summary>
        public static CALLALIO_ERROR GetUser(int Handle, uint id, ref string name, ref string pass, ref string mode)
        {
            name = "";
            pass = "";
            mode = "";
            byte[] nameBuf = new byte[MAX_BUF_SMALL];
            byte[] passBuf = new byte[MAX_BUF_SMALL];
            byte[] modeBuf = new byte[MAX_BUF_SMALL];
            int nameSize = 0;
            int passSize = 0;
            int modeSize = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetUser(Handle, id, nameBuf, nameBuf.Length, ref nameSize, passBuf, passBuf.Length, ref passSize, modeBuf, modeBuf.Length, ref modeSize));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            name = helper.GetStringFromBuffer(nameBuf, nameSize);
            pass = helper.GetStringFromBuffer(passBuf, passSize);
            mode = helper.GetStringFromBuffer(modeBuf, modeSize);

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// All three strings and the id go to one native call without checks here.
        /// </summary>
        public static CALLALIO_ERROR SetUser(int Handle, uint id, string name, string pass, string mode)
        {
            return helper.MapErrCode(Proxy.sncwSetUser(Handle, id, name, pass, mode));
        }

        /// <summary>
        /// Get and Set pair for a bool; the getter does not clear val before the call.
        /// </summary>
        public static CALLALIO_ERROR GetViewerAuthentication(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetViewerAuthentication(Handle, ref val));
        }

        public static CALLALIO_ERROR SetViewerAuthentication(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetViewerAuthentication(Handle, val));
        }

        /// <summary>
        /// Single-string getter using the same MAX_BUF_SMALL buffer pattern, empty on failure.
        /// </summary>
        public static CALLALIO_ERROR GetViewerModeDefault(int Handle, ref string val)
        {
            val = "";
            byte[] buf = new byte[MAX_BUF_SMALL];
            int size = 0;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetViewerModeDefault(Handle, buf, buf.Length, ref size));
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            val = helper.GetStringFromBuffer(buf, size);

            return CALLALIO_ERROR.OK;
        }

        public static CALLALIO_ERROR SetViewerModeDefault(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetViewerModeDefault(Handle, val));
        }

        /// <summary>
        /// Fills a RangeUint by ref. The Ex methods below take an id that this code does not check
        /// against it.
        /// </summary>
        public static CALLALIO_ERROR IdRangeStreaming(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwIdRangeStreaming(Handle, ref val));
        }

        /// <summary>
        /// The Ex methods add an id that is forwarded unchecked to pick the target of each call.
        /// </summary>
        public static CALLALIO_ERROR OptionsImageCodecEx(int Handle, uint id, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsImageCodecEx(Handle, id, ref val));
        }

        public static CALLALIO_ERROR GetImageCodecEx(int Handle, uint id, ref IMAGE_CODEC val)
        {
            return helper.MapErrCode(Proxy.sncwGetImageCodecEx(Handle, id, ref val));
        }

        public static CALLALIO_ERROR SetImageCodecEx(int Handle, uint id, IMAGE_CODEC val)
        {
            return helper.MapErrCode(Proxy.sncwSetImageCodecEx(Handle, id, val));
        }

        /// <summary>
        /// The native call returns a pointer and a count instead of filling a managed buffer, so
        /// elements are copied out one by one.
        /// </summary>
        public static CALLALIO_ERROR OptionsImageSizeEx(int Handle, uint id, ref System.Collections.Generic.List<ImageSizeType> opts)
        {
            int count = 0;
            IntPtr pOpt = IntPtr.Zero;
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwOptionsImageSizeEx(Handle, id, ref pOpt, ref count));

            // On failure opts is left untouched, unlike the string getters, which clear their
            // output first.
            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            // A new list is built and assigned only at the end, so the caller never sees a partial
            // list; a count of 0 assigns an empty list.
            System.Collections.Generic.List<ImageSizeType> lst = new System.Collections.Generic.List<ImageSizeType>();
            for (int i = 0; i < count; ++i)
            {
                // Element i starts at pOpt plus i times the marshaled size of ImageSizeType; if
                // that size were 8 bytes, element 2 would start 16 bytes in.
                IntPtr p = (IntPtr)((uint)(int)pOpt + (i * Marshal.SizeOf(typeof(ImageSizeType))));
                // PtrToStructure copies the native bytes into a new managed ImageSizeType value.
                lst.Add((ImageSizeType)Marshal.PtrToStructure(p, typeof(ImageSizeType)));
            }

            opts = lst;

            return CALLALIO_ERROR.OK;
        }

        public static CALLALIO_ERROR GetImageSizeEx(int Handle, uint id, ref ImageSizeType val)
        {
            return helper.MapErrCode(Proxy.sncwGetImageSizeEx(Handle, id, ref val));
        }

        /// <summary>
        /// val is passed by ref to the setter as well, and this code does not check it against the
        /// options list.
        /// </summary>
        public static CALLALIO_ERROR SetImageSizeEx(int Handle, uint id, ref ImageSizeType val)
        {
            return helper.MapErrCode(Proxy.sncwSetImageSizeEx(Handle, id, ref val));
        }

        /// <summary>
        /// Same pointer-and-count pattern as OptionsImageSizeEx, with uint elements and a UIntPtr
        /// for the start address.
        /// </summary>
        public static CALLALIO_ERROR OptionsFrameRateEx(int Handle, uint id, ref System.Collections.Generic.List<uint> opts)
        {
            int count = 0;
            UIntPtr pOpt = UIntPtr.Zero;
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwOptionsFrameRateEx(Handle, id, ref pOpt, ref count));

            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            // Built fresh and assigned only after the loop, so opts changes only on success.
            System.Collections.Generic.List<uint> lst = new System.Collections.Generic.List<uint>();
            for (int i = 0; i < count; ++i)
            {
                // Marshal.SizeOf(uint) is 4, so with a count of 3 the reads fall at offsets 0, 4
                // and 8 from pOpt.
                IntPtr p = (IntPtr)((uint)pOpt + (i * Marshal.SizeOf(typeof(uint))));
                lst.Add((uint)Marshal.PtrToStructure(p, typeof(uint)));
            }

            opts = lst;

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// Reads one uint for the given id through ref without clearing it first.
        /// </summary>
        public static CALLALIO_ERROR GetFrameRateEx(int Handle, uint id, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetFrameRateEx(Handle, id, ref val));
        }

        /// <summary>
        /// The rate is forwarded unchecked; it need not be one of the values OptionsFrameRateEx
        /// listed.
        /// </summary>
        public static CALLALIO_ERROR SetFrameRateEx(int Handle, uint id, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetFrameRateEx(Handle, id, val));
        }

        /// <summary>
        /// Identical to OptionsFrameRateEx except for the native call, and the list holds the uint
        /// values as reported.
        /// </summary>
        public static CALLALIO_ERROR OptionsBitRateEx(int Handle, uint id, ref System.Collections.Generic.List<uint> opts)
        {
            int count = 0;
            UIntPtr pOpt = UIntPtr.Zero;
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwOptionsBitRateEx(Handle, id, ref pOpt, ref count));

            if (err != CALLALIO_ERROR.OK)
            {
                return err;
            }

            System.Collections.Generic.List<uint> lst = new System.Collections.Generic.List<uint>();
            for (int i = 0; i < count; ++i)
            {
                // Same 4-byte stride as the frame rate list.
                IntPtr p = (IntPtr)((uint)pOpt + (i * Marshal.SizeOf(typeof(uint))));
                lst.Add((uint)Marshal.PtrToStructure(p, typeof(uint)));
            }

            opts = lst;

            return CALLALIO_ERROR.OK;
        }

        /// <summary>
        /// Reads one uint for the given id through ref without clearing it first.
        /// </summary>
        public static CALLALIO_ERROR GetBitRateEx(int Handle, uint id, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetBitRateEx(Handle, id, ref val));
        }

        /// <summary>
        /// The rate is forwarded unchecked and need not match an entry from OptionsBitRateEx.
        /// </summary>
        public static CALLALIO_ERROR SetBitRateEx(int Handle, uint id, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetBitRateEx(Handle, id, val));
        }
    }
}
