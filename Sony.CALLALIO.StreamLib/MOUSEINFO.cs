/*
 * Carries a draw type and draw event together with start and end coordinates.
 */
namespace Sony.CALLALIO.StreamLib
{
    public struct MOUSEINFO
    {
        public DRAWTYPE DType;
        public DRAWEVENT DEvent;
        public int StartX;
        public int StartY;
        public int EndX;
        public int EndY;
    };
}
