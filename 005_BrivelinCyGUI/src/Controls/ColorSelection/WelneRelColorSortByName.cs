namespace Brivelin.CyGUI.Controls.ColorSelection
{
	using System;
	using System.Collections;
	using System.Drawing;

	/// <summary>
	/// Orders colors by their name, ignoring case.
	/// </summary>
	internal class WelneRelColorSortByName : IComparer
	{
		public int Compare(object x, object y)
		{
			return string.Compare(((Color)x).Name, ((Color)y).Name, StringComparison.OrdinalIgnoreCase);
		}
	}
}
