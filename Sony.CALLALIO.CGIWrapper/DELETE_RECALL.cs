/*
 * Nine items that can be deleted or recalled, numbered homepage 0 through overview_image 8. The
 * three numbered voice alerts (2–4) sit between the plain voice alert (1) and log (5).
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum DELETE_RECALL
	{
		DELETE_RECALL_homepage,
		DELETE_RECALL_voice_alert,
		DELETE_RECALL_voice_alert_1,
		DELETE_RECALL_voice_alert_2,
		DELETE_RECALL_voice_alert_3,
		DELETE_RECALL_log,
		DELETE_RECALL_panorama,
		DELETE_RECALL_round_panorama,
		DELETE_RECALL_overview_image
	}
}
