/*
 * Same address, mask, protocol, port and no fields as IpFilterRule, but with a uint value in place
 * of a policy.
 */
using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.CGIWrapper
{
	public struct IpMangleRule
	{
		public IpAddress ip;

		public uint mask;

		public PROTOCOL_TYPE protocol;

		public ushort port;

		public uint value;

		public uint no;
	}
}
