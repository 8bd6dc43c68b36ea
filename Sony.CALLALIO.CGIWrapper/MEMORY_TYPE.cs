/*
 * Four storage media kinds, numbered ata_memory_card 0 through usb_memory 3.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum MEMORY_TYPE
	{
		MEMORY_TYPE_ata_memory_card,
		MEMORY_TYPE_memory_stick,
		MEMORY_TYPE_cf_memory_card,
		MEMORY_TYPE_usb_memory
	}
}
