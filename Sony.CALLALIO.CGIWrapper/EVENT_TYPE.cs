/*
 * Eight event sources: sensor1–sensor4 map to values 0–3, then tampering 4, vmf 5,
 * motion_detection 6, audio_detection 7.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum EVENT_TYPE
	{
		EVENT_TYPE_sensor1,
		EVENT_TYPE_sensor2,
		EVENT_TYPE_sensor3,
		EVENT_TYPE_sensor4,
		EVENT_TYPE_tampering,
		EVENT_TYPE_vmf,
		EVENT_TYPE_motion_detection,
		EVENT_TYPE_audio_detection
	}
}
