/*
 * Codec selection, numbered 0–9. Single codecs jpeg, mpeg4 and h264 are 0–2, and ordered pairs are
 * 3–8, so jpeg_mpeg4 (3) differs from mpeg4_jpeg (4). Off is 9.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum IMAGE_CODEC
	{
		IMAGE_CODEC_jpeg,
		IMAGE_CODEC_mpeg4,
		IMAGE_CODEC_h264,
		IMAGE_CODEC_jpeg_mpeg4,
		IMAGE_CODEC_mpeg4_jpeg,
		IMAGE_CODEC_jpeg_h264,
		IMAGE_CODEC_h264_jpeg,
		IMAGE_CODEC_mpeg4_h264,
		IMAGE_CODEC_h264_mpeg4,
		IMAGE_CODEC_off
	}
}
