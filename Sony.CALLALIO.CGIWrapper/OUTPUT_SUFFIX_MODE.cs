/*
 * Output suffix choices, numbered none 0, date 1, sequence_number 2.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum OUTPUT_SUFFIX_MODE
	{
		OUTPUT_SUFFIX_MODE_none,
		OUTPUT_SUFFIX_MODE_date,
		OUTPUT_SUFFIX_MODE_sequence_number
	}
}
