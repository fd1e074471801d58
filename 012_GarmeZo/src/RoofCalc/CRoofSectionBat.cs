using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RoofCalc
{
	/// <summary>
	/// Batten section of 656 bytes: a plain section followed at +504 by the batten values; the
	/// byte at +608 tells form type 3 from 2.
	/// </summary>
	[StructLayout(LayoutKind.Explicit, Size = 656)]
	[NativeCppClass]
	internal struct CRoofSectionBat
	{
		[FieldOffset(504)]
		public double Swa;

		[FieldOffset(512)]
		public double Ht;

		[FieldOffset(520)]
		public double InnenOffsetSH;

		[FieldOffset(528)]
		public double Hoehe;

		[FieldOffset(536)]
		public double Breite;

		[FieldOffset(544)]
		public int HtBetragFlag;
	}
}
