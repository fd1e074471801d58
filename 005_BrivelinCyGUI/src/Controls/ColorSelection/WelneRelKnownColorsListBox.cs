namespace Brivelin.CyGUI.Controls.ColorSelection
{
    /// <summary>
	/// Implement our Known Colors as a ListBox
	/// </summary>
	internal class WelneRelKnownColorsListBox :
		WelneRelColorListBox
	{
		public WelneRelKnownColorsListBox()
		{
			this.Items.AddRange(WelneRelKnownColors.Colors());
		}
	}
}
