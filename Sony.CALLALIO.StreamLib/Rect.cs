/*
 * Pins four ints at byte offsets 0, 4, 8 and 12, giving a fixed 16-byte left, top, right, bottom
 * layout.
 */
using System.Runtime.InteropServices;

namespace Sony.CALLALIO.StreamLib
{
    [StructLayout(LayoutKind.Explicit)]
    public struct Rect
    {
        [FieldOffset(0)]
        public int left;
        [FieldOffset(4)]
        public int top;
        [FieldOffset(8)]
        public int right;
        [FieldOffset(12)]
        public int bottom;
    }
}
