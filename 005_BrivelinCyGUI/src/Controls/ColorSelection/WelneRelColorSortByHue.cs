namespace Brivelin.CyGUI.Controls.ColorSelection
{
	using System.Collections;
	using System.Drawing;

	/// <summary>
	/// Orders colors by hue, then saturation, then brightness.
	/// </summary>
	internal class WelneRelColorSortByHue : IComparer
	{
		public int Compare(object x, object y)
		{
			Color a = (Color)x;
			Color b = (Color)y;
			int result = a.GetHue().CompareTo(b.GetHue());
			if (result == 0)
			{
				result = a.GetSaturation().CompareTo(b.GetSaturation());
			}
			if (result == 0)
			{
				result = a.GetBrightness().CompareTo(b.GetBrightness());
			}
			return result;
		}
	}
}
