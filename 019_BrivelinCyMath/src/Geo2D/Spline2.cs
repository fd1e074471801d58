#region Using directives

using System;
using System.Collections.Generic;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

#endregion

namespace Brivelin.CyMath.Geo2D
{
	/// <summary>
	/// Represents a spline in 2D space.
	/// </summary>
	/// <remarks>
	/// Because a Spline2 is a Poly2 you can add points with 
	/// <see cref="Spline2.AddPoint(Vector2)"/> i.e to control the spline's course.
	/// The first and the last points create the spline and apply no further influence to the spline.
	/// </remarks>
	[Serializable()]
	public class Spline2 : Poly2
	{
		/// <summary>
		/// Number of segments for discretization.
		/// </summary>
		public const double DefaultDiscretizationSegments = 100.0f;

		/// <summary>
		/// Initializes a new instance of the Spline2 class.
		/// </summary>
		public Spline2()
		{
		}

		/// <summary>
		/// Initializes a new instance of the Spline2 class.
		/// </summary>
		/// <param name="controlPoints">Poly2 to create spline from. Poly2 is used as control points.</param>
		public Spline2( Poly2 controlPoints ) : base( controlPoints )
		{
		}
		#region Copy Constructor
		/// <summary>
		/// Initializes a new instance of the Spline2 class.
		/// </summary>
		/// <param name="source">The spline to initialize from.</param>
		public Spline2( Spline2 source ) : base( (Poly2)source )
		{
			// This check runs only after the base constructor has already received the source.
			if ( source == null )
			{
				throw new BaseArgumentNullException( "source" );
			}
		}
		#endregion
		#region Serializable Constructor

		/// <summary>
		/// Initializes a new instance of the Spline2 class.
		/// </summary>
		/// <param name="info">System.Runtime.Serialization.SerializationInfo.</param>
		/// <param name="context">System.Runtime.Serialization.StreamingContext.</param>
		protected Spline2( SerializationInfo info, StreamingContext context ) : base( info, context )
		{
		}
		#endregion

		/// <summary>
		/// Creates an identical copy of this instance.
		/// </summary>
		/// <returns>An identical copy of this instance.</returns>
		public override object Clone()
		{
			return new Spline2( this );
		}

		#region Discretize functions
		/// <summary>
		/// Discretizes the spline using <see cref="DefaultDiscretizationSegments"/>.
		/// </summary>
		/// <returns>The discretized Spline</returns>
		public Poly2 Discretize()
		{
			return this.Discretize( DefaultDiscretizationSegments );
		}

		/// <summary>
		/// Discretizes the spline.
		/// </summary>
		/// <param name="numberOfSegments">Number of discretization segments</param>
		/// <returns>The discretized Spline</returns>
		public Poly2 Discretize( double numberOfSegments )
		{
			Vector2[] controlpoints;
			// On a closed spline the first point is appended again at the end, unless it is
			// already there, so the curve returns to its start.
			if ( this.Closed )
			{
				//adjust control points for closed loop
				if ( this.Points[ 0 ].NearEqual( this.Points[ this.Points.Count - 1 ] ) == false )
				{
					//add one more point
					Vector2[] old = this.Points.ToArray();
					controlpoints = new Vector2[ old.Length + 1 ];
					old.CopyTo( controlpoints, 0 );
					controlpoints.SetValue( new Vector2( old[ 0 ] ), controlpoints.Length - 1 );
				}
				else
				{
					controlpoints = this.Points.ToArray();
				}
			}
			else
			{
				controlpoints = this.Points.ToArray();
			}

			// The parameter steps from 0 up to, but not including, 1, so about numberOfSegments
			// points are produced; for 100 the step is 0.01. Because the step is a floating-point
			// value, rounding can add or drop the last sample.
			double delta = (double)( 1.0 / numberOfSegments );
			Poly2 poly = new Poly2();

			// LoopClosed is a shared static setting, so it is set immediately before the
			// interpolation loop that depends on it.
			Util.Vector2Interpolator.LoopClosed = this.Closed;
			for ( double i = 0.0; i < 1.0; i += delta )
			{
				poly.Points.Add( Util.Vector2Interpolator.CatmullRom( controlpoints, i, this.Closed ) );
			}
			poly.Closed = this.Closed;
			return poly;
		}
		#endregion
	}
}
