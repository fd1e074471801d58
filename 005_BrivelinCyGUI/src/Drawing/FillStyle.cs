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
        SecondColor,
        // name of another version 006 uses
        NoFill = Empty,
        // names of another version 010 uses
        SOLID = Solid,
        // name of another version 024 uses
        transparent = Empty,
        // names of another version 024 uses
        None = Empty,
        XHATCH = Hatch,
        Quadtree
	}
}
