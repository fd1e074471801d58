#region Using directives

using System;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

#endregion

namespace Brivelin.CyMath.Geo2D
{
	/// <summary>
	/// Represents a Trapezoid in twodimensional space.
	/// </summary>
	[Serializable()]
	public class Trapezoid2 : Quadrangle2
	{
		/// <summary>
		/// Initializes a new instance of the Trapezoid2 class.
		/// </summary>
		public Trapezoid2()
		{
		}

		/// <summary>
		/// Initializes a new instance of the Trapezoid2 class.
		/// </summary>
		/// <param name="p1">The first point</param>
		/// <param name="p2">The second point</param>
		/// <param name="p3">The third point</param>
		/// <param name="p4">The fouth point</param>
		public Trapezoid2( Vector2 p1, Vector2 p2, Vector2 p3, Vector2 p4 ) : base( p1, p2, p3, p4 )
		{
		}

		/// <summary>
		/// Initializes a new instance of the Trapezoid2 class.
		/// </summary>
		/// <remarks>
		/// Creates a Trapezoid from a Poly2 with exactly four points.
		/// </remarks>
		/// <param name="poly">The base Poly2.</param>
		public Trapezoid2( Poly2 poly ) : base( poly )
		{
		}
		#region Copy Constructor
		/// <summary>
		/// Initializes a new instance of the Trapezoid2 class.
		/// </summary>
		/// <param name="t2">The Trapezoid2 to initialize from.</param>
		public Trapezoid2( Trapezoid2 t2 )
			: base( t2 )
		{
		}
		#endregion

		#region Serializable Constructor

		/// <summary>
		/// Initializes a new instance of the Trapezoid2 class.
		/// </summary>
		/// <param name="info">System.Runtime.Serialization.SerializationInfo.</param>
		/// <param name="context">System.Runtime.Serialization.StreamingContext.</param>
		protected Trapezoid2( SerializationInfo info, StreamingContext context )
			: base( info, context )
		{
		}
		#endregion
		/// <summary>
		/// Creates an identical copy of this instance.
		/// </summary>
		/// <returns>An identical copy of this instance.</returns>
		public override object Clone()
		{
			return new Trapezoid2( this );
		}
		#region Properties
		/// <summary>
		/// Gets a value indicating whether the instance's members are setted accurate and the Trapezoid2 has a parallel edge.
		/// </summary>
		public override bool IsValid
		{
			get
			{
				// The distinct-point check runs first, so the edge search below only sees
				// non-coincident corners.
				if ( !base.IsValid )
				{
					return false;
				}
				try
				{
					Line2 L = this.GetParallelEdge( true );
					// GetParallelEdge leaves a zero-length line when no opposite edges are
					// parallel, so a near-zero length means no parallel pair was found.
					if ( Util.NearZero( L.Length ) )
					{
						return false;
					}
				}
				catch ( System.SystemException e )
				{
					Logging.Log( this, GetType().FullName + "::IsValid", e.Message, LoggingType.Warning );
					return false;
				}

				return true;
			}
		}
		#endregion
		#region Util functions

		/// <summary>
		/// Returns a copy of the parallel edge of the Trapezoid2.
		/// </summary>
		/// <param name="firstFound">
		/// Value indicating which parallel edge you want to gather.
		/// <code>true</code> means, gathering the first edge with the proper selection except any special cases 
		/// <code>false</code> means, gathering the second edge.
		/// </param>
		/// <returns>The parallel edge (two endpoints).</returns>
		/// <seealso cref="GetParallelEdge(bool, Line2 )"/>
		public Line2 GetParallelEdge( bool firstFound )
		{
			Line2 L = new Line2();
			this.GetParallelEdge( firstFound, L );
			return L;
		}
		/// <summary>
		/// Returns the parallel edge of the Trapezoid2.
		/// </summary>
		/// <param name="firstFound">
		/// Value indicating which parallel edge you want to gather.
		/// <code>true</code> means, gathering the first edge with the proper selection except any special cases 
		/// <code>false</code> means, gathering the second edge.
		/// </param>
		/// <param name="edgeCopy">
		/// Line2 that receives the parallel edge (two endpoints).
		/// </param>
		public void GetParallelEdge( bool firstFound, Line2 edgeCopy )
		{
			if ( edgeCopy == null )
			{
				throw new BaseArgumentNullException( "edgeCopy" );
			}
			// The receiving line is reset to zero first, so it holds a zero-length segment when no
			// pair of edges is parallel.
			edgeCopy.p1.CopyValuesFrom( Vector2.zeroVector );
			edgeCopy.p2.CopyValuesFrom( Vector2.zeroVector );

			// Only opposite edges are compared: p1-p2 with p3-p4, then p2-p3 with p4-p1.
			Line2 l1 = new Line2( this.p1, this.p2 );
			Line2 l2 = new Line2( this.p3, this.p4 );
			if ( l1.IsParallelTo( l2 ) )
			{
				if ( firstFound )
				{
					l1.CopyValuesTo( edgeCopy );
				}
				else
				{
					l2.CopyValuesTo( edgeCopy );
				}
			}
			Line2 l3 = new Line2( this.p2, this.p3 );
			Line2 l4 = new Line2( this.p4, this.p1 );
			// When both pairs are parallel, as in a parallelogram, this second pair overwrites the
			// first result.
			if ( l3.IsParallelTo( l4 ) )
			{
				if ( firstFound )
				{
					l3.CopyValuesTo( edgeCopy );
				}
				else
				{
					l4.CopyValuesTo( edgeCopy );
				}
			}
		}
		#endregion
	}
}
