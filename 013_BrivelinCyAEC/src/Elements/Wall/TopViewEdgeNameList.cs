namespace Brivelin.CyAEC.Elements.Wall
{
	/// <summary>
	/// Indexes into a wall's sides (WallSides) and its top-view outline corners
	/// (TopViewEdgesIntersected), named as the joins in WallIntersector see them. Side i runs from
	/// corner i to corner i + 1; the Left side runs from TopRight to TopLeft, the Right side from
	/// BottomRight to BottomLeft.
	/// </summary>
	public static class TopViewEdgeNameList
	{
		public const int Bottom = 0;
		public const int Right = 1;
		public const int Top = 2;
		public const int Left = 3;

		public const int TopLeft = 0;
		public const int BottomRight = 1;
		public const int BottomLeft = 2;
		public const int TopRight = 3;
	}
}
