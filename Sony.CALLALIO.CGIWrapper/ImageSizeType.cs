/*
 * Image dimensions held as signed ints, so zero or negative sizes can be represented.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public struct ImageSizeType
	{
		public int width;

		public int height;
	}
}
