/*
 * Factory reset kind: soft is 0 and the default, hard is 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum FACTORY_DEFAULT
	{
		FACTORY_DEFAULT_soft,
		FACTORY_DEFAULT_hard
	}
}
