using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace std
{
	/// <summary>
	/// Native record of the roof calculation, laid out for 32-bit code; it is only reached through
	/// pointers and byte offsets, so the size is all it declares. It holds the local helper
	/// types of its member functions.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Size = 12)]
	[NativeCppClass]
	internal struct l
	{
		/// <summary>
		/// Local helper scope of a member function.
		/// </summary>
		internal static class __l2
		{
			/// <summary>
			/// Holder of the container pointer while the function runs (one 32-bit word).
			/// </summary>
			[StructLayout(LayoutKind.Sequential, Size = 4)]
			[NativeCppClass]
			internal struct hu
			{
			}
		}
	}
}
