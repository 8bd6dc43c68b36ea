/*
 * Focus commands, numbered near 0, far 1, auto_focus 2.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum FOCUS_TYPE
	{
		FOCUS_TYPE_near,
		FOCUS_TYPE_far,
		FOCUS_TYPE_auto_focus
	}
}
