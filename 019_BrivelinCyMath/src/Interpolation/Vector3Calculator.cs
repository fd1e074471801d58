/*
 * Adapts three-dimensional vectors to the interpolation calculator contract by delegating to the
 * vector type's static operations.
 */
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Interpolation
{
    public struct Vector3Calculator : IInterpolationCalculator<Vector3>
	{
		public Vector3 Add(Vector3 a, Vector3 b)
		{
			return Vector3.Add(a, b);
		}

		public Vector3 Subtract(Vector3 a, Vector3 b)
		{
			return Vector3.Subtract(a, b);
		}

        /// <summary>
        /// The factor is cast to float, so scaling keeps only single precision.
        /// </summary>
        public Vector3 Scale(Vector3 a, double b)
        {
            return Vector3.Multiply(a, (float)b);
        }

		public double IntervalSize(Vector3 a, Vector3 b)
		{
			return a.GetDistanceTo(b);
		}

		public bool Equals(Vector3 a, Vector3 b)
		{
			return a.NearEqual(b);
		}
	}
}
