namespace Brivelin.CyAEC.Elements.Wall
{
	using System;
	using IComparer = System.Collections.IComparer;
	using Vector2 = Brivelin.CyMath.Vector2;
	using Util = Brivelin.CyMath.Util;
	using Brivelin.PrilaZo;

	/// <summary>
	/// This provides IComparer implementations for use with WallSegment objects.
	/// </summary>
	public class WallSegmentComparer : IComparer
	{
		#region CONSTRUCTORS

		/// <summary>
		/// Default constructor.
		/// </summary>
		public WallSegmentComparer()
		{
		}
		#endregion CONSTRUCTORS

		#region PUBLIC METHODS

		/// <summary>
		/// Compare the two objects.
		/// </summary>
		/// <param name="s1">The first WallSegment object.</param>
		/// <param name="s2">The second WallSegment object.</param>
		/// <returns>The method returns an int less than zero if the first object, s1, is less than the second object, s2. It returns zero if they are equal and an int greater than zero if the first object, s1, is greater than the second object, s2.</returns>
		public int Compare(object s1, object s2)
		{
			// Mixed or null arguments throw instead of being ordered.
			if (!(s1 is WallSegment) || !(s2 is WallSegment))
			{
				Logging.Log(this, "WallSegmentComparer.Compare", "Objects are not of type WallSegment", LoggingType.Debug);
				throw new ArgumentException("Objects are not of type WallSegment");
			}
			WallSegment ws1 = (WallSegment)s1;
			WallSegment ws2 = (WallSegment)s2;

			// Skip attached wall
			if (Util.NearZero(ws1.Length) ||	Util.NearZero(ws2.Length))
			{
				// A zero-length segment compares equal to everything, so the sort order around it
				// is undefined.
				return 0;
			}

			// Temporary vectors to save allocation of 2 vectors in later calculations.
			Vector2 ws2Vec = ws2.p1.SubtractNormalized(ws1.p1);
			// s1 comes first when s2 starts ahead of it along s1's direction, and after it when s2
			// starts behind. Collinearity is assumed: a segment off the line compares equal.
			if (ws1.p2.SubtractNormalized(ws1.p1).NearEqual(ws2Vec))
			{
				return -1;
			}
			else if (ws1.p1.SubtractNormalized(ws1.p2).NearEqual(ws2Vec))
			{
				return 1;
			}
			return 0;
		}
		#endregion PUBLIC METHODS
	}
}
