/*
 * Access limit action: allow is 0 and the default, deny is 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum IP_LIMIT_POLICY
	{
		IP_LIMIT_POLICY_allow,
		IP_LIMIT_POLICY_deny
	}
}
