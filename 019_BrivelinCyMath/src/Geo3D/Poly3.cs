/*
 * Models a 3D polygon or polyline as an ordered Vector3List plus a closed flag. Edge i runs from
 * point i to point i + 1, and when the polygon is closed a last edge wraps back to point 0. Most
 * geometric queries start from GetPolygonPlane, a normal averaged over all points: Area, Convex,
 * FlatWidth and Flatten(PlaneSelf) project into that plane and hand the work to Poly2, while Split
 * and Difference project to 2D, run the 2D algorithm and lift the results back with the inverse
 * matrix. Points are reference objects that Transform, Translate, Rotate, Scale and the
 * edge-offset methods change in place, so anyone holding a point taken from Points or the indexer
 * sees those changes. ValidatePolygon guards most operations and throws when a closed polygon has
 * fewer than three points or an open one fewer than two.
 */
#region Using directives
using System;
using System.Runtime.Serialization;
using System.Collections.Generic;
using System.Reflection;
using System.Security.Permissions;
using System.Text;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
#endregion

namespace Brivelin.CyMath.Geo3D
{
	/// <summary>
	/// A 3D polygon.
	/// </summary>
	[Serializable()]
    public class Poly3 : IGeo3D, ITransformable, ICloneable, ISerializable
	{
        /// <summary>
        /// Bit flags that choose which checks UserValidation runs. Each value is a distinct power
        /// of two, so flags can be combined with | and each one is tested with a bitwise AND.
        /// </summary>
        [Flags]
        public enum UserValidationFlags
        {
            /// <summary>
            /// No checks at all: UserValidation called with None returns true and leaves the
            /// polygon untouched.
            /// </summary>
            None = 0,
            /// <summary>
            /// The polygon has non-zero size.
            /// </summary>
            ZeroSize = 1,
            /// <summary>
            /// All polygon points on same plane.
            /// </summary>
            Coplanar = 2,
            /// <summary>
            /// Edges do not cross each other.
            /// </summary>
            SelfIntersecting = 4,
            /// <summary>
            /// Duplicate points removed.
            /// </summary>
            RemoveDuplicates = 8,
            // names of other versions the 013 files use: same-meaning values, the rest added at the end.
            CheckDebugOverlapping = 0x10,
            CheckDebugProject = 0x20,
            CheckDebugVertexCount = 0x40
        }

        /// <summary>
        /// Currently checks ZeroSize and SelfIntersecting.
        /// </summary>
        public const UserValidationFlags defaultUserValidationFlags =
            UserValidationFlags.ZeroSize |
            UserValidationFlags.SelfIntersecting;

        /// <summary>
        /// Combines ZeroSize, SelfIntersecting and RemoveDuplicates. Passing it to UserValidation
        /// runs both checks and, only if both pass, strips duplicate points.
        /// </summary>
        public const UserValidationFlags allUserValidationFlags =
            UserValidationFlags.ZeroSize |
            UserValidationFlags.SelfIntersecting |
            UserValidationFlags.RemoveDuplicates;

        // -----------------------------------
        // Fields
        // -----------------------------------
        private Vector3List points;
        /// <summary>
        /// False means an open polyline: EdgeCount is then PointCount - 1 and GetEdge never wraps
        /// from the last point back to the first.
        /// </summary>
        private bool closed;
        /// <summary>
        /// Caller-owned payload. The copy constructor and Clone carry the reference over, but
        /// CopyValuesFrom and serialization leave it out, so a deserialized polygon starts with a
        /// null Tag.
        /// </summary>
        private object tag;

        /// <summary>
        /// Splits a planar polygon by working in 2D. The points are mapped so the polygon's plane
        /// becomes z = 0, Poly2.Split runs with a 1e-8 tolerance, and each resulting Poly2 is
        /// lifted back with the inverted matrix. Any exception is swallowed and yields an empty
        /// list; this covers a null argument and the exception GetPolygonPlane throws for fewer
        /// than three points.
        /// </summary>
        public static List<Poly3> Split( Poly3 poly3ToSplit )
        {
            try
            {
                Plane plane = poly3ToSplit.GetPolygonPlane();
                // PlanePN takes a point and a normal. For the unit normal GetPolygonPlane
                // produces, Normal * D is the plane point closest to the origin, because the plane
                // holds every x with Normal·x = D. Example: a polygon lying at z = 5 with normal
                // (0,0,1) gives D = 5 and point (0,0,5).
                PlanePN planeFromNormal
                    = new PlanePN( plane.Normal * plane.D, plane.Normal );

                Matrix34 matrixToPlane = null;

                // A normal within 1e-6 of +z means the plane is already horizontal, so a
                // translation by -Point.z drops it onto z = 0 with no rotation; in the example
                // above that is a shift of (0,0,-5). Any other normal, including (0,0,-1), takes
                // the general inverse plane matrix.
                if ( Math.Abs( planeFromNormal.Normal.z - 1 ) > 1e-6 )
                {
                    matrixToPlane = planeFromNormal.CreateInverseMatrix();
                }
                else
                {
                    matrixToPlane = Matrix34.Translation( 0,
                        0, -planeFromNormal.Point.z );
                }

                Poly2 poly2ToSplit = Poly3Ex.ConvertInPlane(
                    matrixToPlane, poly3ToSplit );

                List< Poly3 > polys = new List<Poly3>();
                List< Poly2 > polysTemp = Poly2.Split( poly2ToSplit, 0.00000001 );
                // The inverse maps the 2D results, read at z = 0, back into the source plane. It
                // has to be the inverse of the same matrix used for the forward projection, or the
                // pieces land in a different plane.
                Matrix34 matrixFromPlane = Matrix34.Invert( matrixToPlane );

                foreach ( Poly2 poly2Temp in polysTemp )
                {
                    // Each piece is built with the default constructor and its Closed flag is not
                    // set here, so it keeps the constructor's false.
                    Poly3 poly3 = new Poly3();

                    foreach ( Vector2 vector2 in poly2Temp.Points )
                    {
                        // Each 2D vertex is placed at z = 0 in plane space before being mapped
                        // back, so the output lies in the polygon's own plane.
                        poly3.Points.Add( matrixFromPlane.MultPoint(
                            vector2.x, vector2.y, 0 ) );
                    }

                    polys.Add( poly3 );
                }

                return polys;
            }
            catch
            {
                return new List< Poly3 >();
            }
        }

        /// <summary>
        /// Subtracts ope from basePoly inside basePoly's plane. Both polygons are projected with
        /// the matrix derived from basePoly alone, clipped with Poly2Clipper's Difference
        /// operation, and the results mapped back. A null or empty clip result returns null, while
        /// an exception returns an empty list, so callers must handle both outcomes.
        /// </summary>
        public static List< Poly3 > Difference( Poly3 basePoly, Poly3 ope )
        {
            try
            {
                Plane plane = basePoly.GetPolygonPlane();
                PlanePN planeFromNormal
                    = new PlanePN( plane.Normal * plane.D, plane.Normal );

                Matrix34 matrix = null;

                // Same horizontal-plane shortcut as in Split: a normal of +z needs only a
                // translation down to z = 0.
                if ( Math.Abs( planeFromNormal.Normal.z - 1 ) > 1e-6 )
                {
                    matrix = planeFromNormal.CreateInverseMatrix();
                }
                else
                {
                    matrix = Matrix34.Translation( 0,
                        0, -planeFromNormal.Point.z );
                }

                Poly2 poly2Base = Poly3Ex.ConvertInPlane( matrix, basePoly );
                // ope is projected with basePoly's matrix, not its own, so both polygons share one
                // 2D frame for the clip.
                Poly2 poly2Op = Poly3Ex.ConvertInPlane( matrix, ope );

                Poly2List resList = Poly2Clipper.Clip(
                    Brivelin.CyMath.Geo2D.Poly2Clipper.OperationType.Difference,
                    poly2Base, poly2Op );

                // Returns null here, not an empty list, which tells an empty clip apart from a
                // failure caught below.
                if ( null == resList || !( resList.Count >= 1 ) )
                {
                    return null;
                }

                List< Poly3 > polys = new List<Poly3>();
                Matrix34 matrixFromPlane = Matrix34.Invert( matrix );

                foreach ( Poly2 poly2 in resList )
                {
                    Poly3 poly3 = new Poly3();

                    foreach ( Vector2 vector2 in poly2.Points )
                    {
                        poly3.Points.Add( matrixFromPlane.MultPoint(
                            vector2.x, vector2.y, 0 ) );
                    }

                    polys.Add( poly3 );
                }

                return polys;
            }
            catch
            {
                return new List<Poly3>();
            }
        }

        // ---------------------------------------------------------
        // Public properties
        // ---------------------------------------------------------

        /// <summary>
        /// Return the list of points in this Polygon.
        /// </summary>
        public Vector3List Points { get { return points; } }

        /// <summary>
        /// The number of points in this polygon.
        /// </summary>
        public int PointCount { get { return points.Count; } }

        /// <summary>
        /// The number of edges in this polygon.  The count is the same as PointCount
        /// when its edge is closed, but one less than the count when it is open.
        /// </summary>
        public int EdgeCount {
            // Closing the polygon adds the wrap edge from the last point to point 0. An empty open
            // polygon yields -1, which loops such as Length and GetEdges treat as no edges.
            get {
			    if ( closed )
			    {
				    return points.Count;
			    }

			    // Poly is not closed, so subtract off the 
			    // non-existant (open) edge.
			    return points.Count - 1;
            }
        }

        /// <summary>
        /// Determine if this polygon is closed.  A closed polygon has an edge
        /// that connects the last point to the first point in the Points list,
        /// whereas an open polygon stops at the last point in the list.
        /// </summary>
        public bool Closed { get { return closed; } set { closed = value; } }

        /// <summary>
        /// Convexity is decided in 2D after projecting into the polygon's own plane, so this throws
        /// for polygons that fail ValidatePolygon or have fewer than three points.
        /// </summary>
        public bool Convex {
		    get {
                return Flatten( Util.PlaneType.PlaneSelf ).Convex;
		    }
        }

        /// <summary>
        /// The area.  The value is always non-negative.
        /// </summary>
        public double Area { get { return Math.Abs( SignedArea ); } }

        /// <summary>
        /// Poly2 computes this in the frame produced by FlattenToPlane, so the sign follows the
        /// point order as seen in that frame. Area and Winding both derive from this value.
        /// </summary>
        public double SignedArea {
            get { return Flatten( Util.PlaneType.PlaneSelf ).SignedArea; }
        }

        /// <summary>
        /// Near-zero area, as for collinear or coincident points, reports None. Otherwise a
        /// positive signed area reads as CounterClockwise and a negative one as Clockwise.
        /// </summary>
        public Util.WindingRule Winding { get {
                    double sa = SignedArea;

                    if ( Util.NearZero( sa ) )
                    {
                        return Util.WindingRule.None;
                    }

                    return 0 < sa ?
                        Util.WindingRule.CounterClockwise : Util.WindingRule.Clockwise;
            }
            // Reverses the traversal direction while keeping point 0 in place. count is read
            // first, then ValidatePolygon throws for too few points before any swap. Asking for
            // the winding already reported returns without changes.
            set {
                int count = PointCount;
                ValidatePolygon();

                if ( this.Winding == value )
                {
                    // Nothing to do.
                    return;
                }

                // revEnd is count / 2 rounded up. Example: count 5 gives revEnd 3 and swaps 1↔4
                // and 2↔3, giving order 0,4,3,2,1. Count 4 gives revEnd 2 and swaps only 1↔3,
                // giving 0,3,2,1 with the middle point 2 fixed.
                int revEnd = count % 2 != 0 ? ( count / 2 ) + 1 : count / 2;
                for ( int i = 1; i < revEnd; i++ )
                {
                    Vector3 temp = points[i];
                    points[i] = points[count-i];
                    points[count-i] = temp;
                }
            }
        }

        /// <summary>
        /// Compute the sum of the lengths of all the edges in the polygon.
        /// </summary>
        public double Length {
            // One Line3 serves as the buffer for every edge, so no edge object is allocated per
            // iteration. Closed polygons include the wrap edge: a unit square measures 4 when
            // closed and 3 when open.
            get	{
                double length = 0.0;
                Line3 edge = new Line3();

                for ( int i = 0; i < EdgeCount; i++ )
                {
                    GetEdge( i, edge );
                    length += edge.Length;
                }

                return length;
            }
        }

        /// <summary>
        /// The width of the polygon when it is flattened into its own plane.
        /// </summary>
        public double FlatWidth
        {
            get
            {
                // Zero or one point has no extent.
                if ( PointCount <= 1 )
                {
                    return 0;
                }

                BBox3 bb = GetBBox();

                // Two points cannot define a plane, so the segment is handled from its bounding
                // box. At equal heights bb.Width is returned; otherwise Width and Depth combine as
                // a hypotenuse, e.g. 3 and 4 give 5.
                if ( PointCount == 2 )
                {
                    if ( Util.NearZero( points[1].z - points[0].z ) )
                    {
                        return bb.Width;
                    }

                    return Util.Sqrt( bb.Width * bb.Width + bb.Depth * bb.Depth );
                }

		        Plane plane = GetPolygonPlane();

                // Normal near +z uses the box Width directly. Normal z near 0 (a vertical plane)
                // combines Width and Depth as a hypotenuse. A normal of (0,0,-1) matches neither
                // test and goes to the projection below.
                if ( Util.NearEqual( plane.Normal.z, 1 ) )
                {
                    return bb.Width;
                }
                if ( Util.NearEqual( plane.Normal.z, 0 ) )
                {
                    return Util.Sqrt( bb.Width * bb.Width + bb.Depth * bb.Depth );
                }

                // Sloped planes fall back to projecting into the polygon's own plane and measuring
                // the 2D bounding box.
                return Flatten( Util.PlaneType.PlaneSelf ).GetBBox().Width;
            }
        }

        /// <summary>
        /// The height of the polygon when it is flattened into its own plane.
        /// </summary>
        public double FlatHeight
        {
            // Same branch structure as FlatWidth. Depth is returned for horizontal cases, Height
            // for vertical planes and for two points at different heights, and the 2D box height
            // after projection for sloped planes.
            get
            {
                if (PointCount <= 1)
                {
                    return 0;
                }

                BBox3 bb = this.GetBBox();

                if (PointCount == 2)
                {
                    if ( Util.NearZero( points[1].z - points[0].z ) )
                    {
                        return bb.Depth;
                    }

                    return bb.Height;
                }

                Plane plane = GetPolygonPlane();

                if ( Util.NearEqual( plane.Normal.z, 1 ) )
                {
                    return bb.Depth;
                }
                if ( Util.NearEqual( plane.Normal.z, 0 ) )
                {
                    return bb.Height;
                }

                return Flatten( Util.PlaneType.PlaneSelf ).GetBBox().Height;
            }
        }

        /// <summary>
        /// Zero for fewer than two points, and two points report their segment's Line3.Angle. With
        /// three or more, the first edge vector is reduced to 2D using the axis GetNormalAxis
        /// returns for the plane normal, and π/2 is added, so a first edge at 2D angle 0 reports
        /// π/2.
        /// </summary>
        public double FlatAngle
        {
            get
            {
                double angle = 0;
                if (PointCount > 1)
                {
                    if (PointCount == 2)
                    {
                        Line3 l = new Line3(points[0], points[1]);
                        angle = l.Angle;
                    }
                    else
                    {
                        Vector3 v = points[1] - points[0];

                        Util.AxisType dir = GetPolygonPlane().Normal.GetNormalAxis();

                        Vector2 v2 = new Vector2(v, dir);
                        angle = v2.Angle + ( Math.PI / 2 );
                    }
                }
                return angle;
            }
        }

        /// <summary>
        /// Determines if the polygon is a valid polygon.  This checks the
        /// number of points:  at least two for an open polygon or at least
        /// three for a closed polygon.
        /// </summary>
        public bool IsValid {
            // Uses the same point-count rules as ValidatePolygon but returns false instead of
            // throwing: at least three points when closed, at least two when open.
            get {
                try {
                    if (Closed)
                    {
                        if ( PointCount < 3 ) return false;
                    }
                    else
                    {
                        if ( PointCount < 2 ) return false;
                    }
                }
                catch ( InvalidPolygonException ipex )
                {
                    // InvalidPolygonException is logged as a warning and other system exceptions
                    // as errors; both make the polygon count as invalid.
                    Logging.Log( this, MethodInfo.GetCurrentMethod().Name, ipex.Message,
                        LoggingType.Warning );
                    return false;
                }
                catch ( SystemException ex )
                {
                    Logging.Log( this, MethodInfo.GetCurrentMethod().Name, ex.Message,
                        LoggingType.Error );
                    return false;
                }
                return true;
            }
        }

        /// <summary>
        /// A closed four-point polygon counts as a rectangle when both pairs of opposite edges are
        /// parallel, which makes it a parallelogram, and FindRightAngleEdge finds at least one pair
        /// of consecutive edges at π/2. GetEdges returns edges in order, so edges[0] faces edges[2]
        /// and edges[1] faces edges[3].
        /// </summary>
        public bool IsRectangle {
            get {
                if ( !this.Closed || 4 != this.PointCount )
                {
                    return false;
                }

                Line3List edges = GetEdges();
                
                if ( 4 != edges.Count )
                {
                    return false;
                }
                if ( !edges[0].IsParallelTo( edges[2] ) )
                {
                    return false;
                }
                if ( !edges[1].IsParallelTo( edges[3] ) )
                {
                    return false;
                }
                if ( FindRightAngleEdge( edges ) == null )
                {
                    return false;
                }
                return true;
            }
        }

        /// <summary>
        /// Tests every ordered pair of edges, so each pair is checked twice, and stops at the first
        /// hit. An intersection counts only when both parameters lie strictly inside (0.00001,
        /// 0.99999). Edges meeting at a shared vertex, where one parameter is near 1 and the other
        /// near 0, are therefore not reported.
        /// </summary>
        public bool IsSelfIntersecting {
            get {
                bool tem_result = false;

                Line3List edges = GetEdges();

                foreach ( Line3 testLine in edges )
                {
                    foreach ( Line3 line in edges )
                    {
                        if ( testLine != line )
                        {
                            IntersectionResult result = testLine.Intersection( line );
                            if ( result.IsIntersecting )
                            {
                                if ( result.LambdaA > 0.00001 &&
                                    result.LambdaA < 0.99999 )
                                {
                                    if ( result.LambdaB > 0.00001 &&
                                        result.LambdaB < 0.99999 )
                                    {
                                        tem_result = true;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                    // The inner break only leaves the inner loop; this check ends the outer loop
                    // once a crossing is found.
                    if ( tem_result ) break;
                }

                return tem_result;
            }
        }

        public object Tag {
            get { return tag; }
            set { tag = value; }
        }
	    #region A bunch of conversion routines from other primitives misc class
        /// <summary>
        /// Builds a closed, axis-aligned rectangle at height zPos, centred on the origin, with
        /// corners in the order (-x,-y), (+x,-y), (+x,+y), (-x,+y). Example: width 4, depth 2, zPos
        /// 1 gives (-2,-1,1), (2,-1,1), (2,1,1), (-2,1,1), and GetPolygonPlane gives this order the
        /// normal (0,0,1).
        /// </summary>
        public static Poly3 CreateShapeRectangular(double width, double depth, double zPos)
        {
            Poly3 shapePoly = new Poly3();

            int i = 0;
            i = shapePoly.Points.Add(new Vector3(-0.5 * width,
                -0.5 * depth, zPos));

            i = shapePoly.Points.Add(new Vector3(0.5 * width,
                -0.5 * depth, zPos));
            
            i = shapePoly.Points.Add(new Vector3(0.5 * width,
                0.5 * depth, zPos));
            
            i = shapePoly.Points.Add(new Vector3(-0.5 * width,
                0.5 * depth, zPos));

            shapePoly.Closed = true;

            return shapePoly;
        }

		#endregion
        #region Methods

		// ---------------------------------------------------------
		// Constructors
		// ---------------------------------------------------------

        public Poly3()
		{
			// Starts as an empty open polyline, which fails ValidatePolygon until at least two
			// points are added.
			points = new Vector3List();
			closed = false;
		}

		public Poly3(Vector3List points)
		{
			// A null list throws BaseArgumentNullException. The stored list is the result of
			// points.Copy(), and the polygon starts open.
			if(null == points) throw new BaseArgumentNullException("points");

			this.points = (Vector3List)points.Copy();
			this.closed = false;
		}

		public Poly3(Vector3List points, bool closed)
		{
			// Same as the single-argument overload, with the closed flag taken from the caller.
			if(null == points) throw new BaseArgumentNullException("points");
			
			this.points = (Vector3List)points.Copy();
			this.closed = closed;
		}

		public Poly3(Poly2 poly) : this(poly, 0)
		{
		}

		/// <summary>
		/// Lifts each 2D point to height defaultZ, keeping point order and the Closed flag; the
		/// one-argument overload uses z = 0.
		/// </summary>
		public Poly3(Poly2 poly, double defaultZ)
		{
			if(null == poly) throw new BaseArgumentNullException("poly");
			
			this.points = new Vector3List();
			this.closed = poly.Closed;

			foreach(Vector2 v2 in poly.Points)
			{
			    Vector3 v3 = new Vector3(v2, defaultZ);
				int i = this.Points.Add(v3);
			}
		}
		
		public Poly3(Poly3 poly)
		{
			if(null == poly) throw new BaseArgumentNullException("poly");

			// Takes the point list via Copy, plus the closed flag and the Tag reference; Clone
			// relies on this constructor.
			this.points = (Vector3List)poly.points.Copy();
			this.closed = poly.closed;
            this.tag = poly.tag;
		}

		/// <summary>
		/// Object deserialization constructor.
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamingContext</param>
		protected Poly3(SerializationInfo info, StreamingContext context)
		{
			// Restores only Points and Closed, under the same keys GetObjectData writes, so Tag
			// stays null after deserialization.
			points	= (Vector3List)info.GetValue("Points", typeof(Vector3List));
			closed	= (bool)info.GetValue("Closed", typeof(bool));
		}

		#endregion
		#region ICloneable and ISerializable functions.
	    #region ICloneable members.
		public virtual object Clone()
		{
			// Goes through the copy constructor, so the clone shares the Tag object with the
			// original.
			Poly3 poly = new Poly3(this);
			return poly;
		}

	    #endregion
	    #region ISerializable members.
		/// <summary>
		/// Get the data that is serialized for this Poly3, and store it in 
		/// the SerializationInfo.
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamingContext</param>
		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// These key names must match the ones the deserialization constructor reads.
			info.AddValue("Points", this.points);
			info.AddValue("Closed", this.closed);
		}

		#endregion
		#endregion
		#region ITransformable
		public void Transform(Matrix4 matrix)
		{
			// Each stored point is transformed in place, so outside references to those points
			// move with the polygon.
			foreach(Vector3 p in points)
			{
				p.Transform(matrix);
			}
		}
		#endregion
        public BBox3 GetBBox()
        {
            // Throws for too few points before the list's bounding box is computed.
            ValidatePolygon();    // Make sure we have a legal polygon.
            return this.points.GetBBox();
        }
        /// <summary> Translates the polygon.
        ///  
        ///  <param name="translation"> The translation vector.
        /// Translates the polygon.
        ///  </param></summary>
        public void Translate(Vector3 translation)
        {
            foreach (Vector3 vector3 in points)
            {
                vector3.Translate(translation);
            }
        }
        /// <summary> Rotates the polygon.
        ///  
        ///  <param name="center"> The rotation center.
        ///  </param>
        ///  <param name="axis"> The rotation axis.
        ///  </param>
        /// <param name="angle"> The rotation angle.
        /// Rotates the polygon.
        ///  </param></summary>
        public void Rotate(Vector3 center, Vector3 axis, double angle)
        {
            // Sine and cosine are computed once and shared by every point instead of once per
            // point.
            double s = Util.Sin(angle);
            double c = Util.Cos(angle);

            foreach (Vector3 vector3 in points)
            {
                vector3.Rotate(center, axis, s, c);
            }
        }
        /// <summary> Scales the polygon.
        ///  
        ///  <param name="sx"> The x scale factor.
        ///  </param>
        ///  <param name="sy"> The y scale factor.
        ///  </param>
        /// <param name="sz"> The z scale factor.
        /// Scales the polygon.
        ///  </param></summary>
        public void Scale(double sx, double sy, double sz)
        {
            // When all three factors are near 1 the method returns early, so coordinates are left
            // exactly as they are instead of being multiplied by values that are almost 1.
            if (Util.NearEqual(sx, 1) && Util.NearEqual(sy, 1) && Util.NearEqual(sz, 1))
            {
                // Identity scale. no work to do. Don't disturb points.
                return;
            }

            foreach (Vector3 vector3 in points)
            {
                vector3.Scale(sx, sy, sz);
            }
        }

		/// <summary>
		/// Copy the values of a source Poly3 to the current Poly3.
		/// </summary>
		/// <param name="source">The source Polygon.</param>
		public void CopyValuesFrom(Poly3 source)
		{
			if(null == source) throw new BaseArgumentNullException("source");
			// Copying a polygon onto itself is a no-op.
			if(source==this) return;

			this.closed = source.closed;

			// With equal counts the existing Vector3 objects are overwritten in place, so
			// references to them held elsewhere stay attached to this polygon. Otherwise the list
			// is replaced with source's Copy. Tag is never copied.
			if(this.points.Count==source.points.Count)
			{
				// Try to re-use existing points, if possible.
				for(int i=0;i<source.points.Count;i++)
				{
					this.points[i].CopyValuesFrom(source.points[i]);
				}
			}
			else
			{
				this.points = (Vector3List)source.points.Copy();
			}
		}

		/// <summary>
		/// Copy the values of this Polygon to a destination Polygon.
		/// </summary>
		/// <param name="destination"></param>
		public void CopyValuesTo(Poly3 destination)
		{
			if(null == destination) throw new BaseArgumentNullException("destination");
			if(destination==this) return;

			// Delegates to CopyValuesFrom so both directions share one implementation.
			destination.CopyValuesFrom(this);
		}

		/// <summary>
		/// Translate the polygon over the vector difference specified.
		/// </summary>
		/// <param name="dx">X delta.</param>
		/// <param name="dy">Y delta.</param>
		/// <param name="dz">Z delta.</param>
		public void Translate(double dx, double dy, double dz)
		{
			foreach(Vector3 p in points)
			{
				p.Translate(dx, dy, dz);
			}
		}

		/// <summary>
		/// Drops the coordinate of the given axis: XAxis keeps (y, z), YAxis keeps (x, z), ZAxis
		/// keeps (x, y). Any other value falls to the default label and is handled like XAxis.
		/// </summary>
		public Poly2 Flatten(Util.AxisType axis)
		{
		    ValidatePolygon();	// Make sure we have a legal polygon.

			Poly2 poly2 = new Poly2();
			poly2.Closed = this.Closed;

			switch(axis)
			{
				case Util.AxisType.XAxis:
				default:
					foreach(Vector3 v in points)
					{
						int i = poly2.Points.Add(new Vector2(v.y, v.z));
					}		
					break;
				case Util.AxisType.YAxis:
					foreach(Vector3 v in points)
					{
						int i = poly2.Points.Add(new Vector2(v.x, v.z));
					}		
					break;
				case Util.AxisType.ZAxis:
					foreach(Vector3 v in points)
					{
						int i = poly2.Points.Add(new Vector2(v.x, v.y));
					}		
					break;
			}
			return poly2;
		}

		/// <summary>
		/// Named planes copy two coordinates per point into a new Poly2. PlaneSelf, and any
		/// unlisted value, projects into the polygon's own plane through FlattenToPlane, which
		/// creates its own Poly2; that is why poly2 is created up front only for the named planes.
		/// </summary>
		public Poly2 Flatten(Util.PlaneType planeType)
		{
		    ValidatePolygon();	// Make sure we have a legal polygon.
			
			Poly2 poly2 = null;
		    
			if ( planeType != Util.PlaneType.PlaneSelf )
			{
				poly2 = new Poly2();
				poly2.Closed = this.closed;
			}

			switch( planeType )
			{
				case Util.PlaneType.PlaneXY:
					foreach(Vector3 v in points)
					{
						poly2.Points.Add( new Vector2( v.x, v.y ) );
					}		
					break;
				case Util.PlaneType.PlaneXZ:
					foreach(Vector3 v in points)
					{
						poly2.Points.Add( new Vector2( v.x, v.z ) );
					}		
					break;
				case Util.PlaneType.PlaneYZ:
					foreach(Vector3 v in points)
					{
						poly2.Points.Add( new Vector2( v.y, v.z ) );
					}		
					break;
                case Util.PlaneType.PlaneSelf:
                default:

                    // Calc Polygon's Plane
                    Plane plane = GetPolygonPlane();

                    // Project the polygon into that plane.
                    poly2 = this.FlattenToPlane( plane );

                    break;
			}
			return poly2;
		}

        /// <summary>
        /// Flattens the polygon into the given plane.
        /// </summary>
        public Poly2 Flatten( Plane plane )
        {
            // Validates, then projects into the caller's plane rather than the polygon's own.
            ValidatePolygon();   // Make sure we have a legal polygon.

            return this.FlattenToPlane( plane );
        }
		
		public void Revert()
		{
			// Reverses the whole list, so the first point becomes the last. Unlike the Winding
			// setter, point 0 does not stay in place; Closed and Tag are unchanged.
			points.Reverse();
		}

		#region Methods for accessing the points and edges of the polygon.
		/// <summary>
		/// Gets a copy of the indexed point in the polygon.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		public Vector3 GetPoint(int index)
		{
			// Returns a new Vector3 holding the values, so changing it does not move the polygon,
			// unlike the indexer, which returns the stored object.
			Vector3 pointCopy = new Vector3();
			this.GetPoint(index, pointCopy);
			return pointCopy;
		}

		/// <summary>
		/// Gets a copy of the indexed point in the polygon.
		/// </summary>
		/// <param name="index"></param>
		public void GetPoint(int index, Vector3 pointCopy)
		{
			// Null buffers and out-of-range indexes throw before anything is copied.
			if(null == pointCopy) throw new BaseArgumentNullException("pointCopy");
			ValidatePointIndex(index);
			this.points[index].CopyValuesTo(pointCopy);
		}

		/// <summary>
		/// Gets a copy of the indexed edge as a Line3.
		/// The count of edges returned is the value of PointCount for a closed
		/// polygon and one less than PointCount for an open polygon.
		/// </summary>
		/// <param name="index"></param>
		public Line3 GetEdge(int index)
		{
			// Allocates a fresh Line3 and fills it through the buffer overload.
			Line3 edgeCopy = new Line3();
			GetEdge(index, edgeCopy);
			return edgeCopy;
		}

		/// <summary>
		/// Gets a copy of the indexed edge as a Line3.
		/// The count of edges returned is the value of PointCount for a closed
		/// polygon and one less than PointCount for an open polygon.
		/// </summary>
		/// <param name="index"></param>
		/// <param name="edgeCopy"></param>
		public void GetEdge(int index, Line3 edgeCopy)
		{
			if(null == edgeCopy) throw new BaseArgumentNullException("edgeCopy");
			ValidateEdgeIndex(index);	// Make sure edgeCopy exists, that index is legal.

			// For an open polygon ValidateEdgeIndex caps index at PointCount - 2, so the modulo
			// wraps only for the closing edge of a closed polygon. With 4 points, index 3 joins
			// point 3 to point 0.
			int nextIndex = (index+1) % this.PointCount;
			this.points[index].CopyValuesTo(edgeCopy.p1);
			this.points[nextIndex].CopyValuesTo(edgeCopy.p2);
		}

        public Line3List GetEdges()
        {
            // A fresh Line3 per edge in index order; the list is empty when EdgeCount is 0 or -1.
            Line3List rtList = new Line3List();
            for( int i=0; i<this.EdgeCount; i++ )
            {
                rtList.Add( GetEdge( i ) );
            }
            return rtList;
        }

        public Vector3 GetCenter()
        {
            // Centre of the axis-aligned bounding box, not the average of the vertices: a box from
            // (0,0,0) to (2,4,6) gives (1,2,3). Throws through GetBBox for too few points.
            BBox3 bb = GetBBox();
            return new Vector3(
                            0.5 * ( bb.min.x + bb.max.x ),
                            0.5 * ( bb.min.y + bb.max.y ),
                            0.5 * ( bb.min.z + bb.max.z ) );

        }

        /// <summary>
        /// Determines whether the given point is one of the points of this polygon.
        /// </summary>
        /// <param name="p2">The point to look for.</param>
        /// <param name="compareNearEqual">Compare within tolerance instead of by identity.</param>
        /// <returns>True if the point was found.</returns>
        public bool IsPointOfPoly( Vector3 p2, bool compareNearEqual )
        {
            // Linear scan that returns at the first match; an empty polygon returns false.
            // compareNearEqual selects Vector3.NearEqual's tolerance test; otherwise Vector3's ==
            // operator decides.
            foreach( Vector3 p in points )
            {
                if( compareNearEqual )
                {
                    if( !p.NearEqual( p2 ) )
                    {
                        continue;
                    }

                    return true;
                }
                else
                {
                    if( p == p2 )
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Determines whether the given point lies inside this polygon.
        /// </summary>
        public bool IsPointInside( Vector3 point )
        {
            // Reduces the test to 2D. A plane whose normal has no z component is vertical and
            // would collapse to a segment in XY, so the polygon and a clone of the point are both
            // mapped with the same inverse plane matrix; the clone leaves the caller's point
            // unchanged. Any other plane passes the 3D data straight to the Vector2 and Poly2
            // constructors.
            Plane polyPlane = GetPolygonPlane();
            Poly2 polyToFlat = null;
            Vector2 vecToFlat = null;

            if ( Util.NearZero( polyPlane.Normal.z ) )
            {
                polyToFlat = Flatten( polyPlane );

                Matrix4 r = polyPlane.CreateInverseMatrix();
                Vector3 v3ToFlat = (Vector3)point.Clone();
                v3ToFlat.Transform( r );

                vecToFlat = new Vector2( v3ToFlat );
            }
            else
            {
                vecToFlat = new Vector2( point );
                polyToFlat = new Poly2( this );
            }

            return polyToFlat.IsPointInside( vecToFlat );
        }

        /// <summary>
        /// Same projection as the overload above; the two flags are passed unchanged to
        /// Poly2.IsPointInside.
        /// </summary>
        public bool IsPointInside( Vector3 point,
            bool polyPointsAreInside, bool pointsOnLineSegmentsAreInside )
        {
            Plane polyPlane = GetPolygonPlane();
            Poly2 polyToFlat = null;
            Vector2 vecToFlat = null;

            if ( Util.NearZero( polyPlane.Normal.z ) )
            {
                polyToFlat = Flatten( polyPlane );

                Matrix4 r = polyPlane.CreateInverseMatrix();
                Vector3 v3ToFlat = (Vector3)point.Clone();
                v3ToFlat.Transform( r );

                vecToFlat = new Vector2( v3ToFlat );
            }
            else
            {
                vecToFlat = new Vector2( point );
                polyToFlat = new Poly2( this );
            }

            return polyToFlat.IsPointInside( 
                vecToFlat, polyPointsAreInside, pointsOnLineSegmentsAreInside );
        }

        /// <summary>
        /// Moves the edge at the given index parallel to itself by the given distance.
        /// </summary>
        /// <param name="index">The index of the edge to move.</param>
        /// <param name="xy">distance scalar</param>
        public bool MoveEdgeParallel( int index, double xy )
        {
            // Validation runs first, so an invalid polygon throws even for a near-zero distance. A
            // distance below 0.00001 in magnitude then returns true without moving anything.
            ValidatePolygon();   // Make sure we have a legal polygon.
            ValidateEdgeIndex( index );    // Make sure we have a legal line.

            int cnt = PointCount;

            if ( Util.Abs( xy ) < 0.00001 )
            {
                return true;
            }

            // Two points have no polygon plane, so the XY plane serves as the reference plane
            // passed to CreateParallelEx.
            Plane normal = cnt == 2 ? Plane.planeXY : GetPolygonPlane();

            // Only x and y are written back, so both points keep their original z.
            if ( cnt == 2 )
            {
                Line3 testLine = GetEdge( 0 ).CreateParallelEx( xy, normal );
                points[0].x = testLine.p1.x;
                points[0].y = testLine.p1.y;

                points[1].x = testLine.p2.x;
                points[1].y = testLine.p2.y;
            }
            else
            {
                Line3 per1 = null;  // "per"ends
                Line3 per2 = null;
                
                // Neighbour edges are fetched only for a closed polygon: the last edge when moving
                // edge 0, and edge 0 when moving the last edge. Where a neighbour exists, its
                // intersection with the offset edge replaces that endpoint, sliding the vertex
                // along the neighbour; otherwise the offset segment's own endpoints are used.
                if ( index == 0 && closed )
                {
                    per1 = GetEdge( EdgeCount - 1 );
                }
                
                Line3 cur = GetEdge( index );
                
                if ( index == EdgeCount - 1 && closed )
                {
                    per2 = GetEdge( 0 );
                }

                Line3 parCur = cur.CreateParallelEx( xy, normal );
                Vector3 p1, p2;
                // Clones, so that overwriting p1 or p2 with an intersection does not alter parCur.
                p1 = (Vector3)parCur.p1.Clone();
                p2 = (Vector3)parCur.p2.Clone();

                if ( per1 != null )
                {
                    IntersectionResult r1 = per1.Intersection( parCur );

                    if ( r1.IsIntersecting )
                    {
                        p1.CopyValuesFrom( r1.Intersection3 );
                    }
                }
                if ( per2 != null )
                {
                    IntersectionResult r2 = per2.Intersection( parCur );
                    if ( r2.IsIntersecting )
                    {
                        p2.CopyValuesFrom( r2.Intersection3 );
                    }
                }

                points[index].CopyValuesFrom( p1 );
                // q wraps, so moving the last edge of a closed polygon writes its second endpoint
                // into point 0. Example: 4 points and index 3 give q = 0.
                int q = ( index + 1 ) % cnt;
                points[q].CopyValuesFrom( p2 );
            }

            return true;
        }

        /// <summary>
        /// Moves all edges parallel to themselves by the same distance.
        /// </summary>
        public bool MoveEdgesParallel( double xy )
        {
            // A near-zero distance returns true before any validation. Otherwise fewer than one
            // edge returns false, and every edge gets the same distance through
            // MoveEdgesParallelEx.
            if ( Util.Abs( xy ) < 0.00001 )
            {
                return true; // Do nothing.
            }

            int i, cnt = EdgeCount;
            if ( cnt < 1 ) return false;

            double [] distances = new double[ cnt ];

            for ( i=0; i<cnt; i++ )
            {
                distances[i] = xy;
            }

            return MoveEdgesParallelEx( distances );
        }

        public bool MoveEdgesParallelEx( double [] distances )
        {
            // Rebuilds every vertex as the intersection of consecutive offset edges, with
            // distances[i] applied to edge i. The array length must equal EdgeCount or a
            // BaseArgumentException is thrown. Returns false when two consecutive offset edges
            // neither intersect nor meet end to start; by then the point list has been cleared and
            // holds only the vertices rebuilt so far.
            int cnt = this.PointCount;

            // Make sure we have a legal polygon.
            ValidatePolygon();

            // Verify that the distances array matches the number of 
            // edges in the polygon.
            if ( distances.Length != this.EdgeCount )
            {
                throw new BaseArgumentException(
                    "distances array length does not match EdgeCount",
                    "A distance must be specified for each edge." );
            }

            // With two points the XY plane stands in as reference, as in MoveEdgeParallel.
            Plane normal = cnt == 2 ? Plane.planeXY : GetPolygonPlane();

            // Two points: the single edge is offset and both endpoints are copied whole, z
            // included, unlike MoveEdgeParallel's two-point case, which keeps z.
            if ( cnt == 2 )
            {
                Line3 testLine = GetEdge( 0 ).CreateParallelEx( distances[ 0 ], normal );
                points[ 0 ].CopyValuesFrom( testLine.p1 );
                points[ 1 ].CopyValuesFrom( testLine.p2 );
            }
            else
            {
                // The original geometry is read from a copy because points is cleared and rebuilt
                // below.
                Poly3 polyLineClone = new Poly3( this );
                cnt = polyLineClone.PointCount;

                // cur, parCur, parNext and iPoint are reused buffers, filled by the
                // CreateParallelEx and CopyValuesTo overloads that write into a given object.
                Line3 cur = new Line3();

                Line3 parCur   = new Line3();
                Line3 parNext  = new Line3();
                Vector3 iPoint = new Vector3();

                // From here on the original vertices exist only in polyLineClone.
                points.Clear();

                if ( polyLineClone.Closed )
                {
                    for ( int i = 0; i < cnt; i++ )
                    {
                        polyLineClone.GetEdge( i, cur );
                        cur.CreateParallelEx( distances[ i ], normal, parCur );

                        // Closed case: point 0 first receives a placeholder, the start of offset
                        // edge 0, which the last iteration overwrites with the final corner.
                        if ( i == 0 )
                        {
                            int j = points.Add(new Vector3(parCur.p1));
                        }

                        if ( i == cnt - 1 )
                        {
                            // For the last edge the next edge is edge 0 of the polygon being
                            // rebuilt, not of the copy. It runs from the placeholder to the first
                            // corner, both on the offset line of original edge 0, so its
                            // intersection with the offset last edge gives the closing corner.
                            GetEdge( 0, parNext );
                        }
                        else
                        {
                            polyLineClone.GetEdge( i + 1, cur );
                            cur.CreateParallelEx( distances[ i + 1 ], normal, parNext );
                        }

                        // Consecutive parallel edges do not intersect. They are accepted only when
                        // the offset segments already join end to start, as collinear edges do,
                        // and then that shared end is the corner.
                        IntersectionResult r1 = parCur.Intersection( parNext );
                        if ( !r1.IsIntersecting )
                        {
                            if ( !parCur.p2.NearEqual( parNext.p1 ) )
                            {
                                return false;
                            }
                            else
                            {
                                parCur.p2.CopyValuesTo( iPoint );
                            }
                        }
                        else
                        {
                            if ( r1.Intersection3 != null )
                            {
                                r1.Intersection3.CopyValuesTo( iPoint );
                            }
                        }

                        // The final corner lies between the offset last edge and offset edge 0,
                        // which makes it vertex 0, so it replaces the placeholder instead of being
                        // appended.
                        if ( i == cnt - 1 )
                        {
                            iPoint.CopyValuesTo( points[ 0 ] );
                        }
                        else
                        {
                            points.Add( new Vector3( iPoint ) );
                        }
                    }
                }
                else
                {
                    // Open case: edges i and i + 1 are paired for i from 0 to cnt - 3, giving the
                    // start of offset edge 0, one corner per inner vertex, and finally the end of
                    // the last offset edge. Example: 4 points have edges 0, 1, 2. Iteration 0 adds
                    // the start and corner 0/1, iteration 1 adds corner 1/2 and the end, restoring
                    // 4 points.
                    for ( int i = 0; i < cnt - 2; i++ )
                    {
                        polyLineClone.GetEdge( i, cur );
                        cur.CreateParallelEx( distances[ i ], normal, parCur );

                        if ( i == 0 )
                        {
                            int j = points.Add( new Vector3( parCur.p1 ) );
                        }

                        polyLineClone.GetEdge( i + 1, cur );
                        cur.CreateParallelEx( distances[ i + 1 ], normal, parNext );

                        IntersectionResult rs = parCur.Intersection( parNext);
                        if ( !rs.IsIntersecting )
                        {
                            if ( !parCur.p2.NearEqual( parNext.p1 ))
                            {
                                return false;
                            }
                            else
                            {
                                parCur.p2.CopyValuesTo( iPoint );
                            }
                        }
                        else
                        {
                            if ( rs.Intersection3 != null )
                            {
                                rs.Intersection3.CopyValuesTo( iPoint );
                            }
                        }

                        // The corner between offset edges i and i + 1 becomes vertex i + 1.
                        points.Add( new Vector3( iPoint ) );

                        if ( i == cnt - 3 ) // Last Point
                        {
                            int j = points.Add( new Vector3( parNext.p2 ) );
                        }
                    }
                }
            }

            return true;
        }

		/// <summary>
		/// Get the average plane that encloses the polygon as accurately as possible.
		/// </summary>
		public Plane GetPolygonPlane()
		{
			// Computes the normal with Newell's method: for each edge, including the wrap from the
			// last point to the first, products of coordinate differences and sums build up in xa,
			// ya and za. The result uses every point instead of three chosen ones, so slightly
			// non-planar input still gets a usable normal. Fewer than three points throw
			// InvalidOperationException, not the InvalidPolygonException that ValidatePolygon
			// uses.
			if (null == points || this.points.Count < 3)
			{
				throw new InvalidOperationException("Cannot calculate polygon normal with less than 3 points.");
			}

            double xa, ya, za, x, y, z, d;
            int n1, n2, n;
            n = Points.Count;
            double zero = 0.0;
            z = zero; y = zero; x = zero; za= zero; ya= zero; xa = zero;
            for (int i = 0; i < n; i++)
            {
                int j = i + 1;
                if( j >= n )
                {
                    j = 0;
                }
                n1 = i;
                n2 = j;
                // Example: the square (0,0,0), (1,0,0), (1,1,0), (0,1,0) gives xa = ya = 0 and za
                // = 2. Only the edge from (1,1) to (0,1) contributes, since (1 - 0) * (1 + 1) = 2,
                // so the normal is (0,0,1); reversing the order gives (0,0,-1).
                xa = xa + ( Points[n1].y - Points[n2].y ) * ( Points[n1].z + Points[n2].z );
                ya = ya + ( Points[n1].z - Points[n2].z ) * ( Points[n1].x + Points[n2].x );
                za = za + ( Points[n1].x - Points[n2].x ) * ( Points[n1].y + Points[n2].y );
                x = x + Points[n1].x;
                y = y + Points[n1].y;
                z = z + Points[n1].z;
            }
            // The offset is the normal's dot product with point 0, so the plane passes through
            // that point. A vector shorter than 1e-8, as for collinear or coincident points, falls
            // through to a default-constructed Plane.
            if ((d = Util.Sqrt(xa*xa + ya*ya + za*za)) >= 1e-8 )
            {
                var normal = new Vector3(xa/d, ya/d, za/d);
                var d0 = normal.DotProduct(Points[0]);
                return new Plane(normal, d0);
            }
            return new Plane(); 
        }

        public void RemoveDuplicates()
        {
            // Verify polygon to avoid unintentionally damaging line work.
            ValidatePolygon();

            // ValidatePolygon runs first, so a polygon with too few points throws instead of being
            // reduced further. What counts as a duplicate is decided by
            // Vector3List.RemoveDuplicates.
            points.RemoveDuplicates();
        }

        public void RemoveUnnecessaryPoints()
        {
            // Duplicates are removed first, then collinear points; the closed flag is passed on to
            // RemoveColinearPoints.
            RemoveDuplicates();
            points.RemoveColinearPoints( closed );
        }

        /// <summary>
        /// Checks the polygon against the given validation flags and,
        /// if requested, tells the user what is wrong with it.
        /// </summary>
        public bool UserValidation(
            UserValidationFlags flags , bool showUserMessage )
        {
            // Checks run in the order ZeroSize, Coplanar, SelfIntersecting and stop at the first
            // failure. Each failure returns false, after an optional modal error box whose texts
            // come from resources. RemoveDuplicates runs last, so duplicates are removed only when
            // every requested check has passed.
            if ( 0 != ( flags & UserValidationFlags.ZeroSize ) )
            {
                // Area projects into the polygon's own plane, so this check throws for fewer than
                // three points instead of returning false.
                if ( Util.NearZero( this.Area ) )
                {
                    if ( showUserMessage )
                    {
                        DialogResult dr = MessageBox.Show( null,
                            ResourceHelper.GetString( "AZERO" ),
                            ResourceHelper.GetString( "TXTError" ),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Hand );
                    }
                    return false;
                }
            }

            if ( 0 != ( flags & UserValidationFlags.Coplanar ) )
            {
                bool coplanar = true;

                Plane plane = GetPolygonPlane();

                // Every point's distance to the Newell plane must be near zero. The loop keeps
                // going after a miss, but the result is the same.
                foreach ( Vector3 point in points )
                {
                    if ( !Util.NearZero( Util.Abs( plane.GetDistance( point ) )) )
                    {
                        coplanar = false;
                    }
                }
                if ( !coplanar )
                {
                    if ( showUserMessage )
                    {
                        DialogResult dr = MessageBox.Show( null,
                            ResourceHelper.GetString( "ACO" ),
                            ResourceHelper.GetString( "TXTError" ),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Hand );
                    }
                    return false;
                }
            }

            if ( 0 != ( flags & UserValidationFlags.SelfIntersecting ) )
            {
                // Edges crossing in their interiors fail this check; edges that touch only at
                // shared vertices pass.
                if ( this.IsSelfIntersecting )
                {
                    if ( showUserMessage )
                    {
                        DialogResult dr = MessageBox.Show( null,
                            ResourceHelper.GetString( "ASI" ),
                            ResourceHelper.GetString( "TXTError" ),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Hand );
                    }
                    return false;
                }
            }

            if ( 0 != ( flags & UserValidationFlags.RemoveDuplicates ) )
            {
                this.RemoveDuplicates();
            }

            return true;
        }

		#endregion

		#region Methods for extending the edges of a polygon.

		#region Extend the first and last edge by a certain amount.
		public void Extend(double atStart, double atEnd)
		{
			// Closed polygons are left alone.
			if(this.closed) return;	// Do nothing for closed lines.

			Line3 lineAtStart = this.GetEdge(0);
			Line3 lineAtEnd = this.GetEdge(this.EdgeCount-1);

			// Calls Extend(atStart, 0) on a copy of the first edge and Extend(0, atEnd) on a copy
			// of the last, then writes back only p1 of the first and p2 of the last. With two
			// points both copies are the same edge, and each copy supplies only its own end.
			lineAtStart.Extend(atStart, 0);
			lineAtEnd.Extend(0, atEnd);

			points[0].CopyValuesFrom(lineAtStart.p1);
			points[points.Count-1].CopyValuesFrom(lineAtEnd.p2);
		}
		#endregion

		#endregion

		#region Methods for obtainiing information about point and edges.

		public Vector3 GetPointMin(Util.AxisType axis)
		  {

			// Linear scan for the smallest coordinate on the given axis; the strict < keeps the
			// first of tied points. Returns a copy through GetPoint, or null when the polygon is
			// empty or the axis is not X, Y or Z. Example: z values 3, 1, 1 return a copy of point
			// 1.
			int index = -1;
			double dmin = Double.MaxValue;
			for (int i=0; i<this.PointCount; ++i)
			{	
			  Vector3 tempMinVector = points[i];
			 switch(axis)
			 {
			   case Util.AxisType.XAxis:
				 if( tempMinVector.x < dmin )
				 {
				   dmin = tempMinVector.x;
				   index = i;
				 }
				 break;
			   case Util.AxisType.YAxis:
				 if( tempMinVector.y < dmin )
				 {
				   dmin = tempMinVector.y;
				   index = i;
				 }
				 break;
			   case Util.AxisType.ZAxis:
				 if( tempMinVector.z < dmin )
				 {
				   dmin = tempMinVector.z;
				   index = i;
				 }
				 break;
			 }
			}

			if( index >=0 )
			  return this.GetPoint( index );
			else
			  return null;
		  }

		public Vector3 GetPointMax(Util.AxisType axis)
		  {

			// Mirror of GetPointMin. Starting at Double.MinValue lets any finite coordinate win,
			// and ties keep the earliest index.
			int index = -1;
			double dmax = System.Double.MinValue;
			for (int i=0;i<this.PointCount; ++i)
			{	
			  Vector3 tempMinVector = points[i];
			  switch(axis)
			  {
				case Util.AxisType.XAxis:
					if ( tempMinVector.x > dmax )
					{
					  dmax = tempMinVector.x;
					  index = i;
					}
					break;
				case Util.AxisType.YAxis:
					if ( tempMinVector.y > dmax )
					{
					  dmax = tempMinVector.y;
					  index = i;
					}
					break;
				case Util.AxisType.ZAxis:
					if ( tempMinVector.z > dmax )
					{
					  dmax = tempMinVector.z;
					  index = i;
					}
					break;
			  }
			}

			if (index >=0)
			  return this.GetPoint( index );
			else
			  return null;
		  }
		#region Methods for finding particular edges.
		/// <summary>
		/// Returns the longest edge of the polygon.
		/// </summary>
		public Line3 GetLongestEdge()
		{
			// The closing edge of a closed polygon takes part like any other edge.
			return GetEdges().GetLongestLine();
		}

		public Line3 GetRightAngleEdge()
		{
			// Returns the longest edge among consecutive pairs that meet at a right angle, or null
			// when none do.
			return FindRightAngleEdge( GetEdges() );
		}
		#endregion

		#endregion

        /// <summary>
        /// Determines whether the given polygon has the same points and the same area as this one.
        /// </summary>
        public bool AllPointsEqual( Poly3 poly, bool compareNearEqual )
        {
            // Compares point count, then absolute area, then whether each of this polygon's points
            // occurs in poly. Order and starting point are ignored, and repeats are not counted:
            // (A,A,B) and (A,B,B) pass if their areas agree. Area needs at least three points, so
            // smaller polygons throw.
            if ( this.PointCount != poly.PointCount )
            {
                return false;
            }

            double p1_area = SignedArea;
            double p2_area = poly.SignedArea;

            if ( !Util.NearEqual( Util.Abs( p1_area ), Util.Abs( p2_area ) ) )
            {
                return false;
            }

            foreach ( Vector3 p1v in points )
            {
                if ( !poly.IsPointOfPoly( p1v, compareNearEqual ) )
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Gets or sets the point at the given index.
        /// </summary>
        public Vector3 this[int index]
        {
            get
            {
                // Gets and replaces the stored object itself after range checking, so changes made
                // through the returned point move the polygon.
                ValidatePointIndex( index );
                return points[index];
            }
            set
            {
                ValidatePointIndex( index );
                points[index] = value;
            }
        }

		#region Private utilities.
		/// <summary>
		/// Throws exception for invalid polygon.
		/// </summary>
		private void ValidatePolygon()
		{
			// Make sure we have a legal # of points in polyline.
            if (this.Closed)
            {
                // Closed polygons need three points, the same minimum GetPolygonPlane enforces.
                if (this.PointCount < 3)
                {
                    throw new InvalidPolygonException(
                        "Cannot calculate polygon normal with less than 3 points.");
                }
            }
            else
            {
                // Open polylines need two points to form one edge.
                if (this.PointCount < 2)
                {
                    throw new InvalidPolygonException(
                        "Open polygons must have at least two points.");
                }
            }
		}

		/// <summary>
		/// Throws exceptions if the specified index is illegal for point.
		/// </summary>
		/// <param name="index">index of point</param>
		private void ValidatePointIndex(int index)
		{
			if( index < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "index", index,
					"Cannot have a negative number for an index" );
			}
			// Valid indexes run from 0 to PointCount - 1; an empty polygon accepts none.
			if( index >= this.PointCount )
			{
				throw new BaseArgumentOutOfRangeException( "index", index,
					"Polygon index exceeds point count." );
			}
		}
		
		/// <summary>
		/// Throws exceptions if the specified index is illegal for edge.
		/// </summary>
		/// <param name="index">index of edge</param>
		private void ValidateEdgeIndex(int index)
		{
			if( index < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "index", index,
					"Cannot have a negative number for an index" );
			}

			// The upper bound is EdgeCount, so an open polygon with n points accepts 0 to n - 2
			// and a closed one 0 to n - 1.
			if( index >= this.EdgeCount )
			{
				throw new BaseArgumentOutOfRangeException( "index", index,
					"Polygon line index exceeds line counte." );
			}
		}

        public override string ToString ()
		{
			// Writes a header naming the polygon open or closed, a line with the point count, an
			// empty line, then one point per line. The header and count end in CRLF, while the
			// remaining lines use Environment.NewLine.
			StringBuilder sb = new StringBuilder();
            if ( closed )
            {
                sb.Append ("CLOSE POLY 2\r\n");
            }
            else
            {
                sb.Append ( "OPEN POLY 2\r\n" );
            }

            sb.Append ( string.Format( "{0}\r\n", PointCount ) );
            sb.Append ( Environment.NewLine );
            
            foreach ( Vector3 point in points )
            {
                sb.Append ( point.ToString() );
                sb.Append ( Environment.NewLine );
            }

            return sb.ToString();
		}

        /// <summary>
        /// Transforms a copy of the polygon into the given plane and returns its 2D projection.
        /// </summary>
        private Poly2 FlattenToPlane( Plane plane )
        {
            // Works on a clone so the transform does not move this polygon's points. After mapping
            // by the plane's inverse matrix, x and y are kept, z is dropped, and Closed is carried
            // over.
            Poly2 rtPoly = new Poly2();

            rtPoly.Closed = this.Closed;

            Matrix4 m = plane.CreateInverseMatrix();
            Poly3 temp = (Poly3)this.Clone();
            temp.Transform( m );

            foreach ( Vector3 v in temp.points )
            {
                rtPoly.Points.Add( new Vector2( v.x, v.y ) );
            }

            return rtPoly;
        }

        private static Line3 FindRightAngleEdge( Line3List lines )
        {
            // Null or empty input returns null.
            if ( null == lines || lines.Count == 0 )
            {
                return null;
            }

            Line3List tempLines = new Line3List( lines.Count );
            int k = lines.Count;

            // Compares each edge with the next, including the last with the first, and collects
            // both edges of every pair whose Angle values differ by π/2 in absolute value, e.g.
            // angles 0 and π/2. An edge with right angles on both sides is collected twice.
            for ( int i = 0; i < k; i++ )
            {
                Line3 la1 = lines[i];

                Line3 la2 = lines[( i + 1 ) % k];

                if ( Util.NearEqual(Util.Abs( la2.Angle - la1.Angle ) ,
                    Math.PI / 2 ) )
                {
                    tempLines.Add( la1 );
                    tempLines.Add( la2 );
                }
            }

            // The longest collected edge is returned, or null when no pair qualified.
            if ( tempLines.Count > 1 )
            {
                return tempLines.GetLongestLine();
            }
            else if ( tempLines.Count == 1 )
            {
                return tempLines[0];
            }
            else
            {
                return null;
            }
        }
        #endregion
    }
}
