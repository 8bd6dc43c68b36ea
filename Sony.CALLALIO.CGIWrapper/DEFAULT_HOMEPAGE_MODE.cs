/*
 * Three default homepage choices, numbered default 0, userset 1, custom 2.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum DEFAULT_HOMEPAGE_MODE
	{
		DEFAULT_HOMEPAGE_MODE_default,
		DEFAULT_HOMEPAGE_MODE_userset,
		DEFAULT_HOMEPAGE_MODE_custom
	}
}
