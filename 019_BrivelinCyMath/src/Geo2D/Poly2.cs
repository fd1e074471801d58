using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Text;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Geo2D
{
    /// <summary>
    /// Poly2 describes a closed or open polygon with 2D vectors.
    /// Poly2 is serializable.
    /// </summary>
    [Serializable]
	public partial class Poly2 : IGeo2D, ITransformable, ICloneable, ISerializable, ICopyable<Poly2>
	{
        /// <summary>
        /// Distance tolerance. The value is written as a float literal, so it is converted to
        /// double.
        /// </summary>
        public const double EpsilonDist = 0.0001f;
        public const double EpsilonPhi  = 0.00001;
		
        #region References

        private Vector2List points;
        /// <summary>If true, polygon is closed.</summary>
		private bool closed;
        private object       tag;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructs an empty polygon.
        /// </summary>
		public Poly2()
		{
            this.points = new Vector2List();
			this.closed = false;
		}

        /// <summary>
        /// Constructs an unclosed polygon out of the points of a Vector2List.
        /// </summary>
        /// <param name="points">A Vector2List with points.</param>
		public Poly2(Vector2List points)
		{
            if (points == null)
                throw new BaseArgumentNullException("points");

            this.points = points.Copy();
			this.closed = false;
		}

        /// <summary>
        /// Constructs a polygon out of the points of a Vector2List.
        /// </summary>
        /// <param name="points">A Vector2List with points.</param>
        /// <param name="closed">Indicates if polygon is closed or not.  The start and end points are part of the polygon.</param>
        public Poly2(Vector2List points, bool closed)
        {
            if (points == null)
                throw new BaseArgumentNullException("points");

            this.points = points.Copy();
			this.closed = closed;
		}

        /// <summary>
        /// Constructs a polygon out of the points of a Vector3List.
        /// </summary>
        /// <param name="points">A Vector3List with points.</param>
        /// <param name="closed">Indicates if polygon is closed or not.  The start and end points are part of the polygon.</param>
        public Poly2(Vector3List points, bool closed)
        {
            if (points == null)
                throw new BaseArgumentNullException("points");

            this.points = new Vector2List();

            foreach (Vector3 p in points)
            {
                this.points.Add(new Vector2(p.x, p.y));
            }

            this.closed = closed;
        }

        /// <summary>
        /// Constructs an empty polygon with the given point capacity.
        /// </summary>
        /// <param name="pointCapacity">Initial capacity of the point list.</param>
        /// <param name="closed">Indicates if polygon is closed or not.</param>
        public Poly2(int pointCapacity, bool closed)
        {
            this.points = new Vector2List(pointCapacity);
            this.closed = closed;
        }

        /// <summary>
        /// Constructs an unclosed polygon out of the edges of the given list.
        /// Does try to reorder edges.
        /// </summary>
        public Poly2(Line2List edges)
        {
            // Chains the edges into one open polyline. Edges are matched when their start meets
            // the current end, appended, or their end meets the current start, prepended. Edges
            // are used in their given direction and never flipped. Matched edges are removed from
            // the caller's 'edges' list, so the list is emptied as it is used. Edges that cannot
            // be connected are left in it and a warning is logged.
            if (edges == null)
                throw new BaseArgumentNullException("edges");

            this.points = new Vector2List();
            this.closed = false;

            if (edges.Count == 0)
                return;

            this.points.Add(edges[0].p1);
            this.points.Add(edges[0].p2);
            edges.RemoveAt(0);

            if (edges.Count == 0)
                return;


            //cycle though our segments trying to connect them together into a polyline
            bool polyline_closure_ok = false; 
            // After each match the scan restarts at index 0, because the chain ends have changed.
            // The loop ends after a full pass with no match. This can take up to n² edge tests.
            while (!polyline_closure_ok)
            {  //keep adding segments till we can't add any more
                polyline_closure_ok = true; 
                for (int i = 0; i < edges.Count; i++)
                {
                    if (edges[i].p1.NearEqual(this.points[this.points.Count - 1]))
                    {
                        this.points.Add(edges[i].p2);
                        edges.RemoveAt(i);
                        polyline_closure_ok = false;
                        break;
                    }
                    else if (edges[i].p2.NearEqual(this.points[0]))
                    {
                        this.points.Insert(0, edges[i].p1);
                        edges.RemoveAt(i);
                        polyline_closure_ok = false;
                        break;
                    }
                } // next i
            } // end while

            if (edges.Count > 0)
                Logging.Log(this, "Poly2 constructor", LoggingType.Warning);
        }

        /// <summary>
        /// Constructs a polygon out of a bounding box.
        /// </summary>
        public Poly2(BBox2 boundingBox)
        {
            // The corners are added in the order min, (min.x, max.y), max, (max.x, min.y). This
            // order is clockwise when y points up.
            points = new Vector2List(4);

            if (boundingBox == null)
                throw new BaseArgumentNullException("boundingBox");

            points.Add(new Vector2(boundingBox.min));
            points.Add(new Vector2(boundingBox.min.x, boundingBox.max.y));
            points.Add(new Vector2(boundingBox.max));
            points.Add(new Vector2(boundingBox.max.x, boundingBox.min.y));

            this.closed = true;
        }

        /// <summary>
        /// Copy-constructs a polygon.
        /// </summary>
        public Poly2(Poly2 poly)
        {
            if (poly == null)
                throw new BaseArgumentNullException("poly");

            this.points = poly.points.Copy();
            this.closed = poly.closed;
            this.tag    = poly.tag;
        }

        /// <summary>
        /// Create Poly2 as mapping of a spatial Poly3.
        /// </summary>
        public Poly2(Poly3 poly)
        {
            if (poly == null)
                throw new BaseArgumentNullException("poly");

            this.points = new Vector2List(poly.PointCount);

            for (int i = 0; i < poly.PointCount; i++)
            {
                this.points.Add(new Vector2(poly.Points[i].x, poly.Points[i].y, poly.Points[i].Tag));
            }

            this.closed = poly.Closed;
        }
        /// <summary>
        /// Create Poly2 as mapping of a 3D triangle.
        /// </summary>
        public Poly2(Triangle3 triangle)
        {
            if (triangle == null)
                throw new BaseArgumentNullException("triangle");

            this.points = new Vector2List(3);
            this.points.Add(new Vector2(triangle.p1.x, triangle.p1.y, triangle.p1.Tag));
            this.points.Add(new Vector2(triangle.p2.x, triangle.p2.y, triangle.p2.Tag));
            this.points.Add(new Vector2(triangle.p3.x, triangle.p3.y, triangle.p3.Tag));
            this.closed = true;
        }

        /// <summary>
        /// Deserialization constructor.
        /// </summary>
        protected Poly2(SerializationInfo info, StreamingContext context)
        {
            // Only points and the closed flag are serialized. The tag is not restored and stays
            // null after deserialization.
            this.points = (Vector2List)info.GetValue("Points", typeof(Vector2List));
            this.closed = (bool)info.GetValue("Closed", typeof(bool));
        }

        #endregion

        #region Construct shapes

        /// <summary>
        /// Create a shape consisting of a rectangle centered at the origin. The rectangle lies in the
        /// XY plane with dimension width x depth.
        /// </summary>
        public static Poly2 CreateShapeRectangular(double width, double depth)
        {
            Poly2 rect = new Poly2();

            rect.Points.Add(new Vector2(-0.5 * width, -0.5 * depth));
            rect.Points.Add(new Vector2(0.5 * width, -0.5 * depth));
            rect.Points.Add(new Vector2(0.5 * width, 0.5 * depth));
            rect.Points.Add(new Vector2(-0.5 * width, 0.5 * depth));

            rect.Closed = true;

            return rect;
        }

        /// <summary>
        /// New rectangle defined by two points.
        /// </summary>
        public static Poly2 CreateShapeRectangular(double minX, double minY, double maxX, double maxY)
        {
            Poly2 shape = new Poly2();

            shape.Points.Add(new Vector2(minX, minY));
            shape.Points.Add(new Vector2(maxX, minY));
            shape.Points.Add(new Vector2(maxX, maxY));
            shape.Points.Add(new Vector2(minX, maxY));

            shape.Closed = true;

            return shape;
        }

        /// <summary>
        /// Generates a convex hull from a line2 list. A convex hull is the bounding 
        /// polygon of the set of points.
        /// </summary>
        public static Poly2 ConvexHull(Line2List lines)
        {
            if (lines == null)
                throw new BaseArgumentNullException("lines");

            Poly2 points;

            //---------------
            if (lines.Count < 2)
            {
                points = new Poly2();
                points.closed = false;

                foreach (Line2 line in lines)
                {
                    points.points.Add(line.p1);
                    points.points.Add(line.p2);
                }

                return points;
            }

            //---------------
            Vector2List pointList = new Vector2List();

            // The hull input is the set of all line end points. If the points' box is flat in x or
            // y, the hull is the degenerate box polygon itself, not the result of the point hull.
            foreach (Line2 line in lines)
            {
                pointList.Add(line.p1);
                pointList.Add(line.p2);
            }

            BBox2 box = pointList.GetBBox();

            //---------------
            if (Util.NearZero(box.Width) || Util.NearZero(box.Height))
                return new Poly2(box);


            //---------------
            return Poly2.ConvexHull(pointList);
        }

        /// <summary>
        /// Generates the convex hull of a set of points: a closed counter-clockwise polygon of
        /// copies of the outermost points; points on the hull's edges are left out.
        /// </summary>
        public static Poly2 ConvexHull(Vector2List points)
        {
            if (points == null)
                throw new BaseArgumentNullException("points");

            // Monotone chain: sort by x then y, build the lower and the upper chain.
            Vector2[] sorted = new Vector2[points.Count];
            points.CopyTo(sorted, 0);
            Array.Sort(sorted);

            Vector2[] hull = new Vector2[2 * sorted.Length];
            int k = 0;
            for (int i = 0; i < sorted.Length; i++)
            {
                while (k >= 2 && (hull[k - 1] - hull[k - 2]).CrossProduct(sorted[i] - hull[k - 2]) <= 0.0)
                    k--;
                hull[k++] = sorted[i];
            }
            for (int i = sorted.Length - 2, lower = k + 1; i >= 0; i--)
            {
                while (k >= lower && (hull[k - 1] - hull[k - 2]).CrossProduct(sorted[i] - hull[k - 2]) <= 0.0)
                    k--;
                hull[k++] = sorted[i];
            }

            Poly2 result = new Poly2();
            // The last point repeats the first, except for a single input point.
            int count = (sorted.Length > 1) ? k - 1 : k;
            for (int i = 0; i < count; i++)
                result.points.Add(new Vector2(hull[i]));
            result.closed = true;
            return result;
        }

        #endregion

        #region Geometrical operations


        /// <summary>
        /// Transforms the points of the poly by given transformation matrix.
        /// </summary>
        /// <param name="matrix">Matrix4 that defines the transformation.</param>
        public void Transform(Matrix4 matrix)
        {
            foreach (Vector2 vec in points)
            {
                vec.Transform(matrix);
            }
        }

        /// <summary>
        /// Gets the bounding box from this poly.
        /// </summary>
        public BBox2 GetBBox()
        {
            this.Validate();

            return points.GetBBox();
        }

        /// <summary>
        /// Moves the poly horizotally and vertically mirrored around the origin.
        /// </summary>
        /// <param name="flipX">If true, poly is flipped horizontally.</param>
        /// <param name="flipY">If true, poly is flipped vertically.</param>
        public void Flip(bool flipX, bool flipY)
        {
            for (int i = 0; i < this.PointCount; i++)
            {
                if (flipX)
                    this.points[i].x *= -1;
                if (flipY)
                    this.points[i].y *= -1;
            }
        }

        /// <summary>
        /// Scales the x and y-axis according to the given scaling factors.
        /// </summary>
        public void Scale(double sx, double sy)
        {
            // no use to do this when factor == 1
            if (Util.NearEqual(1.0, sx) && Util.NearEqual(1.0, sy))
                return;

            foreach (Vector2 vec in points)
            {
                vec.Scale(sx, sy);
            }
        }

        /// <summary>
        /// Translates the polygon by 'dx' on the x-axis and by 'dy' on the y-axis.
        /// </summary>
        public void Translate(double dx, double dy)
        {
            foreach (Vector2 vec in points)
            {
                vec.Translate(dx, dy);
            }
        }

        /// <summary>
        /// Translates the polygon by vector 'translation'.
        /// </summary>
        public void Translate(Vector2 translation)
        {
            this.Translate(translation.x, translation.y);
        }

        /// <summary>
        /// Rotate poly 'angle' radians about origin.
        /// </summary>
        public void Rotate(double angle)
        {
            this.Rotate(Vector2.zeroVector, angle);
        }

        /// <summary>
        /// Rotate poly 'angle' radians about 'center'.
        /// </summary>
        public void Rotate(Vector2 center, double angle)
        {
            double sinAngle = Util.Sin(angle);
            double cosAngle = Util.Cos(angle);

            foreach (Vector2 point2 in points)
            {
                point2.Rotate(center, sinAngle, cosAngle);
            }
        }

        #endregion

        #region Clone, copy, serialization

        public virtual object Clone()
        {
            return new Poly2(this);
        }

        /// <summary>
        /// Copies points and closed state to 'destination'.
        /// </summary>
        public void CopyValuesTo(Poly2 destination)
        {
            // Points are copied in place when the counts match, so the destination's point
            // instances are kept. Otherwise the destination gets a new list. The tag is not
            // copied.
            if (destination == null)
                throw new BaseArgumentNullException("destination");

            if (ReferenceEquals(destination, this))
                return;

            if (destination.points.Count == this.points.Count)
            {
                for (int i = 0; i < this.points.Count; i++)
                {
                    this.points[i].CopyValuesTo(destination.points[i]);
                }
            }
            else
            {
                destination.points = this.points.Copy();
            }

            destination.closed = this.closed;
        }

        /// <summary>
        /// Copies points and closed state from 'source'.
        /// </summary>
        public void CopyValuesFrom(Poly2 source)
        {
            if (source == null)
                throw new BaseArgumentNullException("source");

            if (ReferenceEquals(source, this))
                return;

            source.CopyValuesTo(this);
        }

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("Points", this.points);
            info.AddValue("Closed", this.closed);
        }

        #endregion

        #region  Manage points

        /// <summary>
        /// Gets the point at the specified index in the fixed list.
        /// </summary>
        /// <returns>The point at the specified index.</returns>
		public Vector2 GetPoint(int index)
		{
            Vector2 pointCopy = new Vector2();
            this.GetPoint(index, pointCopy);

            return pointCopy;
		}

        public void GetPoint(int index, Vector2 pointCopy)
        {
            if (pointCopy == null)
                throw new BaseArgumentNullException("pointCopy");

            this.AssertPointIndex(index);

            points[index].CopyValuesTo(pointCopy);
        }

        /// <summary>
        /// Gets the edge at the specified point index in the list. An edge is a line segment 
        /// from the index point to the next point. Therefore, if set as closed, n edges are returned.
        /// </summary>
        public Line2 GetEdge(int index)
        {
            Line2 edge = new Line2();
            this.GetEdge(index, edge);

            return edge;
        }

        public void GetEdge(int index, Line2 edgeCopy)
        {
            if (edgeCopy == null)
                throw new BaseArgumentNullException("edgeCopy");

            AssertEdgeIndex(index);

            // On a closed polygon the last edge wraps to point 0. For example, edge 3 of 4 points
            // runs from point 3 to point 0.
            int nextIndex = (index + 1) % this.PointCount;

            points[index].CopyValuesTo(edgeCopy.p1);
            points[nextIndex].CopyValuesTo(edgeCopy.p2);
        }

        public Line2List GetEdges()
        {
            Line2List edges = new Line2List();

            for (int i = 0; i < this.EdgeCount; i++)
            {
                edges.Add(this.GetEdge(i));
            }

            return edges;
        }

        /// <summary>
        /// Gets the centerpoint of the bounding box.
        /// </summary>
        public Vector2 GetCenter()
        {
            BBox2 bbox = this.GetBBox();

            double xc = 0.5 * (bbox.min.x + bbox.max.x);
            double yc = 0.5 * (bbox.min.y + bbox.max.y);

            return new Vector2(xc, yc);
        }

        /// <summary>
        /// Gets the centroid of a polygon. The centroid is defined as the center of 
        /// gravity of a polygon having uniform weight. Note this is not the same as an average of all 
        /// vertices unless the polygon has uniformly distributed vertices, 
        /// that is, where contained triangles all have the same area.
        /// </summary>
        // ref: http://en.wikipedia.org/wiki/Polygon
        public Vector2 GetCentroid()
        {
            // Uses the closed-ring centroid formula. cx = sum((xi + xi+1) * cross) / (3 * sum
            // cross), where the sum of cross is twice the signed area. A polygon with zero area
            // makes the divisor zero.
            Validate();

            Vector2 c = new Vector2();
            double factor = 0;
            int c2 = this.PointCount;

            for (int i = 0; i < c2; i++)
            {
                int next = (i + 1) % c2;

                double temp = this[i].x * this[next].y - this[next].x * this[i].y;
                c.x += (this[i].x + this[next].x) * temp;
                c.y += (this[i].y + this[next].y) * temp;
                factor += temp;
            }

            c.x /= (3.0f * factor); // careful
            c.y /= (3.0f * factor);

            return c;
        }

        /// <summary>
        /// Query if given point is equal to one point on one edge of the polygon.
        /// </summary>
        /// <param name="p2">Point to query.</param>
        /// <param name="compareNearEqual">If true, NearEqual is used for comparison.</param>
        public bool IsPointOfPoly(Vector2 p2, bool compareNearEqual)
        {
            if (compareNearEqual)
                return this.IsPointOfPoly(p2, EpsilonPhi);

            return this.IsPointOfPoly(p2, 0);
        }

        /// <summary>
        /// Query if given point is near equal to one point (+- tolerance) on one edge of the polygon.
        /// </summary>
        /// <param name="p2">Point to query.</param>
        /// <param name="nearEqualTolerance">Value determines near equality range.</param>
        public bool IsPointOfPoly(Vector2 p2, double nearEqualTolerance)
        {
            foreach (Vector2 point in points)
            {
                // A tolerance of 0 means exact equality with ==. Otherwise NearEqual with the
                // given tolerance is used.
                if (nearEqualTolerance != 0)
                {
                    if (!Vector2.NearEqual(point, p2, nearEqualTolerance))
                        continue;
                }
                else
                {
                    if (!(point == p2))
                        continue;
                }

                return true;
            }

            return false;
        }

        /// <summary>
        /// Queries if the given point is inside the polygon.
        /// </summary>
        /// <param name="point">Vector.</param>
        public bool IsPointInside(Vector2 point)
        {
            // Even-odd crossing test with a horizontal ray toward +x. The condition on y is
            // half-open, lower <= y < upper, so a vertex exactly at point.y is counted for only
            // one of its two edges. It also skips horizontal edges, so the division below never
            // has a zero divisor. The last edge always joins the last point to the first, whether
            // or not the polygon is closed.
            int j = points.Count - 1;
            int c = 0;

            for (int i = 0; i < points.Count; j = i++)
            {
                if ((((points[i].y <= point.y) && (point.y < points[j].y)) || ((points[j].y <= point.y) && (point.y < points[i].y))))
                {
                    if (point.x < (points[j].x - points[i].x) * (point.y - points[i].y) / (points[j].y - points[i].y) + points[i].x)
                        c = (c == 1) ? 0 : 1;
                }
            }

            return ((c == 1) ? true : false);
        }

        /// <summary>
        /// Queries if the given point is inside the polygon.<br/> 
        /// The project function polygon2point_intersection from PolyBool does closed check.<br/>
        /// This means, when set 'polyPointsAreInside' to true, not only the points inside, but 
        /// also the polygon points themselves and the points of the polygon edges (if set 'pointsOnLineSegmentsAreInside' to true) are regarded as inside.
        /// </summary>
        /// <param name="point">Vector to inquiry.</param>      
        /// <param name="polyPointsAreInside">Interpret polygon points as inside.</param>
        /// <param name="pointsOnLineSegmentsAreInside">Interpret polygon points on line segments as inside.</param>
        public bool IsPointInside(Vector2 point, bool polyPointsAreInside, bool pointsOnLineSegmentsAreInside)
        {
            // method overload to avoid check on closed polygon

            // check first on points on the poly or edges
            if (!polyPointsAreInside)
            {
                if (this.IsPointOfPoly(point, true))
                    return false;
            }
            else
            {
                if (this.IsPointOfPoly(point, true))
                    return true;
            }

            // okay, check if vector is inside
            bool inside = this.IsPointInside(point);

            // The edge test runs only when the crossing test says outside. Points on the left or
            // bottom edges often already count as inside, and points on the other edges do not.
            if (pointsOnLineSegmentsAreInside)
            {
                if (!inside)
                {
                    for (int i = 0; i < points.Count; i++)
                    {
                        if (i == points.Count - 1)
                        {
                            if (point.OnLineSegment(points[i], points[0]))
                                return true;
                        }
                        else
                        {
                            if (point.OnLineSegment(points[i], points[i + 1]))
                                return true;
                        }
                    }
                }
            }

            return inside;
        }

        /// <summary>
        /// Do any point of POLY is inside this polygon.
        /// </summary>
        public bool IsAnyPointInside(Poly2 @poly)
        {
            if (poly == null)
                return false;

            foreach (Vector2 point in poly.points)
            {
                if (IsPointInside(point))
                    return true;
            }

            return false;
        }

        /// <summary>
        /// For each point of SOURCE is a point of TARGET inside?
        /// </summary>
        public bool IsInside(Poly2 @poly)
        {
            if (poly == null)
                return false;

            bool isInside = true;

            foreach (Vector2 point in points)
            {
                if (!poly.IsPointInside(point))
                    isInside = false;
            }

            return isInside;
        }

        /// <summary>
        /// Checks if both polygons consist of the same points.
        /// </summary>
        public bool AllPointsEqual(Poly2 poly, bool compareNearEqual)
        {
            if (this.PointCount != poly.PointCount)
                return false;

            double area1 = this.SignedArea;
            double area2 = poly.SignedArea;
            Util.WindingRule winding1 = GetWindingRule(area1);
            Util.WindingRule winding2 = GetWindingRule(area2);

            if (!Util.NearEqual(Util.Abs(area1), Util.Abs(area2)))
                return false;

            if (winding1 != winding2)
            {
                foreach (Vector2 point in this.points)
                {
                    if (!poly.IsPointOfPoly(point, compareNearEqual))
                        return false;
                }

                return true;
            }

            // Finds the first matching pair of points as a common start, then steps through both
            // rings in parallel, wrapping at the end of each.
            int indexStart1 = -1;
            int indexStart2 = -1;

            for (int i = 0; i < this.PointCount; i++)
            {
                for (int j = 0; j < poly.PointCount; j++)
                {
                    bool pointEqual = false;

                    if (compareNearEqual)
                        pointEqual = this.points[i].NearEqual(poly.Points[j]);
                    else
                        pointEqual = this.points[i] == poly.Points[j];

                    if (pointEqual)
                    {
                        indexStart1 = i;
                        indexStart2 = j;
                        break;
                    }
                }

                if (indexStart1 >= 0 && indexStart2 >= 0)
                    break;
            }

            if (indexStart1 < 0 || indexStart2 < 0)
                return false;

            for (int i = 0; i < this.PointCount; i++)
            {
                for (int j = 0; j < poly.PointCount; j++)
                {
                    bool pointEqual = false;

                    if (compareNearEqual)
                        pointEqual = this.points[indexStart1].NearEqual(poly.Points[indexStart2]);
                    else
                        pointEqual = this.points[indexStart1] == poly.Points[indexStart2];

                    if (!pointEqual)
                        return false;
                }

                indexStart1++;

                if (indexStart1 >= this.PointCount)
                    indexStart1 = 0;

                indexStart2++;

                if (indexStart2 >= poly.PointCount)
                    indexStart2 = 0;
            }

            return true;
        }

        /// <summary>
        /// Query if all points are inside of the bounding box.
        /// </summary>
        /// <param name="box">Target bounding box.</param>
        public bool IsInside(BBox2 box)
        {
            if (box == null)
                return false;

            bool isInside = true;

            foreach (Vector2 vec in points)
            {
                if (!box.ContainsPoint(vec))
                    isInside = false;
            }

            return isInside;
        }

        /// <summary>
        /// Move given edge parallel by 'xy'.
        /// </summary>
        public bool MoveEdgeParallel(int index, double xy)
        {
            Validate();
            AssertEdgeIndex(index);

            int c = this.PointCount;

            if (Util.Abs(xy) < EpsilonPhi)
                return true;

            // A two-point polygon has one edge, so the edge is shifted without corner
            // intersections.
            if (c == 2)
            {
                Line2   e1 = GetEdge(0).CreateParallel(xy);

                this.points[0].x = e1.p1.x;
                this.points[0].y = e1.p1.y;
                this.points[1].x = e1.p2.x;
                this.points[1].y = e1.p2.y;
            }
            else
            {
                // move index point
                Line2   e1 = (this.closed || index > 0) ? GetEdge(Util.NormalizeIndex(index - 1, EdgeCount)) : null;
                Line2   e2 = GetEdge(index);
                Line2   e3 = (this.closed || index < EdgeCount - 1) ? GetEdge(Util.NormalizeIndex(index + 1, EdgeCount)) : null;

                Line2 e = e2.CreateParallel(xy);


                // get new points
                Vector2 p1 = (Vector2)e.p1.Clone();

                if (e1 != null)
                {
                    Line2.IntersectLineResult result = e1.IntersectLine(e, p1);
                }

                Vector2 p3 = (Vector2)e.p2.Clone();

                if (e3 != null)
                {
                    Line2.IntersectLineResult result = e3.IntersectLine(e, p3);
                }

                
                // move points
                this.points[index].x = p1.x;
                this.points[index].y = p1.y;

                // The edge's end vertex is at index+1, wrapping to 0 for the closing edge of a
                // closed polygon.
                int p3Index = (index + 1) % c;
                this.points[p3Index].x = p3.x;
                this.points[p3Index].y = p3.y;
            }

            return true;
        }

        public bool Inflate(double xy)
        {
            return this.Inflate(xy, true, true);
        }

        /// <summary>
        /// Offsets every edge outward by 'xy' and, if 'checkResult' is set, removes the loops that
        /// the offset creates where edges pass over each other. With 'checkInput' set, duplicate
        /// points are removed first, because zero-length edges give no direction to offset.
        /// </summary>
        public bool Inflate(double xy, bool checkInput, bool checkResult)
        {
            if (Util.Abs(xy) < EpsilonPhi)
                return true;

            if (checkInput)
                this.RemoveDuplicates();

            // The offset direction of CreateParallel depends on the edge direction. The sign is
            // flipped for clockwise polygons so that a positive 'xy' enlarges the shape in both
            // windings.
            if (this.Winding == Util.WindingRule.Clockwise)
            {
                xy *= -1;
            }

            bool ok = this.MoveEdgesParallel(xy);

            bool checkFurther = checkResult && ok;

            if (checkFurther)
            {
                if (checkFurther)
                {
                    // repair p2
                    List<Overlap> FList = new List<Overlap>(2);

                    Line2List lines = GetEdges();
                    //convert the polygon to a set of segments so that it's easier to screen through.
                    for (int i = 0; i < lines.Count; i++)
                    {
                        // Each edge is tested only against the next three edges, wrapping past the
                        // end. For example, with 6 edges and i = 4, the edges tested are 5, 0 and
                        // 1. Loops spanning more edges are not detected.
                        for (int k = i + 1; k < i + 4; k++)
                        {
                            IntersectionResult ir;

                            if (k >= lines.Count)
                                ir = lines[i].Intersection(lines[k - lines.Count]);
                            else
                                ir = lines[i].Intersection(lines[k]);

                            if (ir.IsIntersecting)
                            {

                                if (ir.Intersection2 != null)
                                {
                                    // Only crossings strictly inside both edges count. Touching at
                                    // shared corners, where the lambda value is near 0 or 1, is
                                    // the normal joint between neighbours.
                                    if (ir.LambdaA > EpsilonPhi && ir.LambdaA < 1 - EpsilonPhi)
                                    {
                                        if (ir.LambdaB > EpsilonPhi && ir.LambdaB < 1 - EpsilonPhi)
                                        {
                                            // really overlap
                                            Overlap n = new Overlap();
                                            n.Start.CopyValuesFrom( lines[i].p1 );
                                            n.Cut.CopyValuesFrom( ir.Intersection2 );
                                            // SkipCount is the number of points between the
                                            // crossing edges. These points form the loop that is
                                            // removed and replaced by the single cut point.
                                            n.SkipCount = k - i;

                                            FList.Add(n);

                                            // Only the nearest crossing partner of each edge is
                                            // recorded.
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }

                    // Okay, delete coordinates
                    foreach (Overlap n in FList)
                    {
                        // The start point is looked up again by value, because earlier removals
                        // have shifted the indices and 'found' must refer to the current list.
                        Vector2 aV = GetCoordinate(n.Start);
                        int found = (aV != null ? this.points.IndexOf( aV ) : -1);

                        if (found >= 0)
                        {
                            found++;
                            // The loop wraps past the end of the list. The points are removed in
                            // two runs, from 'found' to the end and from index 0, and the cut
                            // point becomes the new first point. For example, with 10 points,
                            // found = 8 and SkipCount = 4, points 8 and 9 are removed, then points
                            // 0 and 1.
                            if (found + n.SkipCount > points.Count)
                            {
                                int firstToDelete  = points.Count - found;
                                int secondToDelete = n.SkipCount - firstToDelete;
                                // DeleteCoordinates runs before RemoveRange, because it reads the
                                // points that are about to be removed. It redirects later overlaps
                                // whose start was among them to the cut point.
                                n.DeleteCoordinates( this, FList, found, firstToDelete);
                                n.DeleteCoordinates( this, FList, 0, secondToDelete);

                                points.RemoveRange(found, firstToDelete);
                                points.RemoveRange(0, secondToDelete);
                                points.Insert(0, n.Cut);
                            }
                            else
                            {
                                n.DeleteCoordinates(this, FList, found, n.SkipCount);
                                points.RemoveRange(found, n.SkipCount);
                                points.Insert(found, n.Cut);
                            }
                        }
                    }
                }
            }

            return ok;
        }

        /// <summary>
        /// Moves all edges parallel by 'xy'.
        /// </summary>
        public bool MoveEdgesParallel(double xy)
        {
            if (Util.Abs(xy) < EpsilonPhi)
                return true;

            int edgeCount = this.EdgeCount;

            if (edgeCount < 1)
                return false;

            double[] distances = new double[edgeCount];

            for (int i = 0; i < edgeCount; i++)
            {
                distances[i] = xy;
            }

            return this.MoveEdgesParallelEx(distances);
        }

        /// <summary>
        /// Moves each edge parallel by its own distance. The number of distances must match the number of edges.
        /// </summary>
        public bool MoveEdgesParallelEx(double[] distances)
        {
            int c = this.PointCount;

            // Validate must run before anything else; with too few points, GetEdge below would
            // fail.
            this.Validate();

            if (distances.Length != this.EdgeCount)
                throw new BaseArgumentException("distances", "Number of distances does not match number of edges.");

            // A single segment has no corners. Its parallel simply replaces both points.
            if (c == 2)
            {
                Line2 e1 = GetEdge(0).CreateParallel(distances[0]);

                this.points[0].x = e1.p1.x;
                this.points[0].y = e1.p1.y;
                this.points[1].x = e1.p2.x;
                this.points[1].y = e1.p2.y;
            }
            else
            {
                // The edges are read from a copy, because this.points is cleared and rebuilt while
                // the loop still needs the original geometry.
                Poly2 source = new Poly2(this);
                c = source.PointCount;

                Line2 edge = new Line2();
                Line2 parallel = new Line2();
                Line2 nextParallel = new Line2();
                Vector2 corner = new Vector2();

                this.points.Clear();

                if (source.Closed)
                {
                    for (int i = 0; i < c; i++)
                    {
                        source.GetEdge(i, edge);
                        edge.CreateParallel(distances[i], parallel);

                        if (i == 0)
                            this.points.Add(new Vector2(parallel.p1));

                        // For the last edge, the next parallel is the current first edge of the
                        // rebuilt polygon. Its start is the parallel start of edge 0 that was
                        // added when i was 0.
                        if (i == c - 1)
                        {
                            this.GetEdge(0, nextParallel);
                        }
                        else
                        {
                            source.GetEdge(i + 1, edge);
                            edge.CreateParallel(distances[i + 1], nextParallel);
                        }

                        IntersectionResult result = parallel.Intersection(nextParallel);

                        if (result.Intersection2 != null)
                            corner.CopyValuesFrom(result.Intersection2);

                        if (!result.IsIntersecting)
                        {
                            if (!Vector2.NearEqual(parallel.p2, nextParallel.p1))
                                continue;

                            parallel.p2.CopyValuesTo(corner);
                        }

                        // The closing corner overwrites the provisional first point, because on a
                        // closed polygon the corner between the last and the first edge is vertex
                        // 0.
                        if (i == c - 1)
                            corner.CopyValuesTo(this.points[0]);
                        else
                            this.points.Add(new Vector2(corner));
                    }
                }
                else
                {
                    // The loop runs over the corners between edges, which is pointCount - 2
                    // corners for an open polyline. For example, 4 points give 3 edges and 2
                    // corners; the end of the last parallel is added when i is c - 3.
                    for (int i = 0; i < c - 2; i++)
                    {
                        source.GetEdge(i, edge);
                        edge.CreateParallel(distances[i], parallel);

                        if (i == 0)
                            this.points.Add(new Vector2(parallel.p1));

                        source.GetEdge(i + 1, edge);
                        edge.CreateParallel(distances[i + 1], nextParallel);

                        IntersectionResult result = parallel.Intersection(nextParallel);

                        if (result.Intersection2 != null)
                            corner.CopyValuesFrom(result.Intersection2);

                        if (!result.IsIntersecting)
                        {
                            if (!Vector2.NearEqual(parallel.p2, nextParallel.p1))
                            {
                                if (i == c - 3)
                                    this.points.Add(new Vector2(nextParallel.p2));
                                continue;
                            }

                            parallel.p2.CopyValuesTo(corner);
                        }

                        this.points.Add(new Vector2(corner));

                        if (i == c - 3)
                            this.points.Add(new Vector2(nextParallel.p2));
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Creates a spatial polygon lying on 'plane'. The poly's coordinates are taken as the coordinates
        /// of the two other axes, the coordinate on 'axis' is calculated from the plane.
        /// </summary>
        public Poly3 Raise(Util.AxisType axis, Plane plane)
        {
            this.Validate();

            Poly3 poly = new Poly3();
            poly.Closed = this.closed;

            if (axis == Util.AxisType.XAxis)
            {
                foreach (Vector2 point in points)
                {
                    // Solves n·p = D for the coordinate on 'axis', with the poly's x and y taken
                    // as the other two coordinates in order. For example, with the X axis, the
                    // point is (x, point.x, point.y). The normal's component on 'axis' must not be
                    // zero.
                    double x = (plane.Normal.y * point.x + plane.Normal.z * point.y - plane.D) / -plane.Normal.x;
                    poly.Points.Add(new Vector3(x, point.x, point.y));
                }
            }
            else if (axis == Util.AxisType.YAxis)
            {
                foreach (Vector2 point in points)
                {
                    double y = (plane.Normal.x * point.x + plane.Normal.z * point.y - plane.D) / -plane.Normal.y;
                    poly.Points.Add(new Vector3(point.x, y, point.y));
                }
            }
            else
            {
                foreach (Vector2 point in points)
                {
                    double z = (plane.Normal.x * point.x + plane.Normal.y * point.y - plane.D) / -plane.Normal.z;
                    poly.Points.Add(new Vector3(point.x, point.y, z));
                }
            }

            return poly;
        }

        /// <summary>
        /// Wraps an index into [0, count). For example, with count 5, 7 gives 2 and -1 gives 4. A
        /// negative exact multiple such as -5 gives 5.
        /// </summary>
        private int GetCoordinateNumber(int value, int count)
        {
            if (value >= count)
                return value % count;

            if (value < 0)
                return count + value % count;

            return value;
        }

        private Vector2 GetNextCoordinate(int index)
        {
            return points[this.GetCoordinateNumber(index + 1, points.Count)];
        }

        private Vector2 GetCoordinateAt(int index)
        {
            if (index >= points.Count)
            {
                return null;
            }

            return points[index];
        }

        private Vector2 GetCoordinate(Vector2 point)
        {
            foreach (Vector2 p in this.points)
            {
                if (Vector2.NearEqual(p, point))
                    return p;
            }

            return null;
        }

        private double GetDistanceOfCoordinateToNextCoordinate(Vector2 point)
        {
            Vector2 next = this.GetNextCoordinate(points.IndexOf( point ));
            return point.GetDistanceTo(next);
        }

        /// <summary>
        /// Classifies how edge start1-end1 relates to edge start2-end2 within tolerance 'tol'. It
        /// writes the cut point into 'cut' for codes 1 and 5. Codes: 0 means no usable contact; 1
        /// means a proper crossing; 2 means the same segment traversed in reverse; 4 means parallel
        /// rays with no intersection; 5 means the edges share their end point.
        /// </summary>
        private int CalcSplintersearchType(Vector2 start1, Vector2 end1, Vector2 start2, Vector2 end2, double tol, Vector2 cut)
        {
            // Quick rejection: if the bounding ranges of the two edges, widened by 'tol', do not
            // overlap on x or y, the edges cannot meet.
            if (Math.Max(start1.x, end1.x) < Math.Min(start2.x, end2.x) - tol)
            {
                return 0;
            }
            if (Math.Max(start1.y, end1.y) < Math.Min(start2.y, end2.y) - tol)
            {
                return 0;
            }
            if (Math.Min(start1.x, end1.x) > Math.Max(start2.x, end2.x) + tol)
            {
                return 0;
            }
            if (Math.Min(start1.y, end1.y) > Math.Max(start2.y, end2.y) + tol)
            {
                return 0;
            }
            if (Math.Abs(start1.x - end2.x) < tol && Math.Abs(start1.y - end2.y) < tol && Math.Abs(end1.x - start2.x) < tol && Math.Abs(end1.y - start2.y) < tol)
            {
                return 2;
            }

            if (Math.Abs(start1.x - end2.x) < tol && Math.Abs(start1.y - end2.y) < tol && Math.Abs(end1.x - start2.x) < tol && Math.Abs(end1.y - start2.y) < tol)
            {
                return 3;
            }

            // Edges shorter than EpsilonPhi are ignored. The lengths are looked up by the start
            // point's index in this polygon, so start1 and start2 must be points of this polygon.
            double s1 = this.GetDistanceOfCoordinateToNextCoordinate(start1);
            double s2 = this.GetDistanceOfCoordinateToNextCoordinate(start2);

            if (s1 < EpsilonPhi)
                return 0;
            if (s2 < EpsilonPhi)
                return 0;


            if (Math.Abs(end1.x - end2.x) < tol && Math.Abs(end1.y - end2.y) < tol)
            {
                double min = Math.Min(s1, s2);

                // When one edge is shorter than 'tol', the shared end point is accepted only if
                // the ends lie within half of that shorter length. This keeps a tiny edge from
                // counting as a contact because of the tolerance alone.
                if (min < tol)
                {
                    double hp5 = 0.5 * min;

                    if (Math.Abs(end1.x - end2.x) < hp5 && Math.Abs(end1.y - end2.y) < hp5)
                    {
                        cut.Set(end1.x, end1.y); 
                        return 5;
                    }
                }
                else
                {
                    cut.Set(end1.x, end1.y); 
                    return 5;
                }
            }

            // Edges that merely chain, end to start or start to start, are ordinary polygon joints
            // and give 0.
            if (Math.Abs(end1.x - start2.x) < tol && Math.Abs(end1.y - start2.y) < tol)
            {
                return 0;
            }

            if (Math.Abs(start1.x - start2.x) < tol && Math.Abs(start1.y - start2.y) < tol)
            {
                return 0;
            }

            if (Math.Abs(start1.x - end2.x) < tol && Math.Abs(start1.y - end2.y) < tol)
            {
                return 0;
            }
            
            Vector2 intersection = Vector2.InterSectionTwoRays(start1, end1, start2, end2);

            if (intersection == null)
            {
                return 4;
            }

            cut.CopyValuesFrom(intersection);

            // The ray intersection must lie on both segments, both in its bounding range and
            // within 'tol' of each line. Otherwise it is a crossing of the extended lines only.
            if (cut.x < Math.Min(start1.x, end1.x) - tol || cut.y < Math.Min(start1.y, end1.y) - tol)
            {
                return 0;
            }
            if (cut.x > Math.Max(start1.x, end1.x) + tol || cut.y > Math.Max(start1.y, end1.y) + tol)
            {
                return 0;
            }
            if (cut.x < Math.Min(start2.x, end2.x) - tol || cut.y < Math.Min(start2.y, end2.y) - tol)
            {
                return 0;
            }
            if (cut.x > Math.Max(start2.x, end2.x) + tol || cut.y > Math.Max(start2.y, end2.y) + tol)
            {
                return 0;
            }
            if (Vector2.DistancePointLine(cut, start1, end1) > tol)
            {
                return 0;
            }
            if (Vector2.DistancePointLine(cut, start2, end2) > tol)
            {
                return 0;
            }

            return 1;
        }

		/// <summary>
		/// Splits a polygon that touches or crosses itself into closed pieces. It finds the first
		/// pair of edges that meet, then builds one piece from the points before the meeting point
		/// and after the partner edge, and a second piece from the points between the two edges.
		/// Each piece is split again by recursion, and only pieces that cannot be split further are
		/// added to 'result'. Returns false when no meeting pair is found or when the pair found
		/// cannot be cut.
		/// </summary>
		private bool SplitUpIntoMoreSpoli(List<Poly2> result, double tol, bool clearResult)
		{
			// A tolerance below 1E-10 is refused, because every comparison in the search below is
			// made against 'tol'.
			if ((tol < 1E-010D))
			{
				return false;
			}
			if (clearResult)
			{
                result.Clear ();
			}
			int para = 0;
			int C = 0;
			int searchtype = 0;
			int posOfFoundCoordinate1 = -1;
			int posOfFoundCoordinate2 = -1;
			Vector2 SV = new Vector2();
			C = 0;
 			// The outer and inner loops both stop at the first pair found, so only one cut is made
 			// on each level of recursion. Further cuts are left to the recursive calls on the
 			// pieces.
 			while ((C < points.Count) && (posOfFoundCoordinate1 < 0))
			{
				Vector2 Zi1 = GetCoordinateAt(C);
				Vector2 next = GetNextCoordinate(C);
				searchtype = 0;
				while ((searchtype < this.points.Count) && (posOfFoundCoordinate1 < 0))
				{
					// An edge is never tested against itself.
					if (C != searchtype)
					{
						Vector2 Zi2 = GetCoordinateAt(searchtype);
						Vector2 Zi2next = GetNextCoordinate(searchtype);
						para = this.CalcSplintersearchType(Zi1, next, Zi2, Zi2next, tol, SV);
						if (para != 0)
						{
							// Code 5 means the two edges end at the same point. The shared end
							// point becomes the cut point, so 'SV' is not added to the pieces
							// below.
							if (para == 5)
							{
								if (C == searchtype)
								{
									para = 0;
								} else
								{
									posOfFoundCoordinate1 = C;
									posOfFoundCoordinate2 = searchtype;
								}
							}
							if (para == 1)
							{
								posOfFoundCoordinate1 = C;
								posOfFoundCoordinate2 = searchtype;
							}
							else
							{
								// Code 4 means the two rays have no intersection, so the edges are
								// parallel. The pair is used only if this edge's end point lies on
								// the line from 'Zi1' to the partner's end point, that is, if the
								// edges overlap. The partner's end point then becomes the cut
								// point.
								if (para == 4)
								{
									if ((Vector2.IsPointOnLine(next, Zi1, Zi2next, tol)))
									{
										posOfFoundCoordinate1 = C;
										posOfFoundCoordinate2 = searchtype;
										SV.CopyValuesFrom( Zi2next);
									}
								}
							}
						}
					}
					searchtype++;
				}
				C++;
			}
			if (posOfFoundCoordinate1 < 0)
			{
				return false;
			}
			// The first edge of the pair must lie before the last point, and before the partner
			// edge. A pair that spans the whole ring from index 0 to the last edge cannot be cut
			// into two pieces, so false is returned.
			if (posOfFoundCoordinate1 >= points.Count - 1)
			{
				return false;
			}
			if (posOfFoundCoordinate1 == 0 && posOfFoundCoordinate2 >= points.Count - 1)
			{
				return false;
			}
			if (posOfFoundCoordinate1 > posOfFoundCoordinate2)
			{
				return false;
			}
			Poly2 sp1 = new Poly2();
            sp1.Closed = true;
			// First piece: points 0 to the first edge's start point, then the cut point, then the
			// points after the partner edge. For example, with 8 points and edges 1 and 5 meeting,
			// the piece is points 0, 1, cut, 6, 7.
			for (C = 0; C <= posOfFoundCoordinate1; C++)
			{
				sp1.points.Add(new Vector2( points[C]));
			}
			if (para != 5)
			{
				sp1.points.Add( new Vector2(SV));
			}
			for (C = posOfFoundCoordinate2 + 1; C < this.points.Count; C++)
			{
				sp1.points.Add(new Vector2( this.points[C]));
			}
			sp1.RemoveDuplicates(tol);
            // Pieces with 2 or fewer points after removing near-duplicates are dropped. A piece
            // that splits further is not added itself, because its sub-pieces were added by the
            // recursive call.
            if (sp1.points.Count > 2)
            {
                if (!sp1.SplitUpIntoMoreSpoli(result, tol, false))
                {
                    result.Add(sp1);
                }
            }
			Poly2 sp2 = new Poly2();
			sp2.Closed = true;
			if (para != 5)
			{
				sp2.points.Add( new Vector2(SV));
			}
			// Second piece: the cut point, then points posOfFoundCoordinate1+1 to
			// posOfFoundCoordinate2. With the example above this gives cut, 2, 3, 4, 5.
			for (C =posOfFoundCoordinate1 + 1; C <= posOfFoundCoordinate2; C++)
			{
				sp2.points.Add(new Vector2(this.points[C]));
			}
			sp2.RemoveDuplicates(tol);
			if (sp2.points.Count > 2)
			{
				if (!sp2.SplitUpIntoMoreSpoli(result, tol, false))
				{
					result.Add(sp2);
				}
			}
			// True only if at least one piece was produced. When 'clearResult' is false, pieces
			// added by earlier calls also count toward this result.
			return (result.Count > 0);
		}

        /// <summary>
        /// Returns the pieces of 'poly'. If nothing could be split, the result holds the input
        /// polygon itself, not a copy.
        /// </summary>
        public static List<Poly2> Split(Poly2 poly, double dTol)
        {
            List<Poly2> result = new List<Poly2>();
            
            if (!poly.SplitUpIntoMoreSpoli(result, dTol, false))
            {
                result.Clear();
                result.Add(poly);
            }
            
            return result;
        }

        public static void SplitList(Poly2List polyList, double dTol)
        {
            if (polyList == null)
            {
                return;
            }
            int num = polyList.Count;
            for (int i = 0; i < num; i++)
            {
                // The first piece's points replace the points of the polygon in the list, so the
                // list entry stays the same instance. The other pieces are appended. 'num' is read
                // before the loop, so appended pieces are not split again.
                List<Poly2> pList = Poly2.Split(polyList[i], dTol);

                if (pList.Count > 0)
                {
                    polyList[i].points = pList[0].points;
                    for (int M = 1; M < pList.Count; M++)
                    {
                        polyList.Add(pList[M]);
                    }
                }
            }
        }

        /// <summary>
        /// Makes a closed polygon end with a copy of its first point or removes such a copy.
        /// </summary>
        /// <param name="closedExplicitly">If true, the first point is repeated at the end; otherwise a repeated end point is removed.</param>
        /// <returns>False if the polygon is not closed.</returns>
        public bool CheckClosedState(bool closedExplicitly)
        {
            // Only closed polygons are changed. Adding a copy of the first point makes the closing
            // edge explicit, and removing it makes the closing implicit again.
            if (!closed)
                return false;

            this.Validate();

            if (closedExplicitly)
            {
                if (!Vector2.NearEqual(points[0], points[this.PointCount - 1]))
                    points.Add(new Vector2(points[0]));
            }

            if (!closedExplicitly)
            {
                if (Vector2.NearEqual(points[0], points[this.PointCount - 1]))
                    points.RemoveAt(this.PointCount - 1);
            }

            return true;
        }

        /// <summary>
        /// Clips line 'srcLine' outside the current polygon. Points on the polygon are still valid.<br/>
        /// The source line will not be altered, if no cliping-line is found.
        /// </summary>
        /// <param name="srcLine">Contains the new clipping line if successful. If not, it is not changed.</param>
        /// <returns>Returns true if successful.</returns>
        public bool ClipLine(Line2 srcLine)
        {
            Line2List newLines = this.CreateClippedLines(srcLine, true);

            // The line is changed only when clipping gives exactly one piece. Zero or several
            // pieces leave 'srcLine' unchanged and return false.
            if (newLines != null && newLines.Count == 1)
            {
                srcLine.CopyValuesFrom(newLines[0]);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Returns a new list of clipped lines, which are outside the polygon.
        /// Points on the polygon are still valid.
        /// </summary>
        public Line2List CreateClippedLines(Line2 srcLine, bool clipWhatsOutside)
        {
            Line2List srcLines = new Line2List(1);
            srcLines.Add(srcLine);

            return CreateClippedLines(srcLines, clipWhatsOutside);
        }

        /// <summary>
        /// Returns a new list of clipped lines, which are outside the polygon.
        /// Points on the polygon are still valid.
        /// </summary>
        public Line2List CreateClippedLines(Line2List srcLines, bool clipWhatsOutside)
        {
            Line2List newLines = new Line2List();

            int numOfBoundaryLines = this.EdgeCount;
            int num2 = srcLines.Count;
            Line2 tempBoundaryLine = new Line2();
            Line2 tempSrcLine = new Line2();
            Vector2List intersectionPoints = new Vector2List();

            for (int j = 0; j < num2; j++)
            {
                intersectionPoints.Clear();

                tempSrcLine.CopyValuesFrom(srcLines[j]);

                for (int k = 0; k < numOfBoundaryLines; k++)
                {
                    this.GetEdge(k, tempBoundaryLine);
                    IntersectionResult result = tempBoundaryLine.Intersection(tempSrcLine);

                    // Only intersections inside both the boundary edge and the source line, with
                    // lambda in [0,1], split the line.
                    if (result.IsIntersecting && result.LambdaA >= 0.0 && result.LambdaA <= 1.0 && result.LambdaB >= 0.0 && result.LambdaB <= 1.0)
                    {
                        intersectionPoints.Add(result.Intersection2);
                    }
                }

                // Duplicates are removed so that a line passing through a vertex, where it hits
                // two edges, does not produce a zero-length piece. The points are then sorted by
                // distance from p1 so that consecutive points bound consecutive pieces.
                intersectionPoints.RemoveDuplicates(false);

                VectorDistanceComparer comparer = new VectorDistanceComparer(tempSrcLine.p1);
                intersectionPoints.Sort(comparer);

                int intersectionsCount = intersectionPoints.Count;

                if (intersectionsCount > 0)
                {
                    if (clipWhatsOutside)
                    {
                        int intPointsPos = 0;

                        // If p1 is inside or on the boundary, the first piece runs from p1 to the
                        // first crossing. After that, crossings are paired two by one: (0,1),
                        // (2,3) and so on, or (1,2), (3,4) when the first piece was taken. This
                        // assumes that inside and outside alternate at each crossing.
                        if (this.IsPointInside(tempSrcLine.p1, true, true) && !tempSrcLine.p1.NearEqual(intersectionPoints[0]))
                        {
                            newLines.Add(new Line2(tempSrcLine.p1, intersectionPoints[0]));
                            intPointsPos = 1;
                        }

                        while (intPointsPos < intersectionsCount - 1)
                        {
                            newLines.Add(new Line2(intersectionPoints[intPointsPos], intersectionPoints[intPointsPos + 1]));
                            intPointsPos += 2;
                        }

                        if (this.IsPointInside(tempSrcLine.p2, true, true) && !tempSrcLine.p2.NearEqual(intersectionPoints[intersectionsCount - 1]))
                        {
                            newLines.Add(new Line2(tempSrcLine.p2, intersectionPoints[intersectionsCount - 1]));
                        }
                    }
                    else // clipWhatsInside
                    {
                        int intPointsPos = 0;

                        // Here the pieces kept are the ones outside the polygon. Points on the
                        // boundary use the plain crossing test, without treating vertices or edges
                        // as inside.
                        if (!this.IsPointInside(tempSrcLine.p1) && !tempSrcLine.p1.NearEqual(intersectionPoints[0]))
                        {
                            newLines.Add(new Line2(tempSrcLine.p1, intersectionPoints[0]));
                            intPointsPos = 1;
                        }

                        while (intPointsPos < intersectionsCount - 1)
                        {
                            newLines.Add(new Line2(intersectionPoints[intPointsPos], intersectionPoints[intPointsPos + 1]));
                            intPointsPos += 2;
                        }

                        if (!this.IsPointInside(tempSrcLine.p2) && !tempSrcLine.p2.NearEqual(intersectionPoints[intersectionsCount - 1]))
                        {
                            newLines.Add(new Line2(tempSrcLine.p2, intersectionPoints[intersectionsCount - 1]));
                        }
                    }
                }
                else
                {
                    // With no crossings, the whole line is on one side, so the position of p1
                    // alone decides whether it is kept.
                    if (clipWhatsOutside)
                    {
                        if (this.IsPointInside(tempSrcLine.p1, true, true))
                            newLines.Add(new Line2(tempSrcLine));
                    }
                    else // clipWhatsInside
                    {
                        if (!this.IsPointInside(tempSrcLine.p1))
                            newLines.Add(new Line2(tempSrcLine));
                    }
                }
            }

            return newLines;
        }

        public void Revert()
        {
            this.points.Reverse();
        }

        /// <summary>
        /// For an open polyline, builds a closed band of half-width 'distance': the polyline offset
        /// to one side, followed by the reversed offset to the other side. A closed polygon is
        /// returned as a copy. A single point, or a zero-length segment, becomes a square of side
        /// 2*distance around point 0.
        /// </summary>
        public Poly2 CreateBoundingPolygon(double distance)
        {
            if (this.Closed)
                return new Poly2(this);

            if (this.PointCount == 0)
            {
                this.Validate();
            }

            if (this.PointCount == 1 || (this.PointCount == 2 && Util.NearZero(this.Length)))
            {
                Poly2 os = new Poly2();

                os.points.Add(new Vector2(points[0].x - distance, points[0].y - distance));
                os.points.Add(new Vector2(points[0].x - distance, points[0].y + distance));
                os.points.Add(new Vector2(points[0].x + distance, points[0].y + distance));
                os.points.Add(new Vector2(points[0].x + distance, points[0].y - distance));
                os.closed = true;

                return os;
            }

            Poly2 os1 = new Poly2(this);
            Poly2 os2 = new Poly2(this);

            os1.MoveEdgesParallel(distance);

            bool ok = os2.MoveEdgesParallel(-distance);
            // The second offset is reversed so that the band runs out along one side and back
            // along the other, without a crossing in the middle.
            os2.Revert();

            os1.points.AddRange(os2.points);
            os1.closed = true;

            return os1;
        }

        public Vector2List IntersectLine(Line2 line, bool insideBoth)
        {
            Vector2List intersections = new Vector2List();

            for (int i = 0; i < points.Count; i++)
            {
                int j = i + 1;
                if (j >= points.Count)
                {
                    j = 0;
                }

                Line2 edge = new Line2(points[i], points[j]);

                // Edge intersections are collected in edge order and are not sorted. With
                // 'insideBoth' false, hits on the edge that lie outside 'line' are also included.
                Intersection2.LineIntersectionResult ir = Intersection2.IntersectionTwoLines(line, edge);

                if (ir.Hit)
                {
                    if (ir.Type == Intersection2.LineIntersectionType.InsideBoth)
                    {
                        intersections.Add(ir.IntersectionPoint);
                    }
                    else if (!insideBoth && ir.Type == Intersection2.LineIntersectionType.InsideLine2)
                    {
                        intersections.Add(ir.IntersectionPoint);
                    }
                }
            }

            return intersections;
        }

        /// <summary>
        /// Extends poly at its start or end point.
        /// </summary>
        public void Extend(double atStart, double atEnd)
        {
            if (this.Closed)
                return;

            Line2 firstLine = this.GetEdge(0);
            // The first and last edges are lengthened along their own direction. Only the two end
            // points move.
            Line2 lastLine  = this.GetEdge(this.EdgeCount - 1);

            firstLine.Extend(atStart, 0);
            lastLine.Extend( 0      , atEnd);

            points[0].CopyValuesFrom(firstLine.p1);
            points[points.Count - 1].CopyValuesFrom(lastLine.p2);
        }


        /// <summary>
        /// Gets the vector point with smallest x or y value.
        /// </summary>
        public Vector2 GetPointMin(Util.AxisType axis)
        {
            int pItem = -1;
            
            double dMin = double.MaxValue;

            for (int i = 0; i < this.PointCount; i++)
            {
                Vector2 point = points[i];

                switch (axis)
                {
                    case Util.AxisType.XAxis:
                        if (point.x < dMin)
                        {
                            dMin = point.x;
                            pItem = i;
                        }
                        break;

                    case Util.AxisType.YAxis:
                        if (point.y < dMin)
                        {
                            dMin = point.y;
                            pItem = i;
                        }
                        break;
                }
            }

            if (pItem >= 0)
                return GetPoint(pItem);

            return null;
        }

        /// <summary>
        /// Gets the vector point with greatest x or y value.
        /// </summary>
        public Vector2 GetPointMax(Util.AxisType axis)
        {
            int pItem = -1;

            double dMax = double.MinValue;

            for (int i = 0; i < this.PointCount; i++)
            {
                Vector2 point = points[i];

                switch (axis)
                {
                    case Util.AxisType.XAxis:
                        if (point.x > dMax)
                        {
                            dMax = point.x;
                            pItem = i;
                        }
                        break;

                    case Util.AxisType.YAxis:
                        if (point.y > dMax)
                        {
                            dMax = point.y;
                            pItem = i;
                        }
                        break;
                }
            }

            if (pItem >= 0)
                return GetPoint(pItem);

            return null;
        }


        /// <summary>
        /// Gets the longest edge.
        /// </summary>
        public Line2 GetLongestEdge()
        {
            Line2List lines = this.GetEdges();
            Line2    longestEdge = null;

            // Edges of zero length are never chosen. If all edges have zero length, the result is
            // null.
            double longestLength = 0;

            foreach (Line2 line in lines)
            {
                double lineLength = line.Length;

                if (lineLength > longestLength)
                {
                    longestEdge = line;
                    longestLength = lineLength;
                }
            }

            return longestEdge;
        }

        /// <summary>
        /// Reorders the list so that the first point is the one with the least x/y coordinate.
        /// </summary>
        public bool Reorder()
        {
            // Rotates the ring so that it starts at the point at the box minimum. This only works
            // if such a vertex exists, for example the lower-left corner of a rectangle. The order
            // of the points is kept.
            BBox2 box    = this.GetBBox();

            if (!this.IsPointOfPoly(box.min, true))
                return false;

            Vector2 vec  = points.GetNearestPoint(box.min);
            int vecI     = points.IndexOf( vec );

            Vector2List tempPoly = new Vector2List(points);
            points.Clear();

            for (int i = 0; i < tempPoly.Count; i++)
            {
                if (vecI >= tempPoly.Count)
                    vecI = 0;

                points.Add(tempPoly[vecI]);
                vecI++;
            }

            return true;
        }
        
        /// <summary>
        /// Adds a point to the list.
        /// </summary>
        public bool AddPoint(Vector2 point)
        {
            return this.AddPoint(point, 0);
        }

        /// <summary>
        /// Adds a point to the list of points.
        /// </summary>
        /// <param name="point">Point to be added.</param>
        /// <param name="checkDuplicateTolerance">Test before adding whether identical point is already in list. If so, delta is int.</param>
        /// <returns>Returns whether the point has been added or not.</returns>
        public bool AddPoint(Vector2 point, double checkDuplicateTolerance)
        {
            if (point == null)
                throw new BaseArgumentNullException("point");

            // A tolerance of 0 skips the duplicate check. Any other value rejects points within
            // that distance of an existing vertex.
            if (checkDuplicateTolerance != 0.0)
            {
                if (this.IsPointOfPoly(point, checkDuplicateTolerance))
                    return false;
            }

            return points.Add(point) >= 0;
        }

        #endregion

        #region Get attributes

        /// <summary>
        /// Gets the list of points.
        /// </summary>
        public Vector2List Points
        {
            get { return this.points; }
        }

        /// <summary>
        /// Gets the number of points.
        /// </summary>
        public int PointCount
        {
            get { return this.points.Count; }
        }

        /// <summary>
        /// Gets the number of edges. A closed polygon has as many edges as points.
        /// </summary>
        public int EdgeCount
        {
            get
            {
                if (this.closed)
                    return this.points.Count;

                return this.points.Count - 1;
            }
        }

        /// <summary>
        /// Gets or sets if the polygon is closed.
        /// </summary>
        public bool Closed
        {
            get { return this.closed; }
            set { this.closed = value; }
        }

        /// <summary>
        /// Determines whether all turns of the polygon go in the same direction.
        /// </summary>
        public bool Convex
        {
            get
            {
                int flags = 0;
                int c = this.PointCount;

                if (c < 3)
                    return true;

                for (int i = 0; i < c; i++)
                {
                    int j = (i + 1) % c;
                    int k = (i + 2) % c;

                    // The z component of the cross product of consecutive edges gives the turn
                    // direction at vertex j. flags records which signs have appeared, and finding
                    // both signs (3) means not convex. Collinear triples, where z is 0, are
                    // ignored.
                    double z = (this[j].x - this[i].x) * (this[k].y - this[j].y);
                    z -= (this[j].y - this[i].y) * (this[k].x - this[j].x);

                    if (z < 0)
                        flags |= 1;
                    else if (z > 0)
                        flags |= 2;

                    if (flags == 3)
                        return false;
                }

                return true;
            }
        }

        /// <summary>
        /// Determines whether two consecutive turns of the polygon go in opposite directions.
        /// </summary>
        public bool Concave
        {
            get
            {
                int c = this.PointCount;

                if (c < 3)
                    return false;

                for (int i = 0; i < c; i++)
                {
                    int i1 = (i + 1) % c;
                    int i2 = (i + 2) % c;
                    int i3 = (i + 3) % c;

                    double dx1 = this[i1].x - this[i].x;
                    double dy1 = this[i1].y - this[i].y;
                    double dx2 = this[i2].x - this[i1].x;
                    double dy2 = this[i2].y - this[i1].y;
                    double dx3 = this[i3].x - this[i2].x;
                    double dy3 = this[i3].y - this[i2].y;

                    // The turns at i1 and i2 are compared. Opposite signs beyond 1e-08 mean a
                    // concave change in direction.
                    double cross1 = dx1 * dy2 - dy1 * dx2;
                    double cross2 = dx2 * dy3 - dy2 * dx3;

                    if (cross1 < -1e-08 && cross2 > 1e-08)
                        return true;

                    if (cross2 < -1e-08 && cross1 > 1e-08)
                        return true;
                }

                return false;
            }
        }

        /// <summary>
        /// Returns the area of the polygon.
        /// </summary>
		public double Area
		{
            get { return Util.Abs(this.SignedArea); }
		}

        /// <summary>
        /// Returns the area of the polygon. The returned surface is positive, if polygon has 
        /// counterclockwise sense. Otherwise negative.
        /// </summary>
        /// <returns>Area.</returns>
        public double SignedArea
        {
            // Shoelace formula summed as (xi - xi+1)(yi + yi+1), with the closing term from the
            // last point to the first point added first. The result is positive for
            // counterclockwise order. Example: the unit square (0,0), (1,0), (1,1), (0,1) gives
            // 0.5 * 2 = 1. Fewer than 3 points give 0.
            get
            {
                int c = this.PointCount;

                if (c < 3)
                    return 0;

                double area = (points[c - 1].x - points[0].x) * (points[c - 1].y + points[0].y);

                for (int i = 0; i < c - 1; i++)
                {
                    area += (points[i].x - points[i + 1].x) * (points[i].y + points[i + 1].y);
                }

                return 0.5 * area;
            }
        }

        /// <summary>
        /// Gets or sets the WindingRule.
        /// </summary>
        public Util.WindingRule Winding
		{
            get { return this.GetWinding(); }

            // Reversing the winding keeps point 0 in place and swaps point i with point n-i. For
            // example, with 5 points, s is 3, point 1 swaps with 4 and point 2 swaps with 3. A
            // degenerate polygon with near-zero area has winding None, so setting Clockwise or
            // CounterClockwise still swaps it.
            set
            {
                int num = this.PointCount;
                
                this.Validate();

                if (Winding == value)
                    return;

                // s is ceil(n/2). The loop goes from 1 to s-1, so the middle point of an even
                // count and point 0 are never swapped.
                int s = num % 2 != 0 ? num / 2 + 1 : num / 2;
                
                for (int i = 1; i < s; i++)
                {
                    Vector2 point = this.points[i];
                    this.points[i] = this.points[num - i];
                    this.points[num - i] = point;
                }
            }
		}

		/// <summary>
        /// Gets the total length of the polygon edges.
		/// </summary>
        /// <returns>Length</returns>
		public double Length
		{
            get
            {
                double num = 0;
                Line2 temp = new Line2();

                for (int i = 0; i < this.EdgeCount; i++)
                {
                    this.GetEdge(i, temp);
                    num += temp.Length;
                }

                return num;
            }
		}

        /// <summary>
        /// Only the point count is checked: at least 3 points for a closed polygon, at least 2 for
        /// an open one. Self-intersection is not checked.
        /// </summary>
        public bool IsValid
        {
            get
            {
                try
                {
                    if (this.Closed)
                    {
                        if (this.PointCount < 3)
                            return false;
                    }
                    if (!this.Closed && this.PointCount < 2)
                        return false;
                }
                catch (InvalidPolygonException e)
                {
                    Logging.Log(this, "Poly2::IsValid", e.Message, LoggingType.Error);
                    return false;
                }
                catch (SystemException e)
                {
                    Logging.Log(this, "Poly2::IsValid", e.Message, LoggingType.ExceptionCaught);
                    return false;
                }

                return true;
            }
        }

        /// <summary>
        /// Determines whether the shape is a valid rectangle.
        /// </summary>
        public bool IsRectangle
        {
            get
            {
                if (!this.Closed || this.PointCount != 4)
                    return false;

                Line2List edges = this.GetEdges();

                if (edges.Count != 4)
                    return false;

                if (!edges[0].IsParallelTo(edges[2]))
                    return false;

                if (!edges[1].IsParallelTo(edges[3]))
                    return false;

                // After checking opposite sides for parallelism, only the first corner's angle is
                // checked against 90 degrees.
                if (!Util.NearEqual(Util.NormalizeAngle(edges[1].Angle - edges[0].Angle), Math.PI / 2))
                    return false;

                return true;
            }
        }

        public bool IsSelfIntersecting
        {
            get
            {
                bool selfIntersecting = false;

                Line2List lines = this.GetEdges();

                foreach (Line2 line1 in lines)
                {
                    foreach (Line2 line2 in lines)
                    {
                        if (ReferenceEquals(line1, line2))
                            continue;

                        IntersectionResult result = line1.Intersection(line2);

                        // Crossings near the ends of an edge are ignored, so neighbouring edges
                        // that share a vertex do not count as intersecting.
                        if (result.IsIntersecting && result.LambdaA > Poly2.EpsilonPhi && result.LambdaA < 1 - Poly2.EpsilonPhi &&
                            result.LambdaB > Poly2.EpsilonPhi && result.LambdaB < 1 - Poly2.EpsilonPhi)
                        {
                            selfIntersecting = true;
                            break;
                        }
                    }

                    if (selfIntersecting)
                        break;
                }

                return selfIntersecting;
            }
        }

        /// <summary>
        /// Gets or sets a user defined object.
        /// </summary>
        public object Tag
        {
            get { return this.tag; }
            set { this.tag = value; }
        }

        #endregion

        #region Removing points

        /// <summary>
        /// Removes point that are double. Result will not have a closed state.
        /// </summary>
        public void RemoveDuplicates()
        {
            this.Validate();

            // Removes duplicates from the whole point list without regard to the closed flag.
            points.RemoveDuplicates(true);
        }

        /// <summary>
        /// Removes collinear points, that are no necessary to describe the polygon.
        /// </summary>
        public void RemoveUnnecessaryPoints(double tolerance)
        {
            this.RemoveDuplicates();
            points.RemoveColinearPoints(this.closed, tolerance);
        }

        public void RemoveUnnecessaryPoints()
        {
            this.RemoveDuplicates();
            points.RemoveColinearPoints(this.closed);
        }

        /// <summary>
        /// Removes apporximately duplicate points. Result will not have a closed state.
        /// </summary>
        public void RemoveDuplicates(double tol)
        {
            if (points.Count < 2)
                return;

            List<Vector2> marked = new List<Vector2>();
            Vector2 first = points[0];

            // Runs two steps past the end so that the comparisons wrap around to the first point
            // again. Each point within 'tol' of the last kept point is marked. Marked points are
            // removed by value after the scan. The first point can be marked when the closing
            // point lies within 'tol' of it.
            for (int i = 0; i <= points.Count + 1; i++) 
            {
                int m = (i + 1) % points.Count;

                if (Vector2.TestDistanceLower(first, points[m], tol)) 
                {
                    if (!marked.Contains(points[m]))
                        marked.Add(points[m]);
                } else 
                {
                    first = points[m];
                }
            }

            foreach (Vector2 v in marked) 
            {
                points.Remove(v);
            }
        }
        #endregion

        #region Compare

        /// <summary>
        /// Checks if poly is nearly equal by comparing point and closed attribute.
        /// </summary>
        public bool NearEqual(Poly2 poly, double tolerance)
        {
            if (this.closed != poly.closed)
                return false;

            return points.NearEqual(poly.points, tolerance);
        }

        /// <summary>
        /// Checks if poly is nearly equal by comparing point and closed attribute.
        /// </summary>
        public bool NearEqual(Poly2 poly)
        {
            return this.NearEqual(poly, Poly2.EpsilonPhi);
        }

        #endregion

        #region Operator overload

		public Vector2 this[int index]
		{
			//Accesses the list data
			get
			{
                // check index so that exceptions are thrown correctly
                this.AssertPointIndex(index);

                return points[index];
			}

			set
			{
                // check index so that exceptions are thrown correctly
                this.AssertPointIndex(index);

                points[index] = value;
			}
		}
		#endregion

		#region Private methods

        private void Validate()
        {
            if (this.Closed && this.PointCount < 3)
            {
                throw new InvalidPolygonException("Poly is closed but has less than 3 points.");
            }
            if (!this.Closed && this.PointCount < 2)
            {
                throw new InvalidPolygonException("Poly is not closed but has less than 2 points.");
            }
        }

        private void AssertPointIndex(int v)
        {
            if (v < 0)
                throw new BaseArgumentOutOfRangeException("Index", v, "Point index out of range");

            if (v >= this.PointCount)
                throw new BaseArgumentOutOfRangeException("Index", v, "Point index > last point index");
        }

        private void AssertEdgeIndex(int v)
        {
            if (v < 0)
                throw new BaseArgumentOutOfRangeException("Index", v, "Point index out of range");

            if (v >= this.EdgeCount)
                throw new BaseArgumentOutOfRangeException("Index", v, "Edge index > last edge index");
        }

		/// <summary>
        /// Gets the winding rule of the polygon.
		/// </summary>
        /// <returns>Winding rule.</returns>
        private Util.WindingRule GetWinding()
        {
            double a = this.SignedArea;

            return GetWindingRule(a);
        }

        /// <summary>
        /// Area within the tolerance of Util.NearZero counts as no winding, so collinear or
        /// degenerate polygons return None rather than an arbitrary direction.
        /// </summary>
        private static Util.WindingRule GetWindingRule(double a)
        {
            if (Util.NearZero(a))
                return Util.WindingRule.None;

            if (a > 0.0)
                return Util.WindingRule.CounterClockwise;

            return Util.WindingRule.Clockwise;
		}
       #endregion

        #region ToString, ConvertToString

		public override string ToString()
		{
			StringBuilder str = new StringBuilder();

			if (this.closed == true)
				str.Append("Closed, ");
			else
				str.Append("Open, ");

			str.Append( string.Format("Points [{0}]:", this.PointCount));
			str.Append(Environment.NewLine);

			foreach(Vector2 vec in this.points)
			{
				str.Append(vec.ToString());
				str.Append(Environment.NewLine);
			}

			return str.ToString();
		}
        #endregion

		private class Overlap
		{
			public Overlap()
			{
			}
			public int SkipCount;
            public readonly Vector2 Cut = new Vector2();
			public readonly Vector2 Start  = new Vector2();

            /// <summary>
            /// Collects the 'count' points from 'start', then resets the Start of every overlap
            /// listed after this one whose Start equals a removed point to this overlap's Cut. This
            /// keeps the later lookups in Inflate on points that still exist.
            /// </summary>
            public void DeleteCoordinates(Poly2 poly, List<Overlap> overlaps, int start, int count)
            {
                Vector2List removed = new Vector2List(count);
                for (int i = 0; i < count; i++)
                {
                    removed.Add(poly.points[start + i]);
                }

                bool found = false;

                foreach (Overlap f in overlaps)
                {
                    if (!found)
                    {
                        if (this == f)
                            found = true;
                    }
                    else
                    {
                        foreach (Vector2 t in removed)
                        {
                            if (f.Start.NearEqual(t))
                                f.Start.CopyValuesFrom(Cut);
                        }
                    }
                }
            }

		}
	}
}
