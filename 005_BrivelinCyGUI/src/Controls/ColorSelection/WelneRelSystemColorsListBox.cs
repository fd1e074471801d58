/*
 * Shows the static Color properties of SystemColors, added once at construction.
 */
namespace Brivelin.CyGUI.Controls.ColorSelection
{
    internal class WelneRelSystemColorsListBox :
		WelneRelColorListBox
	{
		public WelneRelSystemColorsListBox()
		{
			this.Items.AddRange(WelneRelKnownColors.ColorTable());
		}
	}
}
