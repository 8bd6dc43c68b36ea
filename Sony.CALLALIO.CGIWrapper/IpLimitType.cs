/*
 * Address and mask paired with an allow or deny policy for limiting access.
 */
using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.CGIWrapper
{
	public struct IpLimitType
	{
		public IpAddress ip;

		public uint mask;

		public IP_LIMIT_POLICY policy;
	}
}
