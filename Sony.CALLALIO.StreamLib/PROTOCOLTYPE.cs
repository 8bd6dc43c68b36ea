/*
 * Enumerates three transport choices, HTTP, HTTPS and RTP over UDP, valued 0 to 2.
 */
namespace Sony.CALLALIO.StreamLib
{
    public enum PROTOCOLTYPE
    {
        PT_HTTP,
        PT_HTTPS,
        PT_RTP_OVER_UDP
    }
}
