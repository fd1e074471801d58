using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RoofCalc.RoofMath
{
	/// <summary>
	/// 3D point of the roof calculation: vtable word first, then x at +8, y at +16 and z at +24.
	/// </summary>
	[StructLayout(LayoutKind.Explicit, Size = 32)]
	[NativeCppClass]
	internal struct CXYZ
	{
		[FieldOffset(8)]
		public double x;

		[FieldOffset(16)]
		public double y;

		[FieldOffset(24)]
		public double z;
	}
}
