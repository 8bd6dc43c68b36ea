/*
 * Filter rule action: allow is 0 and the default, deny is 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum IP_FILTER_RULE_POLICY
	{
		IP_FILTER_RULE_POLICY_allow,
		IP_FILTER_RULE_POLICY_deny
	}
}
