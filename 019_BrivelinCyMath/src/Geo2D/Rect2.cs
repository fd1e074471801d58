#region Using directives

using System;
using System.Collections.Generic;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Collections;
using System.Runtime.Serialization;

#endregion

namespace Brivelin.CyMath.Geo2D
{
	/// <summary>
	/// Represents a quadrilateral (rectangle) in twodimensional Cartesian space.
	/// </summary>
	/// <remarks>
	/// All corners represent inclusive points.
	/// </remarks>
	[Serializable()]
	public class Rect2 : IGeo2D, ITransformable, ICloneable, ISerializable, ICopyable<Rect2>
	{
		#region Members
		/// <summary>
		/// [inspect] Left bottom corner
		/// </summary>
		public Vector2 leftBottom;
		/// <summary>
		/// [inspect] Left top corner
		/// </summary>
		public Vector2 leftTop;
		/// <summary>
		/// [inspect] Right top corner
		/// </summary>
		public Vector2 rightTop;
		private object tag = null;

		#endregion

		#region Constructors
		/// <summary>
		/// Initializes a new instance of the Rect2 class.
		/// </summary>
		public Rect2()
		{
			leftBottom = new Vector2();
			leftTop = new Vector2();
			rightTop = new Vector2();
		}
		/// <summary>
		/// Initializes a new instance of the Rect2 class.
		/// </summary>
		/// <param name="p1">Left bottom corner</param>
		/// <param name="p2">Left top corner</param>
		/// <param name="p3">Right top corner</param>
		public Rect2( Vector2 p1, Vector2 p2, Vector2 p3 ) : this( p1.x, p1.y, p2.x, p2.y, p3.x, p3.y )
		{
		}
		/// <summary>
		/// Initializes a new instance of the Rect2 class.
		/// </summary>
		/// <param name="x1">x1 value of left bottom corner.</param>
		/// <param name="y1">y1 value of left bottom corner.</param>
		/// <param name="x2">x2 value of left top corner.</param>
		/// <param name="y2">y2 value of left top corner.</param>
		/// <param name="x3">x3 value of right top corner.</param>
		/// <param name="y3">y3 value of right top corner.</param>
		public Rect2( double x1, double y1, double x2, double y2, double x3, double y3 )
		{
			leftBottom = new Vector2( x1, y1 );
			leftTop = new Vector2( x2, y2 );
			rightTop = new Vector2( x3, y3 );
		}

		/// <summary>
		/// Initializes a new instance of the Rect2 class.
		/// </summary>
		/// <param name="leftBottom">The Rect2's left bottom corner.</param>
		/// <param name="width">Width of the Rect2</param>
		/// <param name="height">Height of the Rect2.</param>
		public Rect2( Vector2 leftBottom, double width, double height ) : this( leftBottom.x, leftBottom.y, width, height )
		{
		}


		/// <summary>
		/// Initializes a new instance of the Rect2 class.
		/// </summary>
		/// <param name="x1">x1 value of left bottom corner.</param>
		/// <param name="y1">y1 value of left bottom corner.</param>
		/// <param name="width">Width of the Rect2</param>
		/// <param name="height">Height of the Rect2.</param>
		public Rect2( double x1, double y1, double width, double height )
		{
			leftBottom = new Vector2( x1, y1 );
			// The rectangle is axis-aligned here; for example (1,2) with width 3 and height 4
			// gives leftTop (1,6) and rightTop (4,6).
			leftTop = new Vector2( x1, y1 + height );
			rightTop = new Vector2( x1 + width, y1 + height );
		}

		/// <summary>
		/// Initializes a new instance of the Rect2 class.
		/// </summary>
		/// <remarks>
		/// Converts a Poly2 with exactly four points to this instance.
		/// </remarks>
		/// <param name="poly">The base polygon to convert.</param>
		public Rect2( Poly2 poly )
		{
			if ( poly == null )
			{
				throw new BaseArgumentNullException( "poly" );
			}
			if ( !poly.Closed || poly.PointCount != 4 )
			{
				throw new BaseInvalidOperationException( "Polygon must have four points and must be closed" );
			}
			// Only the bounding box of the polygon is kept, so a rotated or non-rectangular
			// four-point polygon becomes its axis-aligned box.
			BBox2 bbox = poly.GetBBox();
			this.leftBottom = new Vector2( bbox.min.x, bbox.min.y );
			this.leftTop = new Vector2( bbox.min.x, bbox.min.y + bbox.Height );
			this.rightTop = new Vector2( bbox.min.x + bbox.Width, bbox.min.y + bbox.Height );
		}
		#endregion

		#region Copy Constructor
		/// <summary>
		/// Initializes a new instance of the Rect2 class.
		/// </summary>
		/// <param name="source">The rectangle to initialize from.</param>
		public Rect2( Rect2 source )
		{
			if ( source == null )
			{
				throw new BaseArgumentNullException( "source" );
			}
			leftBottom = new Vector2( source.leftBottom );
			// The three stored corners fully define the rectangle; the fourth corner is derived in
			// RightBottom.
			leftTop = new Vector2( source.leftTop );
			rightTop = new Vector2( source.rightTop );
			// The tag is shared by reference with the source instance.
			this.tag = source.tag;
		}
		#endregion

		#region Serializable Constructor

		/// <summary>
		/// Initializes a new instance of the Rect2 class.
		/// </summary>
		/// <param name="info">System.Runtime.Serialization.SerializationInfo.</param>
		/// <param name="context">System.Runtime.Serialization.StreamingContext.</param>
		protected Rect2( SerializationInfo info, StreamingContext context )
		{
			// The tag is not serialized, so a deserialized instance has a null tag.
			leftBottom = (Vector2)info.GetValue( "leftBottom", typeof( Vector2 ) );
			leftTop = (Vector2)info.GetValue( "leftTop", typeof( Vector2 ) );
			rightTop = (Vector2)info.GetValue( "rightTop", typeof( Vector2 ) );
		}

		/// <summary>
		/// Populates a SerializationInfo with the data needed to serialize the Rect2.
		/// </summary>
		/// <param name="info">System.Runtime.Serialization.SerializationInfo.</param>
		/// <param name="context">System.Runtime.Serialization.StreamingContext.</param>
		public virtual void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			info.AddValue( "leftBottom", leftBottom );
			info.AddValue( "leftTop", leftTop );
			info.AddValue( "rightTop", rightTop );
		}
		#endregion
		#region Transform, compute & translate functions
		/// <summary>
		/// Applies a transformation to the instance.
		/// </summary>
		/// <param name="matrix">The transformation matrix.</param>
		public void Transform( Matrix4 matrix )
		{
			this.leftBottom.Transform( matrix );
			this.leftTop.Transform( matrix );
			this.rightTop.Transform( matrix );
		}
		/// <summary>
		/// Returns the BBox2 object of the Geo.
		/// </summary>
		/// <returns>Returns the BBox2 object of the Geo.</returns>
		public BBox2 GetBBox()
		{
			// The derived fourth corner is included so the box stays correct after rotation, when
			// leftBottom no longer holds the minimum values.
			Vector2 rightBottom = this.RightBottom;
			double minx = Util.Min( rightBottom.x, Util.Min( rightTop.x, Util.Min( leftBottom.x, leftTop.x ) ) );
			double maxx = Util.Max( rightBottom.x, Util.Max( rightTop.x, Util.Max( leftBottom.x, leftTop.x ) ) );

			double miny = Util.Min( rightBottom.y, Util.Min( rightTop.y, Util.Min( leftBottom.y, leftTop.y ) ) );
			double maxy = Util.Max( rightBottom.y, Util.Max( rightTop.y, Util.Max( leftBottom.y, leftTop.y ) ) );

			return new BBox2( minx, miny, maxx, maxy );
		}
		/// <summary>
		/// Moves the centre of the Rect2 by dx, dy.
		/// </summary>
		/// <param name="dx">X-dx moves the Rect2's horizontal component.</param>
		/// <param name=" dy">Y-dy moves the Rect2's vertical component.</param>
		public void Translate( double dx, double dy )
		{
			this.leftBottom.Translate( dx, dy );
			this.leftTop.Translate( dx, dy );
			this.rightTop.Translate( dx, dy );
		}
		/// <summary>
		/// Moves the centre of the Rect2 to the specifed vector.
		/// </summary>
		/// <param name="translation">The Vector2 expressing the new translation.</param>
		public void Translate( Vector2 translation )
		{
			Translate( translation.x, translation.y );
		}
		/// <summary>
		/// Rotates the Rect2 around the center.
		/// </summary>
		/// <param name="angle">
		/// The angle to rotate the Rect2.</param>
		public void Rotate( double angle )
		{
			this.Rotate( Vector2.zeroVector, angle );
		}

		/// <summary>
		/// Rotates the Rect2 around the center.
		/// </summary>
		/// <param name="center">The center point of the rotation.</param>
		/// <param name="angle">The angle to rotate the Rect2.</param>
		public void Rotate( Vector2 center, double angle )
		{
			double sin = Util.Sin( angle );
			double cos = Util.Cos( angle );

			leftBottom.Rotate( center, sin, cos );
			leftTop.Rotate( center, sin, cos );
			rightTop.Rotate( center, sin, cos );
		}
		#endregion
		#region Clone function
		/// <summary>
		/// Creates an identical copy of this instance.
		/// </summary>
		/// <returns>An identical copy of this instance.</returns>
		public object Clone()
		{
			return new Rect2( this );
		}
		#endregion
		#region CopyValues functions

		/// <summary>
		/// Copies the values of this instance to the specified <see cref="Rect2"/> instance.
		/// </summary>
		/// <param name="destination">The destination <see cref="Rect2"/>.</param>
		public void CopyValuesTo( Rect2 destination )
		{
			if ( destination == null )
			{
				throw new BaseArgumentNullException( "destination" );
			}
			if ( destination == this )
			{
				//no value copy needed
				return;
			}
			this.leftBottom.CopyValuesTo( destination.leftBottom );
			this.leftTop.CopyValuesTo( destination.leftTop );
			this.rightTop.CopyValuesTo( destination.rightTop );
		}
		/// <summary>
		/// Copies the values of the specified Rect2 instance to this instance.
		/// </summary>
		/// <param name="source">The source <see cref="Rect2"/></param>.
		public void CopyValuesFrom( Rect2 source )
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

		#region Properties
		/// <summary>
		/// Right bottom corner
		/// </summary>
		public Vector2 RightBottom
		{
			get
			{
				// This is the fourth corner of the parallelogram: leftBottom plus the top edge
				// vector. For example (0,0) + ((3,4) - (0,4)) gives (3,0).
				return leftBottom + ( rightTop - leftTop );
			}
		}
		/// <summary>
		/// Width of the Rect2.
		/// </summary>
		public double Width
		{
			get
			{
				// Width and height are edge lengths rather than coordinate differences, so they
				// stay correct and non-negative after rotation.
				return leftTop.GetDistanceTo( rightTop );
			}
		}
		/// <summary>
		/// Height of the Rect2
		/// </summary>
		public double Height
		{
			get
			{
				return leftBottom.GetDistanceTo( leftTop );
			}
		}
		/// <summary>
		/// Area of the Rect2.
		/// </summary>
		public double Area
		{
			get
			{
				return Width * Height;
			}
		}
		/// <summary>
		/// Gets or sets the tag.
		/// </summary>
		public object Tag
		{
			get
			{
				return this.tag;
			}
			set
			{
				this.tag = value;
			}
		}
		#endregion
		#region Util functions
		/// <summary>
		/// Returns the center point of the instance.
		/// </summary>
		/// <returns>The center point.</returns>
		public Vector2 GetCenter()
		{
			Vector2 leftTopToRightTopHalf = 0.5 * ( rightTop - leftTop );
			Vector2 leftBottomToLeftTopHalf = 0.5 * ( leftTop - leftBottom );
			// The centre is leftBottom plus half of each edge vector; for example (0,0), with
			// width 4 and height 2, gives (2,1).
			return leftBottom + leftTopToRightTopHalf + leftBottomToLeftTopHalf;
		}

		/// <summary>
		/// Creates a Polgon of the Rect2.
		/// </summary>
		/// <returns>Returns a Polygon of the Rect2.</returns>
		public Poly2 CreatePolygon()
		{
			Poly2 p = new Poly2();
			p.Points.Add( leftBottom.Clone() as Vector2 );
			// RightBottom already returns a new vector, so it is added without a clone. The order
			// leftBottom, rightBottom, rightTop, leftTop walks the outline without crossing.
			p.Points.Add( RightBottom );
			p.Points.Add( rightTop.Clone() as Vector2 );
			p.Points.Add( leftTop.Clone() as Vector2 );
			p.Closed = true;
			p.Tag = this.Tag;
			return p;
		}
		/// <summary>
		/// Merges this instance with the specified Rect2 if both share exactly two corners.
		/// </summary>
		/// <param name="other">The Rect2 to merge with.</param>
		/// <returns>The merged Rect2, or null if the instances don't share exactly two corners.</returns>
		internal Rect2 MergeWith( Rect2 other )
		{
			// The shared corners are collected from this rectangle's polygon and matched
			// near-equal against the other rectangle's corners.
			Poly2 p1 = this.CreatePolygon();
			Poly2 p2 = other.CreatePolygon();
			Vector2List s = new Vector2List( p1.PointCount );
			for ( int i = 0; i < p1.PointCount; i++ )
			{
				Vector2 p = p1.Points[ i ];
				if ( p2.IsPointOfPoly( p, true ) )
				{
					s.Add( p );
				}
			}
			// Exactly two shared corners means a common edge. Those corners are removed from both
			// polygons, and the four remaining outer corners form the merged polygon.
			if ( s.Count == 2 )
			{
				foreach ( Vector2 p4 in s )
				{
					p1.Points.RemoveNearEqual( p4 );
					p2.Points.RemoveNearEqual( p4 );
				}
				Poly2 po = new Poly2( p1 );
				po.Points.AddRange( p2.Points );
				// Rect2(Poly2) takes the bounding box, so the point order of the combined list
				// does not matter; for example (0,0)-(1,1) merged with (1,0)-(2,1) gives
				// (0,0)-(2,1).
				return new Rect2( po );
			}
			return null;
		}
		#endregion
	}
}
