using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RoofCalc
{
	/// <summary>
	/// Roof section of 504 bytes: the no-slope flags at +168 and +169 clear the slopes at +88 and
	/// +96; the marked flag follows the copied flag bytes 170 to 176.
	/// </summary>
	[StructLayout(LayoutKind.Explicit, Size = 504)]
	[NativeCppClass]
	internal struct CRoofSection
	{
		[FieldOffset(168)]
		public bool ANoSlope;

		[FieldOffset(169)]
		public bool BNoSlope;

		[FieldOffset(177)]
		public bool IsMarked;
	}
}
