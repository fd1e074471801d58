using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

/// <summary>
/// Native profile of one roof crease, filled by GarmeZoCreaseBase.CopyValuesToCPP and read by
/// bbx: the reference type picks the section form, the "Libre" values describe its shape. The
/// roof type (m_iTypDach) sits at +252 and the crease type (m_iTypus) at +260.
/// </summary>
[StructLayout(LayoutKind.Explicit, Size = 272)]
[NativeCppClass]
internal struct WAPI_PROFILE
{
	[FieldOffset(0)]
	public double StartWinkelLibre;

	[FieldOffset(8)]
	public double EndWinkelLibre;

	[FieldOffset(16)]
	public double DachhoeheLibre;

	[FieldOffset(24)]
	public double PlattenbreiteLibre;

	[FieldOffset(32)]
	public double DachhoeheTraufseite;

	[FieldOffset(40)]
	public double OverhangLibre;

	[FieldOffset(248)]
	public int Parameter;

	[FieldOffset(256)]
	public int BezugsTyp;
}
