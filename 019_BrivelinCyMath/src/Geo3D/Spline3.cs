/*
 * Samples a Catmull-Rom curve through the spline's points into a plain polyline, stepping the
 * curve parameter from 0 toward 1 in steps of 1/DefaultDiscretizationSegments.
 */
using System;

namespace Brivelin.CyMath.Geo3D
{
	/// <summary>
	/// A Catmull-Rom spline through its points (the 3D twin of Spline2).
	/// </summary>
	[Serializable()]
	public class Spline3 : Poly3
	{
		public const double DefaultDiscretizationSegments = 100.0f;

		public Spline3()
		{
		}

		public Poly3 Discretize()
		{
			Vector3[] controlpoints = this.Points.ToArray();
			// A closed spline repeats its first point at the end unless the last point already
			// nearly equals it, so the sampled curve runs back to its start.
			if (this.Closed && !controlpoints[0].NearEqual(controlpoints[controlpoints.Length - 1]))
			{
				Array.Resize(ref controlpoints, controlpoints.Length + 1);
				controlpoints[controlpoints.Length - 1] = new Vector3(controlpoints[0]);
			}
			// With 100 segments the parameter advances by 0.01 per sample.
			double delta = 1.0 / DefaultDiscretizationSegments;
			Poly3 poly = new Poly3();
			// LoopClosed is set before sampling so the interpolator follows this spline's
			// closedness.
			Util.Vector3Interpolator.LoopClosed = this.Closed;
			for (double i = 0.0; i < 1.0; i += delta)
			{
				poly.Points.Add(Util.Vector3Interpolator.CatmullRom(controlpoints, i, this.Closed));
			}
			poly.Closed = this.Closed;
			return poly;
		}
	}
}
