using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RoofCalc
{
	/// <summary>
	/// Rung list of a roof area (32 bytes at area +184): the owner area at +4 and the polygon
	/// vector mN at +8.
	/// </summary>
	[StructLayout(LayoutKind.Explicit, Size = 32)]
	[NativeCppClass]
	internal struct CRoofAreaRungList
	{
		[FieldOffset(8)]
		public std.cn mN;
	}
}
