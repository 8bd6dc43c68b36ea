/*
 * Pairs a VIDEOCODEC value with an integer width and height.
 */
using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.StreamLib
{
    public struct VIDEOCODECINFO
    {
        public VIDEOCODEC Codec;
        public int Width;
        public int Height;
    }
}
