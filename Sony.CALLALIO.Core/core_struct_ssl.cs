/*
 * Managed mirrors of the native SSL settings. The enums cover the authentication mode, the
 * certificate store, the certificate file format and the authentication error codes. The
 * sequential-layout structs are embedded in SSLINFO, which Core.SetSSLInfo and
 * Core.GetSSLInfoSetting pass by reference to the native library. SSL_SERVER_AUTH and
 * SSL_CLIENT_AUTH also carry callback delegates, which native code calls during authentication
 * with the matching param pointer.
 */
using System;
using System.Runtime.InteropServices;

namespace Sony.CALLALIO.Core
{
    public enum SSL_AUTH_MODE
    {
        SAM_NONE = 0,
        SAM_PEER = 1,
    };

    /// <summary>
    /// The values are sparse, with no 1, no 17 and nothing between 44 and 62, so they must not be
    /// treated as contiguous when looping or indexing. SSL_AUTH_CALLBACK receives one of these, and
    /// Core.SSLAddIgnoreError takes one to record in an SSL_IGNORE_AUTH_ERROR.
    /// </summary>
    public enum SSL_AUTH_ERROR
    {
        SSL_AE_OK = 0,
        SSL_AE_UNABLE_TO_GET_ISSUER_CERT = 2,
        SSL_AE_UNABLE_TO_GET_CRL = 3,
        SSL_AE_UNABLE_TO_DECRYPT_CERT_SIGNATURE = 4,
        SSL_AE_UNABLE_TO_DECRYPT_CRL_SIGNATURE = 5,
        SSL_AE_UNABLE_TO_DECODE_ISSUER_PUBLIC_KEY = 6,
        SSL_AE_CERT_SIGNATURE_FAILURE = 7,
        SSL_AE_CRL_SIGNATURE_FAILURE = 8,
        SSL_AE_CERT_NOT_YET_VALID = 9,
        SSL_AE_CERT_HAS_EXPIRED = 10,
        SSL_AE_CRL_NOT_YET_VALID = 11,
        SSL_AE_CRL_HAS_EXPIRED = 12,
        SSL_AE_ERROR_IN_CERT_NOT_BEFORE_FIELD = 13,
        SSL_AE_ERROR_IN_CERT_NOT_AFTER_FIELD = 14,
        SSL_AE_ERROR_IN_CRL_LAST_UPDATE_FIELD = 15,
        SSL_AE_ERROR_IN_CRL_NEXT_UPDATE_FIELD = 16,
        SSL_AE_DEPTH_ZERO_SELF_SIGNED_CERT = 18,
        SSL_AE_SELF_SIGNED_CERT_IN_CHAIN = 19,
        SSL_AE_UNABLE_TO_GET_ISSUER_CERT_LOCALLY = 20,
        SSL_AE_UNABLE_TO_VERIFY_LEAF_SIGNATURE = 21,
        SSL_AE_CERT_CHAIN_TOO_LONG = 22,
        SSL_AE_CERT_REVOKED = 23,
        SSL_AE_INVALID_CA = 24,
        SSL_AE_PATH_LENGTH_EXCEEDED = 25,
        SSL_AE_INVALID_PURPOSE = 26,
        SSL_AE_CERT_UNTRUSTED = 27,
        SSL_AE_CERT_REJECTED = 28,
        SSL_AE_SUBJECT_ISSUER_MISMATCH = 29,
        SSL_AE_AKID_SKID_MISMATCH = 30,
        SSL_AE_AKID_ISSUER_SERIAL_MISMATCH = 31,
        SSL_AE_KEYUSAGE_NO_CERTSIGN = 32,
        SSL_AE_UNABLE_TO_GET_CRL_ISSUER = 33,
        SSL_AE_UNHANDLED_CRITICAL_EXTENSION = 34,
        SSL_AE_KEYUSAGE_NO_CRL_SIGN = 35,
        SSL_AE_UNHANDLED_CRITICAL_CRL_EXTENSION = 36,
        SSL_AE_INVALID_NON_CA = 37,
        SSL_AE_PROXY_PATH_LENGTH_EXCEEDED = 38,
        SSL_AE_KEYUSAGE_NO_DIGITAL_SIGNATURE = 39,
        SSL_AE_PROXY_CERTIFICATES_NOT_ALLOWED = 40,
        SSL_AE_INVALID_EXTENSION = 41,
        SSL_AE_INVALID_POLICY_EXTENSION = 42,
        SSL_AE_NO_EXPLICIT_POLICY = 43,
        SSL_AE_UNNESTED_RESOURCE = 44,
        SSL_AE_CN_NO_MATCH = 62,
        SSL_AE_OTHERS = 63,
    };

    /// <summary>
    /// Two 32-bit words, 64 mask bits in all, which Core.SSLAddIgnoreError updates in place through
    /// the native library. The order of MaskBitsL then MaskBitsH is part of the native layout and
    /// must not change.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct SSL_IGNORE_AUTH_ERROR
    {
        public uint MaskBitsL;
        public uint MaskBitsH;
    }

    public enum SSL_CERT_STORE
    {
        SCS_USE_SYSTEM = 0, // Use System Internal Store.
        SCS_USE_CERT_FILE = 1, // Use files (ClientCertFile/RootCertChainFile)
        SCS_USE_BOTH = 2, // Use both System Internal Store and files.
    }

    public enum SSL_CERT_FILE_FORMAT
    {
        SCFF_PEM = 0, // PEM format file
        SCFF_PKCS12 = 1, // PKCS#12 format file
    }
    
    /// <summary>
    /// Each ByValTStr field is an inline 256-byte ANSI buffer, so a longer string is cut short to
    /// leave room for the terminator, and the field order must match the native struct. The
    /// delegate is marshaled as a function pointer, so the caller must keep ClientCertCallback
    /// referenced for as long as native code may call it.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
    public struct SSL_CLIENT_AUTH
    {
        public SSL_CERT_STORE ClientCertStore;
        public SSL_CERT_FILE_FORMAT ClientCertFileFormat;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
        public string ClientCertFile; // Use when format is SCFF_PEM. Ignored when format is SCFF_PKCS12
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
        public string ClientCertKeyFile; // Use when format is SCFF_PEM. Ignored when format is SCFF_PKCS12
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
        public string ClientCertPassword;
        public CLIENT_CERT_CALLBACK ClientCertCallback;
        public IntPtr ClientCertCallbackParam;
    }

    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
    public struct SSL_SERVER_AUTH
    {
        public SSL_AUTH_MODE AuthMode;
        public SSL_IGNORE_AUTH_ERROR IgnoreAuthError;
        public SSL_AUTH_CALLBACK AuthCallback;
        public IntPtr AuthCallbackParam;
        public SSL_CERT_STORE RootCertStore;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
        public string RootCertChainFile;
    };

}
