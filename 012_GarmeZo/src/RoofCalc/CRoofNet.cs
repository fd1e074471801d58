using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RoofCalc
{
	/// <summary>
	/// Native record of the roof calculation, laid out for 32-bit code; it is only reached through
	/// pointers and byte offsets, so the size is all it declares.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Size = 4)]
	[NativeCppClass]
	internal struct CRoofNet
	{
	}
}
