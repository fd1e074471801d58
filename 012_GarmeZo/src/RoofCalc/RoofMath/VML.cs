using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RoofCalc.RoofMath
{
	/// <summary>
	/// 20-byte block of the virtual-memory list (vminit, vmfree): five 32-bit words. VMID is 410
	/// for a list head.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Size = 20)]
	[NativeCppClass]
	internal struct VML
	{
		public int VMID;
		public int VMSize;
		public int VMAddr;
		public int VMNextPtr;
		public int VMType2;
	}
}
