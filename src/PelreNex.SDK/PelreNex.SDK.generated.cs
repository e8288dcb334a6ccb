/*
 * Declares three public enumerations of format choices, each numbered with explicit, consecutive
 * integers from zero. Because every value is written out, reordering members keeps their numbers,
 * and a new member needs an unused value. Zero is the first listed member of each enum, so it is
 * also that enum's default value.
 */
namespace PelreNex.SDK
{
	/// <summary>
	/// An unset field of this type reads as aF_Custom, since its value is 0. aF_Disabled is 1, and
	/// the named presets take 2 through 37 with no gaps.
	/// </summary>
	public enum aF_Type
	{
		aF_Custom = 0,
		aF_Disabled = 1,
		aF__16B_11K_2CH = 2,
		aF__16B_22K_2CH = 3,
		aF__16B_44K_2CH = 4,
		aF__16B_44K_6CH = 5,
		aF__16B_48K_2CH = 6,
		aF__16B_48K_6CH = 7,
		aF__16B_48K_8CH = 8,
		aF__16B_48K_16CH = 9,
		aF__16B_96K_2CH = 10,
		aF__16B_96K_6CH = 11,
		aF__16B_96K_8CH = 12,
		aF__16B_192K_2CH = 13,
		aF__16B_192K_6CH = 14,
		aF__16B_192K_8CH = 15,
		aF__24B_44K_2CH = 16,
		aF__24B_48K_2CH = 17,
		aF__24B_48K_6CH = 18,
		aF__24B_48K_8CH = 19,
		aF__24B_48K_16CH = 20,
		aF__24B_96K_2CH = 21,
		aF__24B_96K_6CH = 22,
		aF__24B_96K_8CH = 23,
		aF__24B_192K_2CH = 24,
		aF__24B_192K_6CH = 25,
		aF__24B_192K_8CH = 26,
		aF__32F_44K_2CH = 27,
		aF__32F_48K_2CH = 28,
		aF__32F_48K_6CH = 29,
		aF__32F_48K_8CH = 30,
		aF__32F_48K_16CH = 31,
		aF__32F_96K_2CH = 32,
		aF__32F_96K_6CH = 33,
		aF__32F_96K_8CH = 34,
		aF__32F_192K_2CH = 35,
		aF__32F_192K_6CH = 36,
		aF__32F_192K_8CH = 37,
	}

	/// <summary>
	/// Values run from fcc_Default at 0 to fcc_YUVA420P at 17.
	/// </summary>
	public enum cS_Type
	{
		fcc_Default = 0,
		fcc_I420 = 1,
		fcc_IYUV = 2,
		fcc_NV12 = 3,
		fcc_r210 = 4,
		fcc_RGB24 = 5,
		fcc_RGB32 = 6,
		fcc_ARGB32 = 7,
		fcc_RGB8 = 8,
		fcc_UYVY = 9,
		fcc_HDYC = 10,
		fcc_v210 = 11,
		fcc_YUY2 = 12,
		fcc_YV12 = 13,
		fcc_YVYU = 14,
		fcc_YUV422P = 15,
		fcc_YUVA422P = 16,
		fcc_YUVA420P = 17,
	}

	/// <summary>
	/// Follows the same layout as aF_Type, with vF_Custom at 0 and vF_Disabled at 1. The presets
	/// fill 2 through 38.
	/// </summary>
	public enum vF_Type
	{
		vF_Custom = 0,
		vF_Disabled = 1,
		vF__525i_5994 = 2,
		vF__625i_50 = 3,
		vF_HD720_50p = 4,
		vF_HD720_5994p = 5,
		vF_HD720_60p = 6,
		vF_HD1080_2398p = 7,
		vF_HD1080_24p = 8,
		vF_HD1080_25p = 9,
		vF_HD1080_2997p = 10,
		vF_HD1080_30p = 11,
		vF_HD1080_50i = 12,
		vF_HD1080_50p = 13,
		vF_HD1080_5994i = 14,
		vF_HD1080_5994p = 15,
		vF_HD1080_60i = 16,
		vF_HD1080_60p = 17,
		vF__2K_DCI_2398p = 18,
		vF__2K_DCI_24p = 19,
		vF__2K_DCI_25p = 20,
		vF__2K_DCI_50p = 21,
		vF__2K_DCI_60p = 22,
		vF__4K_UHD_2398p = 23,
		vF__4K_UHD_24p = 24,
		vF__4K_UHD_25p = 25,
		vF__4K_UHD_2997p = 26,
		vF__4K_UHD_30p = 27,
		vF__4K_UHD_50i = 28,
		vF__4K_UHD_50p = 29,
		vF__4K_UHD_5994i = 30,
		vF__4K_UHD_5994p = 31,
		vF__4K_UHD_60i = 32,
		vF__4K_UHD_60p = 33,
		vF__4K_DCI_2398p = 34,
		vF__4K_DCI_24p = 35,
		vF__4K_DCI_25p = 36,
		vF__4K_DCI_50p = 37,
		vF__4K_DCI_60p = 38,
	}
}
