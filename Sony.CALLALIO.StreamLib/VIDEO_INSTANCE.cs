/*
 * Names three video instances, with UNKNOWN as the default value 0.
 */
namespace Sony.CALLALIO.StreamLib
{
    public enum VIDEO_INSTANCE
    {
        VIDEO_INSTANCE_UNKNOWN,
        VIDEO_INSTANCE_1,
        VIDEO_INSTANCE_2,
        VIDEO_INSTANCE_3
    }
}
