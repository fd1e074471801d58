using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RoofCalc.RoofMath
{
	/// <summary>
	/// 2D point of the roof calculation: a 32-bit native record whose first word is the vtable,
	/// x at +8 and y at +16.
	/// </summary>
	[StructLayout(LayoutKind.Explicit, Size = 24)]
	[NativeCppClass]
	internal struct CXY
	{
		[FieldOffset(8)]
		public double x;

		[FieldOffset(16)]
		public double y;
	}
}
