/*
 * Single emergency type, smtp_alarm, which is also the default value 0.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum EMERGENCY_TYPE
	{
		EMERGENCY_TYPE_smtp_alarm
	}
}
