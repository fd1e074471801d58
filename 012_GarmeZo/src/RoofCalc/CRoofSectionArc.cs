using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RoofCalc
{
	/// <summary>
	/// Arc section of 616 bytes: a plain section followed at +504 by the arc data (Rechte).
	/// </summary>
	[StructLayout(LayoutKind.Explicit, Size = 616)]
	[NativeCppClass]
	internal struct CRoofSectionArc
	{
		/// <summary>
		/// Arc of the section: start and end angle, height and width.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		internal struct ArcData
		{
			public double Swa;
			public double Ewa;
			public double Hoehe;
			public double Breite;
		}

		[FieldOffset(504)]
		public ArcData Rechte;
	}
}
