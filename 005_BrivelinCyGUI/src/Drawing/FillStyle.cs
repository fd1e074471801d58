namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// How an area is filled.
	/// </summary>
	public enum FillStyle
	{
        Empty,
        Solid,
        Texture,
        Hatch,
        LinearGradient,
        PathGradient,
        CustomHatch,
        SecondColor
	}
}
