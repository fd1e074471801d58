using System.Runtime.InteropServices;

namespace Brivelin.MeltaBex.Public
{
	/// <summary>
	/// Display modes
	/// </summary>
	[ComVisible(true)]
	public enum DisplayMode
	{
		/// <summary>
		/// Wire is the first value, so it is also the default.
		/// </summary>
		Wire,
		Flat,
		FlatTextured,
		GouraudTextured,
		HiddenLine,
		Inklined,
		/// <summary>
		/// FullFeatured is the last value in the list.
		/// </summary>
		FullFeatured,
		Points,
		Construction,
		Rasterized,
		RasterizedFull,
		Outline,
		// Named by the main program's display-mode menu (008).
		Transparent,
		// names of another version 010 uses
		Gouraud = GouraudTextured
	}
}
