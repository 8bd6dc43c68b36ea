using System;
using System.Runtime.InteropServices;

namespace Sony.CALLALIO.Core
{
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
    public struct ClientCertCallbackData
    {
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
        public string FriendlyName; // returned from callback
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
        public string SubjectName; // returned from callback
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
        public string IssuerName; // returned from callback
        /// <summary>
        /// Values use the Windows FILETIME scale, so DateTime.FromFileTimeUtc converts them.
        /// </summary>
        public Int64 NotBefore; // returned from callback. in 100-nanosecond intervals since January 1, 1601 (UTC)
        public Int64 NotAfter; // returned from callback. in 100-nanosecond intervals since January 1, 1601 (UTC)
    }

    /// <summary>
    /// Called for certificate problems during server checks; returning true ignores that error,
    /// false ends authentication at once.
    /// </summary>
    public delegate bool SSL_AUTH_CALLBACK(SSL_AUTH_ERROR err, string subject_name, int depth, IntPtr param);
    // param[in] : SnccSetSSLInfo(): ServerAuthProfile.AuthCallback @ref SSL_AUTH_CALLBACK
    // param[in] : SSL_AUTH_CALLBACK(): ServerAuthProfile.AuthCallbackParam
    // subject_name[in] : NULL(err == SSL_AE_OK), the subject name of the certificate
    // => SSL_AUTH_ERROR err
    //    [in] : The authentication error
    // => SSL_AUTH_CALLBACK(): return value
    //    [out] : Ignore or not
    //    true: ignore, false: not ignore, then terminate authentication immediately

    public delegate int CLIENT_CERT_CALLBACK([In, Out, MarshalAs(UnmanagedType.LPArray, SizeParamIndex = 1)] ClientCertCallbackData[] data, int array_size, IntPtr param);
    // data[out] : Array of certificate data with private key.
    // array_size[in] : The size of the array. If the array is not enough to store the data, copy what you can and return the actual size.
    // param[in] : SnccSetSSLInfo(): ClientAuthProfile.ClientCertCallback @ref CLIENT_CERT_CALLBACK
    // param[in] : CLIENT_CERT_CALLBACK(): ClientAuthProfile.ClientCertCallbackParam
    // => CLIENT_CERT_CALLBACK(): return value
    //    [out] : Size of data
    //    when returns less than or equal to 0, call snccSetSSLInfo() for reset
}
