/*
 * Single codec only, with no pairs or off: jpeg 0, mpeg4 1, h264 2.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum IMAGE_CODEC_TYPE
	{
		IMAGE_CODEC_TYPE_jpeg,
		IMAGE_CODEC_TYPE_mpeg4,
		IMAGE_CODEC_TYPE_h264
	}
}
