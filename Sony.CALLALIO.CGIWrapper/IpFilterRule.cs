/*
 * One filter entry: an address with mask, a protocol and port, an allow or deny policy, and a no
 * field.
 */
using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.CGIWrapper
{
	public struct IpFilterRule
	{
		public IpAddress ip;

		public uint mask;

		public PROTOCOL_TYPE protocol;

		public ushort port;

		public IP_FILTER_RULE_POLICY policy;

		public uint no;
	}
}
