#region Using directives

using System;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

#endregion

namespace Brivelin.CyMath.Geo2D
{
	/// <summary>
	/// Represents a Quadrangle in twodimensional space.
	/// </summary>
	/// <remarks>
	/// Since a Quadrangle needs 8 points define an instance as follows:
	/// <code>
	/// Quadrangle2 quadrangle2 = new Quadrangle2( new Vector2(0,0), new Vector2(2,0), new Vector2(2,3), new Vector2(0,3) );
	/// </code>	
	/// </remarks>
	[Serializable()]
	public class Quadrangle2 : IGeo2D, ITransformable, ICloneable, ISerializable, ICopyable<Quadrangle2>
	{
		#region Members
		/// <summary>
		/// [inpsect] points of the Quadrangle
		/// </summary>
		public Vector2 p1 = null;
		public Vector2 p2 = null;
		public Vector2 p3 = null;
		public Vector2 p4 = null;
		private object tag = null;
		#endregion

		#region Constructors
		/// <summary>
		/// Initializes a new instance of the Quadrangle2 class.
		/// </summary>
		public Quadrangle2()
		{
			p1 = new Vector2();
			p2 = new Vector2();
			p3 = new Vector2();
			p4 = new Vector2();
		}



		/// <summary>
		/// Initializes a new instance of the Quadrangle2 class.
		/// </summary>
		/// <param name="p1">The first point</param>
		/// <param name="p2">The second point</param>
		/// <param name="p3">The third point</param>
		/// <param name="p4">The fouth point</param>
		public Quadrangle2( Vector2 p1, Vector2 p2, Vector2 p3, Vector2 p4 )
		{
			if ( p1 == null )
			{
				throw new BaseArgumentNullException( "p1" );
			}
			if ( p2 == null )
			{
				throw new BaseArgumentNullException( "p2" );
			}
			if ( p3 == null )
			{
				throw new BaseArgumentNullException( "p3" );
			}
			if ( p4 == null )
			{
				throw new BaseArgumentNullException( "p4" );
			}
			// Each point is cloned, so the caller keeps ownership of the passed vectors and later
			// changes to them do not reach this instance.
			this.p1 = p1.Clone() as Vector2;
			this.p2 = p2.Clone() as Vector2;
			this.p3 = p3.Clone() as Vector2;
			this.p4 = p4.Clone() as Vector2;
		}
		public Quadrangle2( Poly2 poly )
		{
			if ( poly == null )
			{
				// Only a closed polygon with exactly four points is accepted; the points are
				// cloned so later edits to the polygon do not move this quadrangle.
				throw new BaseArgumentNullException( "poly" );
			}
			if ( !poly.Closed || poly.PointCount != 4 )
			{
				throw new BaseInvalidOperationException( "Polygon must have four points and must be closed" );
			}
			p1 = poly.Points[ 0 ].Clone() as Vector2;
			p2 = poly.Points[ 1 ].Clone() as Vector2;
			p3 = poly.Points[ 2 ].Clone() as Vector2;
			p4 = poly.Points[ 3 ].Clone() as Vector2;
		}
		#endregion

		#region Copy Constructor
		/// <summary>
		/// Initializes a new instance of the Quadrangle2 class.
		/// </summary>
		/// <param name="quadrangle2">The Quadrangle2 to initialize from.</param>
		public Quadrangle2( Quadrangle2 quadrangle2 )
		{
			if ( quadrangle2 == null )
			{
				throw new BaseArgumentNullException( "quadrangle2" );
			}
			p1 = (Vector2)quadrangle2.p1.Clone();
			p2 = (Vector2)quadrangle2.p2.Clone();
			p3 = (Vector2)quadrangle2.p3.Clone();
			p4 = (Vector2)quadrangle2.p4.Clone();
			// The tag is shared by reference, not cloned, so both instances point to the same tag
			// object.
			this.tag = quadrangle2.tag;
		}
		#endregion

		#region Serializable Constructor

		/// <summary>
		/// Initializes a new instance of the Quadrangle2 class.
		/// </summary>
		/// <param name="info">System.Runtime.Serialization.SerializationInfo.</param>
		/// <param name="context">System.Runtime.Serialization.StreamingContext.</param>
		protected Quadrangle2( SerializationInfo info, StreamingContext context )
		{
			// The tag is not part of the serialized data, so a deserialized instance always starts
			// with a null tag.
			p1 = (Vector2)info.GetValue( "p1", typeof( Vector2 ) );
			p2 = (Vector2)info.GetValue( "p2", typeof( Vector2 ) );
			p3 = (Vector2)info.GetValue( "p3", typeof( Vector2 ) );
			p4 = (Vector2)info.GetValue( "p4", typeof( Vector2 ) );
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
			this.p4.Transform( matrix );
		}
		/// <summary>
		/// Returns the BBox2 object of the Geo.
		/// </summary>
		/// <returns>Returns the BBox2 object of the Geo.</returns>
		public BBox2 GetBBox()
		{
			return new BBox2(
				Util.Min(
				Util.Min(
				Util.Min( this.p1.x, this.p2.x ), this.p3.x ), this.p4.x ),

				Util.Min(
				Util.Min(
				Util.Min( this.p1.y, this.p2.y ), this.p3.y ), this.p4.y ),
				Util.Max(
				Util.Max(
				Util.Max( this.p1.x, this.p2.x ), this.p3.x ), this.p4.x ),

				Util.Max(
				Util.Max(
				Util.Max( this.p1.y, this.p2.y ), this.p3.y ), this.p4.y ) );
		}
		/// <summary>
		/// Moves the centre of the Quadrangle2 by dx, dy.
		/// </summary>
		/// <param name="dx">X-dx moves the Quadrangle2's horizontal component.</param>
		/// <param name=" dy">Y-dy moves the Quadrangle2's vertical component.</param>
		public void Translate( double dx, double dy )
		{
			this.p1.Translate( dx, dy );
			this.p2.Translate( dx, dy );
			this.p3.Translate( dx, dy );
			this.p4.Translate( dx, dy );
		}
		/// <summary>
		/// Moves the centre of the Quadrangle2 to the specifed vector.
		/// </summary>
		/// <param name="translation">The Vector2 expressing the new translation.</param>
		public void Translate( Vector2 translation )
		{
			Translate( translation.x, translation.y );
		}
		/// <summary>
		/// Rotates the Quadrangle2 around the center.
		/// </summary>
		/// <param name="angle">
		/// The angle to rotate the Quadrangle2.</param>
		public void Rotate( double angle )
		{
			// Rotation without a center turns the shape about the origin, not about its own
			// centre; for example a point at (2,0) turned by a quarter turn lands near (0,2).
			this.Rotate( Vector2.zeroVector, angle );
		}

		/// <summary>
		/// Rotates the Quadrangle2 around the center.
		/// </summary>
		/// <param name="center">The center point of the rotation.</param>
		/// <param name="angle">The angle to rotate the Quadrangle2.</param>
		public void Rotate( Vector2 center, double angle )
		{
			// Sine and cosine are computed once and shared by all four corners, so every point
			// turns by exactly the same amount.
			double sin = Util.Sin( angle );
			double cos = Util.Cos( angle );

			p1.Rotate( center, sin, cos );
			p2.Rotate( center, sin, cos );
			p3.Rotate( center, sin, cos );
			p4.Rotate( center, sin, cos );
		}
		#endregion

		#region Clone function
		/// <summary>
		/// Creates an identical copy of this instance.
		/// </summary>
		/// <returns>An identical copy of this instance.</returns>
		public virtual object Clone()
		{
			return new Quadrangle2( this );
		}
		#endregion

		#region CopyValues functions

		/// <summary>
		/// Copies the values of this instance to the specified Quadrangle2 instance.
		/// </summary>
		/// <param name="destination">The destination <see cref="Quadrangle2"/>.</param>
		public void CopyValuesTo( Quadrangle2 destination )
		{
			if ( destination == null )
			{
				throw new BaseArgumentNullException( "destination" );
			}
			// Copying onto itself is skipped because it would change nothing.
			if ( destination == this )
			{
				//no value copy needed
				return;
			}
			// Values are written into the destination's existing vectors, so the destination keeps
			// its own point objects and its tag is left unchanged.
			this.p1.CopyValuesTo( destination.p1 );
			this.p2.CopyValuesTo( destination.p2 );
			this.p3.CopyValuesTo( destination.p3 );
			this.p4.CopyValuesTo( destination.p4 );
		}
		/// <summary>
		/// Copies the values of the specified Quadrangle2 instance to this instance.
		/// </summary>
		/// <param name="source">The source <see cref="Quadrangle2"/></param>.
		public void CopyValuesFrom( Quadrangle2 source )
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
		/// Populates a SerializationInfo with the data needed to serialize the Quadrangle2.
		/// </summary>
		/// <param name="info">System.Runtime.Serialization.SerializationInfo.</param>
		/// <param name="context">System.Runtime.Serialization.StreamingContext.</param>
		public virtual void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			info.AddValue( "p1", p1 );
			info.AddValue( "p2", p2 );
			info.AddValue( "p3", p3 );
			info.AddValue( "p4", p4 );
		}
		#endregion		
		#region Properties

		/// <summary>
		/// Gets the area of the Quadrangle2.
		/// </summary>
		public double Area
		{
			get
			{
				return Util.Abs( this.SignedArea );
			}
		}
		/// <summary>
		/// Gets the signed area of the Quadrangle2. The sign represents the orientation (wingind rule).
		/// </summary>
		public double SignedArea
		{
			get
			{

				// This is the shoelace sum over the closed edge chain p4-p1, p1-p2, p2-p3, p3-p4;
				// each term is (x_a - x_b) * (y_a + y_b). For the unit square
				// (0,0),(1,0),(1,1),(0,1) the terms are 0, -1, 0 and -1, so the sum is -2 and half
				// of it is -1.
				double area = ( p4.x - p1.x ) * ( p4.y + p1.y );//calculate the determinants

				area += ( p1.x - p2.x ) * ( p1.y + p2.y );

				area += ( p2.x - p3.x ) * ( p2.y + p3.y );

				area += ( p3.x - p4.x ) * ( p3.y + p4.y );

				// The sum is twice the enclosed area, hence the factor of one half; for a
				// self-crossing quadrangle the two lobes partly cancel.
				return 0.5 * ( area );

			}
		}

		/// <summary>
		/// Gets the WindingRule of the Quadrangle2.
		/// </summary>
		public Util.WindingRule Winding
		{
			get
			{
				double area = SignedArea;

				// A near-zero area means the points are degenerate (collinear or coincident), so
				// no orientation is reported.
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
		public virtual bool IsValid
		{
			get
			{
				try
				{
					// The pair p2 and p4, the opposite corners, is checked here; the pair p1 and
					// p3 is not checked.
					if ( !this.p1.NearEqual( p2 ) && !this.p2.NearEqual( p3 ) && !this.p3.NearEqual( p1 ) && !this.p4.NearEqual( p1 ) && !this.p4.NearEqual( p2 ) && !this.p4.NearEqual( p3 ) )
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
		/// Returns a value indicating whether the specified Vector2 lies within the Quadrangle2 instance, not taking into account points on the edges or vertices of the Quadrangle2 as being inside.
		/// </summary>
		/// <param name="p">The Vector2 to test.</param>
		/// <returns>True if the Vector2 is contained, false if not.</returns>
		public bool Contains( Vector2 p )
		{
			// This delegates to Poly2.IsPointInside on a cloned polygon, so a new polygon is built
			// on every call.
			return CreatePolygon().IsPointInside( p );
		}

		/// <summary>
		/// Returns a value indicating whether the specified Vector2 lies within the Quadrangle2 instance, specifying whether to take into account points on the edges or vertices of the Quadrangle2 as being inside or not.
		/// </summary>		
		/// <param name="p">The Vector2 to test.</param>
		/// <param name="pointsOnEdgesAreInside">Value indicating whether to treat Vector2 points on the edges of the Quadranlge2 as being inside or outside.</param>
		/// <returns>True if the Vector2 is contained, false if not.</returns>
		public bool Contains( Vector2 p, bool pointsOnEdgesAreInside )
		{
			bool a = p.OnLineSegment( p1, p2 );
			bool b = p.OnLineSegment( p2, p3 );
			bool c = p.OnLineSegment( p3, p4 );
			bool d = p.OnLineSegment( p4, p1 );
			// Hits on an edge or vertex are settled here, before the interior test runs, so the
			// flag alone decides the result for boundary points.
			if ( a || b || c || d )
			{
				if ( pointsOnEdgesAreInside == true )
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
		/// Creates a Polgon of the Quadrangle2.
		/// </summary>
		/// <returns>Returns a Polygon of the Quadrangle2.</returns>
		public Poly2 CreatePolygon()
		{
			Poly2 p = new Poly2();
			// The points are cloned so that changes made to the polygon do not move this
			// quadrangle.
			p.Points.Add( p1.Clone() as Vector2 );
			p.Points.Add( p2.Clone() as Vector2 );
			p.Points.Add( p3.Clone() as Vector2 );
			p.Points.Add( p4.Clone() as Vector2 );
			p.Closed = true;
			p.Tag = this.Tag;
			return p;
		}
		#endregion
	}
}
