using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RoofCalc
{
	/// <summary>
	/// Roof edge of 32 bytes: a value at +0, a count at +4, link indices at +8 to +20 and +28, and
	/// a flag at +24 (see bav).
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Size = 32)]
	[NativeCppClass]
	internal struct CRoofEdge
	{
		/// <summary>
		/// Internal edge type; bew and bex translate it to and from the interface codes 1 to 11
		/// (code 1 is internal 4, code 2 internal 1, code 4 internal 2, the rest the same number).
		/// </summary>
		internal enum eRoofEdgeTyp
		{
			AnfangGiebel = 1,
			Walmdach = 2,
			Krueppelwalmdach = 3,
			Gabel = 4,
			Pultdach = 5,
			Gaupenwalmdach = 6,
			Fletschdach = 7,
			Dachaufstockung = 8,
			Satteldach = 9,
			SatteldachOberlage = 10,
			AsymSatteldach = 11
		}
	}
}
