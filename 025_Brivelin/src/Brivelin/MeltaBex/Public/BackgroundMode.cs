using System.Runtime.InteropServices;

namespace Brivelin.MeltaBex.Public
{
	/// <summary>
	/// Types of background colors
	/// </summary>
	[ComVisible(true)]
	public enum BackgroundMode
	{
		/// <summary>
		/// SingleColor is the first value, so it is also the default.
		/// </summary>
		SingleColor,
		ImageStretch,
		ImageTile,
		ImageCenter,
		ImageEnvMap,
		/// <summary>
		/// Gradient backgrounds use the renderer's top, high, low and bottom colours.
		/// </summary>
		GradientColors,
		ImageFit,
		VerticalGradient,
		HorizontalGradient,
		// Named by the main program's background menu (008).
		Sky,
		None,
		// names of another version 010 uses
		Plain = SingleColor
	}
}
