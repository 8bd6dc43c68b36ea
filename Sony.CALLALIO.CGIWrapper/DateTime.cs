/*
 * Calendar timestamp held in unsigned fields; inside this namespace, unqualified DateTime means
 * this struct, not System.DateTime.
 */
using System;
using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.CGIWrapper
{
	internal struct DateTime
	{
		public uint year;

		public uint month;

		public uint day;

		public uint hour;

		public uint minute;

		public uint second;
	}
}
