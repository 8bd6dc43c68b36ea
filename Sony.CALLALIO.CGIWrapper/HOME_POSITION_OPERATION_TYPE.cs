/*
 * Home position operations, numbered set 0, reset 1, recall 2, ptz_recall 3.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum HOME_POSITION_OPERATION_TYPE
	{
		HOME_POSITION_OPERATION_TYPE_set,
		HOME_POSITION_OPERATION_TYPE_reset,
		HOME_POSITION_OPERATION_TYPE_recall,
		HOME_POSITION_OPERATION_TYPE_ptz_recall
	}
}
