#region Using directives

using System;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

#endregion

namespace Brivelin.CyMath.Geo2D
{
	/// <summary>
	/// Represents a Triangle in twodimensional space.
	/// </summary>
	/// <remarks>
	/// Since a Triangle needs 6 points define an instance as follows:
	/// <code>
	/// Triangle2 triangle2 = new Triangle2( new Vector2(0,0), new Vector2(2,0), new Vector2(1,3) );
	/// </code>	
	/// </remarks>
	[Serializable()]
	public class Triangle2 : IGeo2D, ITransformable, ICloneable, ISerializable, ICopyable<Triangle2>
	{
		#region Members
		/// <summary>
		/// [inpsect] points of the Triangle
		/// </summary>
		public Vector2 p1 = null;
		public Vector2 p2 = null;
		public Vector2 p3 = null;
		private object tag = null;
		#endregion

		#region Constructors
		/// <summary>
		/// Initializes a new instance of the Triangle2 class.
		/// </summary>
		public Triangle2()
		{
			p1 = new Vector2();
			p2 = new Vector2();
			p3 = new Vector2();
		}



		/// <summary>
		/// Initializes a new instance of the Triangle2 class.
		/// </summary>
		/// <param name="p1">The first point</param>
		/// <param name="p2">The second point</param>
		/// <param name="p3">The third point</param>
		public Triangle2( Vector2 p1, Vector2 p2, Vector2 p3 )
		{
			if ( p1 == null )
			{
				throw new BaseArgumentNullException( "p1", "Triangle2" );
			}
			if ( p2 == null )
			{
				throw new BaseArgumentNullException( "p2", "Triangle2" );
			}
			if ( p3 == null )
			{
				throw new BaseArgumentNullException( "p3", "Triangle2" );
			}
			// The points are cloned, so the caller keeps ownership of the passed vectors.
			this.p1 = (Vector2)p1.Clone();
			this.p2 = (Vector2)p2.Clone();
			this.p3 = (Vector2)p3.Clone();
		}
		public Triangle2( Poly2 poly )
		{
			if ( poly == null )
			{
				throw new BaseArgumentNullException( "poly" );
			}
			// Only a closed polygon with exactly three points is accepted; the points are cloned
			// from it.
			if ( !poly.Closed || poly.PointCount != 3 )
			{
				throw new BaseInvalidOperationException( "Polygon must have three points and must be closed" );
			}
			p1 = poly.Points[ 0 ].Clone() as Vector2;
			p2 = poly.Points[ 1 ].Clone() as Vector2;
			p3 = poly.Points[ 2 ].Clone() as Vector2;
		}
		#endregion

		#region Copy Constructor
		/// <summary>
		/// Initializes a new instance of the Triangle2 class.
		/// </summary>
		/// <param name="triangle2">The Triangle2 to initialize from.</param>
		public Triangle2( Triangle2 triangle2 )
		{
			if ( triangle2 == null )
			{
				throw new BaseArgumentNullException( "triangle2", "Triangle2" );
			}
			p1 = (Vector2)triangle2.p1.Clone();
			p2 = (Vector2)triangle2.p2.Clone();
			p3 = (Vector2)triangle2.p3.Clone();
			// The tag is shared by reference with the source triangle.
			this.tag = triangle2.tag;
		}
		#endregion

		#region Serializable Constructor

		/// <summary>
		/// Initializes a new instance of the Triangle2 class.
		/// </summary>
		/// <param name="info">System.Runtime.Serialization.SerializationInfo.</param>
		/// <param name="context">System.Runtime.Serialization.StreamingContext.</param>
		protected Triangle2( SerializationInfo info, StreamingContext context )
		{
			p1 = (Vector2)info.GetValue( "p1", typeof( Vector2 ) );
			p2 = (Vector2)info.GetValue( "p2", typeof( Vector2 ) );
			p3 = (Vector2)info.GetValue( "p3", typeof( Vector2 ) );
		}
		#endregion

		#region Transform, compute & translate functions
		/// <summary>
		/// Applies a transformation to the instance.
		/// </summary>
		/// <param name="matrix">The transformation matrix.</param>
		public void Transform( Matrix4 matrix )
		{
			this.p1.Transform( matrix );
			this.p2.Transform( matrix );
			this.p3.Transform( matrix );
		}
		/// <summary>
		/// Returns the BBox2 object of the Geo.
		/// </summary>
		/// <returns>Returns the BBox2 object of the Geo.</returns>
		public BBox2 GetBBox()
		{
			return new BBox2( Util.Min( Util.Min( this.p1.x, this.p2.x ), this.p3.x ), Util.Min( Util.Min( this.p1.y, this.p2.y ), this.p3.y ), Util.Max( Util.Max( this.p1.x, this.p2.x ), this.p3.x ), Util.Max( Util.Max( this.p1.y, this.p2.y ), this.p3.y ) );
		}
		/// <summary>
		/// Moves the centre of the Triangle2 by dx, dy.
		/// </summary>
		/// <param name="dx">X-dx moves the Triangle2's horizontal component.</param>
		/// <param name=" dy">Y-dy moves the Triangle2's vertical component.</param>
		public void Translate( double dx, double dy )
		{
			this.p1.Translate( dx, dy );
			this.p2.Translate( dx, dy );
			this.p3.Translate( dx, dy );
		}
		/// <summary>
		/// Moves the centre of the Triangle2 to the specifed vector.
		/// </summary>
		/// <param name="translation">The Vector2 expressing the new translation.</param>
		public void Translate( Vector2 translation )
		{
			Translate( translation.x, translation.y );
		}
		/// <summary>
		/// Rotates the Triangle2 around the center.
		/// </summary>
		/// <param name="angle">
		/// The angle to rotate the Triangle2.</param>
		public void Rotate( double angle )
		{
			this.Rotate( Vector2.zeroVector, angle );
		}

		/// <summary>
		/// Rotates the Triangle2 around the center.
		/// </summary>
		/// <param name="center">The center point of the rotation.</param>
		/// <param name="angle">The angle to rotate the Triangle2.</param>
		public void Rotate( Vector2 center, double angle )
		{
			double sin = Util.Sin( angle );
			double cos = Util.Cos( angle );

			p1.Rotate( center, sin, cos );
			p2.Rotate( center, sin, cos );
			p3.Rotate( center, sin, cos );
		}
		#endregion

		#region Clone function
		/// <summary>
		/// Creates an identical copy of this instance.
		/// </summary>
		/// <returns>An identical copy of this instance.</returns>
		public object Clone()
		{
			return new Triangle2( this );
		}
		#endregion

		#region CopyValues functions

		/// <summary>
		/// Copies the values of this instance to the specified Triangle2 instance.
		/// </summary>
		/// <param name="destination">The destination <see cref="Triangle2"/>.</param>
		public void CopyValuesTo( Triangle2 destination )
		{
			if ( destination == null )
			{
				throw new BaseArgumentNullException( "destination" );
			}
			// Unlike Quadrangle2, this method has no self-copy check here; CopyValuesFrom performs
			// it before delegating.
			this.p1.CopyValuesTo( destination.p1 );
			this.p2.CopyValuesTo( destination.p2 );
			this.p3.CopyValuesTo( destination.p3 );
		}
		/// <summary>
		/// Copies the values of the specified <see cref="Triangle2"/> instance to this instance.
		/// </summary>
		/// <param name="source">The source <see cref="Triangle2"/></param>.
		public void CopyValuesFrom( Triangle2 source )
		{
			if ( source == null )
			{
				throw new BaseArgumentNullException( "source" );
			}
			if ( source == this )
			{
				//no value copy needed
				return;
			}
			source.CopyValuesTo( this );
		}
		#endregion

		#region ISerializable Members

		/// <summary>
		/// Populates a SerializationInfo with the data needed to serialize the Triangle2.
		/// </summary>
		/// <param name="info">System.Runtime.Serialization.SerializationInfo.</param>
		/// <param name="context">System.Runtime.Serialization.StreamingContext.</param>
		public virtual void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			info.AddValue( "p1", p1 );
			info.AddValue( "p2", p2 );
			info.AddValue( "p3", p3 );
		}
		#endregion
		#region Properties

		/// <summary>
		/// Gets the area of the Triangle2.
		/// </summary>
		public double Area
		{
			get
			{
				return Util.Abs( this.SignedArea );
			}
		}

		/// <summary>
		/// Gets the signed area of the triangle. The sign represents the orientation (wingind rule).
		/// </summary>
		public double SignedArea
		{
			get
			{
				Vector2 AC = p3 - p1;
				Vector2 AB = p2 - p1;
				// This is half of |AC|·|AB|·sin of the angle between the two edges. The sign comes
				// from that angle difference. For (0,0),(2,0),(0,2) the angle is π/2 and the area
				// is 0.5·2·2·1 = 2.
				double cross = AC.Angle - AB.Angle;
				return 0.5 * AC.Length * AB.Length * Util.Sin( cross );
			}
		}

		/// <summary>
		/// Gets the WindingRule of the Triangle2.
		/// </summary>
		public Util.WindingRule Winding
		{
			get
			{
				double area = SignedArea;

				// A near-zero area means the three points are collinear or coincident, so no
				// winding is reported.
				if ( Util.NearZero( area ) )
				{
					return Util.WindingRule.None;
				}
				else if ( area > 0 )
				{
					return Util.WindingRule.CounterClockwise;
				}
				else
				{
					return Util.WindingRule.Clockwise;
				}
			}
		}
		/// <summary>
		/// Gets a value indicating whether the instance's members are setted accurate.
		/// </summary>
		/// <remarks>
		/// Not setted accurate means i.e. that two of this points are equal.
		/// </remarks>
		public bool IsValid
		{
			get
			{
				try
				{
					if ( !this.p1.NearEqual( p2 ) && !this.p2.NearEqual( p3 ) && !this.p3.NearEqual( p1 ) )
					{
						return true;
					}
					else
					{
						return false;
					}
				}
				catch ( System.SystemException e )
				{
					Logging.Log( this, GetType().FullName + "::IsValid", e.Message, LoggingType.Warning );
					return false;
				}
			}
		}
		/// <summary>
		/// Gets or sets the tag.
		/// </summary>
		public object Tag
		{
			get
			{
				return tag;
			}
			set
			{
				tag = value;
			}
		}
		#endregion
		#region Util functions

		/// <summary>
		/// Returns a value indicating whether the specified Vector2 lies within the Triangle2.
		/// </summary>
		/// <param name="p">The Vector2 to test.</param>
		/// <returns>True if the Vector2 is contained, false if not.</returns>
		public bool Contains( Vector2 p )
		{
			//test point and p1 on the same side of edge p2-p3
			bool b1 = Vector2.OnSameSide( p, p1, p2, p3 );
			//test point and p2 on the same side of edge p1-p3
			bool b2 = Vector2.OnSameSide( p, p2, p1, p3 );
			//test point and p3 on the same side of edge p1-p2
			bool b3 = Vector2.OnSameSide( p, p3, p1, p2 );
			//If all pairings of test point with third point yield same-sign cross-products, then point is inside or on boundary of triangle. 
			if ( b1 && b2 && b3 )
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Returns a value indicating whether the specified Vector2 lies within the Trianlge2 instance, specifying whether to take into account points on the edges or vertices of the Triangle2 as being inside or not.
		/// </summary>		
		/// <param name="p">The Vector2 to test.</param>
		/// <param name="PointsOnEdgesAreInside">Value indicating whether to treat Vector2 points on the edges of the Triangle2 as being inside or outside.</param>
		/// <returns>True if the Vector2 is contained, false if not.</returns>
		public bool Contains( Vector2 p, bool PointsOnEdgesAreInside )
		{
			bool a = p.OnLineSegment( p1, p2 );
			bool b = p.OnLineSegment( p2, p3 );
			bool c = p.OnLineSegment( p3, p1 );
			// Boundary hits are settled here, before the same-side test, so the flag alone decides
			// the result for edge and vertex points.
			if ( a || b || c )
			{
				if ( PointsOnEdgesAreInside == true )
				{
					return true;
				}
				else
				{
					return false;
				}
			}
			else
			{
				return this.Contains( p );
			}
		}

		/// <summary>
		/// Creates a Polgon of the Triangle2.
		/// </summary>
		/// <returns>Returns a Polygon of the Triangle2.</returns>
		public Poly2 CreatePolygon()
		{
			Poly2 p = new Poly2();
			// The indices returned by Add are kept in local variables but never used.
			int i = p.Points.Add( (Vector2)p1.Clone() );
			int j = p.Points.Add( (Vector2)p2.Clone() );
			int a = p.Points.Add( (Vector2)p3.Clone() );
			p.Closed = true;
			p.Tag = this.Tag;
			return p;
		}
		/// <summary>
		/// Returns the number of points of this instance that are near equal to a point of the specified Triangle2.
		/// </summary>
		/// <param name="other">The Triangle2 to compare with.</param>
		/// <returns>The number of shared points.</returns>
		internal int CountSharedPoints( Triangle2 other )
		{
			int count = 0;
			// Each point of this triangle is counted at most once, even if it is near-equal to
			// several points of the other triangle.
			if ( this.p1.NearEqual( other.p1 ) || this.p1.NearEqual( other.p2 ) || this.p1.NearEqual( other.p3 ) )
			{
				count++;
			}
			if ( this.p2.NearEqual( other.p1 ) || this.p2.NearEqual( other.p2 ) || this.p2.NearEqual( other.p3 ) )
			{
				count++;
			}
			if ( this.p3.NearEqual( other.p1 ) || this.p3.NearEqual( other.p2 ) || this.p3.NearEqual( other.p3 ) )
			{
				count++;
			}
			return count;
		}
		/// <summary>
		/// Creates a Rect2 from this instance and the specified Triangle2 if both have a right angle at their unshared point.
		/// </summary>
		/// <param name="other">The Triangle2 to combine with.</param>
		/// <returns>The resulting Rect2, or null if the triangles don't form a rectangle.</returns>
		internal Rect2 CreateRectWith( Triangle2 other )
		{
			int x = 0;
			int y = 0;
			// The first point of each triangle that matches no point of the other triangle is
			// found; 0 means every point is shared, and the method then returns null.
			if ( !this.p1.NearEqual( other.p1 ) && !this.p1.NearEqual( other.p2 ) && !this.p1.NearEqual( other.p3 ) )
			{
				x = 1;
			}
			else if ( !this.p2.NearEqual( other.p1 ) && !this.p2.NearEqual( other.p2 ) && !this.p2.NearEqual( other.p3 ) )
			{
				x = 2;
			}
			else if ( !this.p3.NearEqual( other.p1 ) && !this.p3.NearEqual( other.p2 ) && !this.p3.NearEqual( other.p3 ) )
			{
				x = 3;
			}
			if ( !other.p1.NearEqual( this.p1 ) && !other.p1.NearEqual( this.p2 ) && !other.p1.NearEqual( this.p3 ) )
			{
				y = 1;
			}
			else if ( !other.p2.NearEqual( this.p1 ) && !other.p2.NearEqual( this.p2 ) && !other.p2.NearEqual( this.p3 ) )
			{
				y = 2;
			}
			else if ( !other.p3.NearEqual( this.p1 ) && !other.p3.NearEqual( this.p2 ) && !other.p3.NearEqual( this.p3 ) )
			{
				y = 3;
			}
			if ( x == 0 || y == 0 )
			{
				return null;
			}
			// Both unshared corners must be near right angles; together with the shared hypotenuse
			// this makes the two triangles halves of one rectangle.
			double angle1 = Util.Abs( this.GetAngleAt( x ) );
			double angle2 = Util.Abs( other.GetAngleAt( y ) );
			if ( !Util.NearEqual( angle1, Math.PI / 2.0 ) || !Util.NearEqual( angle2, Math.PI / 2.0 ) )
			{
				return null;
			}
			// The right-angle corner is passed as the middle argument, the left-top slot, so its
			// two neighbours become the adjacent corners; the other triangle's points are not used
			// beyond the angle check.
			switch ( x )
			{
				case 1:
					return new Rect2( this.p2, this.p1, this.p3 );
				case 2:
					return new Rect2( this.p1, this.p2, this.p3 );
				case 3:
					return new Rect2( this.p1, this.p3, this.p2 );
			}
			return null;
		}

		/// <summary>
		/// Returns the angle at the specified corner.
		/// </summary>
		/// <param name="index">The corner (1, 2 or 3).</param>
		/// <returns>The angle at the corner, or 0 for an unknown corner.</returns>
		internal double GetAngleAt( int index )
		{
			switch ( index )
			{
				case 1:
					// The first argument is the vertex whose angle is measured; the other two are
					// the ends of the rays from it.
					return Vector2.AngleBetweenThreePoints( p1, p2, p3 );
				case 2:
					return Vector2.AngleBetweenThreePoints( p2, p1, p3 );
				case 3:
					return Vector2.AngleBetweenThreePoints( p3, p1, p2 );
			}
			return 0.0;
		}
		#endregion
	}
}
