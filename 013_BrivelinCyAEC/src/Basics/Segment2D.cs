using Brivelin.CyMath;

namespace Brivelin.CyAEC.Basics
{
	/// <summary>
	/// A straight 2D segment from p1 to p2.
	/// </summary>
	internal class Segment2D
	{
		public Vector2 p1;
		public Vector2 p2;

		/// <summary>
		/// Copies the end points, so moving the copy's points leaves the source as it was.
		/// </summary>
		public Segment2D(Segment2D source)
		{
			p1 = new Vector2(source.p1);
			p2 = new Vector2(source.p2);
		}
	}
}
