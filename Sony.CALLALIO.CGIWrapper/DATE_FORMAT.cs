/*
 * Three date orderings, numbered in declared order: ymd 0, mdy 1, dmy 2.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum DATE_FORMAT
	{
		DATE_FORMAT_ymd,
		DATE_FORMAT_mdy,
		DATE_FORMAT_dmy
	}
}
