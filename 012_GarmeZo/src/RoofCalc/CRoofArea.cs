using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RoofCalc
{
	/// <summary>
	/// Roof area of 216 bytes: edge vector at +12, the core polygon at +24, the type word at +64,
	/// the moved-to-last flag at +68, the heap polygon vector at +88 and the rung list at +184.
	/// </summary>
	[StructLayout(LayoutKind.Explicit, Size = 216)]
	[NativeCppClass]
	internal struct CRoofArea
	{
		[FieldOffset(24)]
		public RoofMath.CPolygon mCore;

		[FieldOffset(64)]
		public int Typ;

		[FieldOffset(68)]
		public bool MovedToLast;

		[FieldOffset(88)]
		public std.cn mHeaps;
	}
}
