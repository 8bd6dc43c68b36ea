/*
 * Focus mode is either auto (0, the default) or manual (1).
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum FOCUS_MODE_TYPE
	{
		FOCUS_MODE_TYPE_auto,
		FOCUS_MODE_TYPE_manual
	}
}
