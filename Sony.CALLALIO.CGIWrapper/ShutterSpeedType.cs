/*
 * Shutter speed as a fraction of two 32-bit integers, marshalled in sequential layout.
 */
using System;
using System.Runtime.InteropServices;

namespace Sony.CALLALIO.CGIWrapper {
	[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Ansi)]
	public struct ShutterSpeedType
	{
		public Int32 numerator;
		public Int32 denominator;
	}
}
