/*
 * Offers two rendering choices, offscreen and overlay, with the values 0 and 1.
 */
namespace Sony.CALLALIO.StreamLib
{
    public enum RENDERINGTYPE
    {
        RT_OFFSCREEN,
        RT_OVERLAY
    }
}
