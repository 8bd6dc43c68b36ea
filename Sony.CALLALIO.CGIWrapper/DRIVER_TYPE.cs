/*
 * Three driver slots, numbered a_slot 0, b_slot 1, builtin 2.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum DRIVER_TYPE
	{
		DRIVER_TYPE_a_slot,
		DRIVER_TYPE_b_slot,
		DRIVER_TYPE_builtin
	}
}
