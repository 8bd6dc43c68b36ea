/*
 * Signed and unsigned integer ranges for interop, each with a lower and upper bound and an open
 * flag for each end.
 */
using System;
using System.Runtime.InteropServices;

namespace Sony.CALLALIO.CGIWrapper {
	[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Ansi)]
	public struct RangeInt 
	{
		public Int32 lower;
		public Int32 upper;

		/// <summary>
		/// I1 makes each flag a single byte instead of the default four-byte BOOL.
		/// </summary>
		[MarshalAs(UnmanagedType.I1)]
		public bool lower_open;

		[MarshalAs(UnmanagedType.I1)]
		public bool upper_open;
	}

	[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Ansi)]
	public struct RangeUint
	{
		public UInt32 lower;
		public UInt32 upper;

		[MarshalAs(UnmanagedType.I1)]
		public bool lower_open;

		[MarshalAs(UnmanagedType.I1)]
		public bool upper_open;
	};
}
