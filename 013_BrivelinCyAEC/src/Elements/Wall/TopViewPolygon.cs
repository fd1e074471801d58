namespace Brivelin.CyAEC.Elements.Wall
{
	/// <summary>
	/// The corners of a wall's top-view outline (TopViewEdges, TopViewEdgesIntersected), in
	/// outline order; a corner's index is also that of the wall side starting at it. P1 and P4
	/// lie at the wall's beginning, P2 and P3 at its end.
	/// </summary>
	public enum TopViewPolygon
	{
		P1 = 0,
		P2 = 1,
		P3 = 2,
		P4 = 3
	}
}
