using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RoofCalc
{
	/// <summary>
	/// Line segment (Strecke) of the roof calculation: start GP1 at +8, end GP2 at +24 (x then y
	/// each), the valid flag at +56 and two words at +60 and +64, as StreckeCopy copies them.
	/// </summary>
	[StructLayout(LayoutKind.Explicit, Size = 72)]
	[NativeCppClass]
	internal struct CMStrecke
	{
		/// <summary>
		/// End point of a segment: two plain doubles without a vtable word.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, Size = 16)]
		internal struct Punkt
		{
			public double x;
			public double y;
		}

		[FieldOffset(8)]
		public Punkt GP1;

		[FieldOffset(24)]
		public Punkt GP2;

		[FieldOffset(56)]
		public bool BGueltig;
	}
}
