using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace std
{
	/// <summary>
	/// Vector of 20-byte polygons in 32-bit layout: first, last and end of storage as words at +0,
	/// +4 and +8.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Size = 12)]
	[NativeCppClass]
	internal struct cn
	{
		public int first;
		public int last;
		public int end;
	}
}
