using System;

namespace Brivelin.CyMath.Interpolation
{
	public partial class GenericInterpolator<T, C>
	{
		/// <summary>
		/// Catmull-Rom tangents: half the difference of the two neighbours. With handleClosed the
		/// neighbours wrap around; else the ends take the one-sided difference.
		/// </summary>
		public T[] ComputeCatmullTangents(ArraySegment<T> values, bool handleClosed)
		{
			int n = values.Count;
			T[] tangents = new T[n];
			for (int i = 0; i < n; i++)
			{
				int prev = i - 1;
				int next = i + 1;
				double scale = 0.5;
				if (handleClosed)
				{
					prev = (prev + n) % n;
					next = next % n;
				}
				else if (prev < 0 || next >= n)
				{
					prev = Math.Max(prev, 0);
					next = Math.Min(next, n - 1);
					scale = 1.0;
				}
				tangents[i] = calculator.Scale(calculator.Subtract(values.Array[values.Offset + next], values.Array[values.Offset + prev]), scale);
			}
			return tangents;
		}

		/// <summary>
		/// Hermite interpolation with Catmull-Rom tangents. A closed series gets the span from the
		/// last value back to the first.
		/// </summary>
		public T CatmullRom(ArraySegment<T> values, double percent, bool handleClosed)
		{
			T[] tangents = ComputeCatmullTangents(values, handleClosed);
			if (!handleClosed || values.Count < 2)
			{
				return Hermite(values, tangents, percent);
			}
			T[] loop = new T[values.Count + 1];
			Array.Copy(values.Array, values.Offset, loop, 0, values.Count);
			loop[values.Count] = loop[0];
			T[] loopTangents = new T[values.Count + 1];
			Array.Copy(tangents, loopTangents, values.Count);
			loopTangents[values.Count] = tangents[0];
			return Hermite(loop, loopTangents, percent);
		}
	}
}
