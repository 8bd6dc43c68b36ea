/*
 * Twelve alarm sources for edge storage. They run from none (0) through sensor1–sensor4 (1–4),
 * then disconnected, vmf, detection, tampering and audio (5–9), and condition1 and condition2 (10,
 * 11). Casting an int outside 0–11 gives an unnamed value.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum EDGE_STORAGE_SUPPORTED_ALARM
	{
		EDGE_STORAGE_SUPPORTED_ALARM_none,
		EDGE_STORAGE_SUPPORTED_ALARM_sensor1,
		EDGE_STORAGE_SUPPORTED_ALARM_sensor2,
		EDGE_STORAGE_SUPPORTED_ALARM_sensor3,
		EDGE_STORAGE_SUPPORTED_ALARM_sensor4,
		EDGE_STORAGE_SUPPORTED_ALARM_disconnected,
		EDGE_STORAGE_SUPPORTED_ALARM_vmf,
		EDGE_STORAGE_SUPPORTED_ALARM_detection,
		EDGE_STORAGE_SUPPORTED_ALARM_tampering,
		EDGE_STORAGE_SUPPORTED_ALARM_audio,
		EDGE_STORAGE_SUPPORTED_ALARM_condition1,
		EDGE_STORAGE_SUPPORTED_ALARM_condition2
	}
}
