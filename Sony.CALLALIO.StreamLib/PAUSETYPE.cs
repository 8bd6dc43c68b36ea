/*
 * Enumerates three pause modes, valued 0 to 2 in declared order.
 */
namespace Sony.CALLALIO.StreamLib
{
    public enum PAUSETYPE
    {
        PAUSE_RESTART,
        PAUSE_AUDIO,
        PAUSE_AUDIO_VIDEO
    }
}
