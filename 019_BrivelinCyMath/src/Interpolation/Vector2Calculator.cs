/*
 * Adapts two-dimensional vectors to the interpolation calculator contract: arithmetic, distance
 * and near-equality.
 */
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Interpolation
{
    public struct Vector2Calculator : IInterpolationCalculator<Vector2>
	{
		public Vector2 Add(Vector2 a, Vector2 b)
		{
			return a + b;
		}

		public Vector2 Subtract(Vector2 a, Vector2 b)
		{
			return a - b;
		}

		public Vector2 Scale(Vector2 a, double b)
		{
			return a * b;
		}

		/// <summary>
		/// Span length that path-length measurement sums between neighbouring points.
		/// </summary>
		public double IntervalSize(Vector2 a, Vector2 b)
		{
			return a.GetDistanceTo(b);
		}

		public bool Equals(Vector2 a, Vector2 b)
		{
			return a.NearEqual(b);
		}
	}
}
