using System;
using System.Text;
using System.Runtime.Serialization;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo3D
{
    /// <summary>
    /// Represents a 3D Cartesian localized line 
    /// </summary>
    [Serializable]
    public class Line3 :
        IGeo3D, ITransformable, ICloneable, ISerializable
    {
        // Values  
        public Vector3 p1;
        public Vector3 p2;
        private object tag;

        public enum IntersectLineResult
        {
            None, Outside, InsideBoth, InsideObject, InsideSubject,
        }

        #region Construction

        ///<summary>
        /// Default constructor
        ///</summary>
        public Line3()
        {
            this.p1 = new Vector3();
            this.p2 = new Vector3();
            this.tag = null;
        }

        ///<summary>
        /// Constructor
        ///</summary>
        public Line3(double x1, double y1, double z1, double x2, double y2, double z2)
        {
            this.p1 = new Vector3(x1, y1, z1);
            this.p2 = new Vector3(x2, y2, z2);
            this.tag = null;
        }

        ///<summary>
        /// Constructor
        ///</summary>
        ///<param name="p1">First point</param>
        ///<param name="p2">Second point</param>
        public Line3(Vector3 p1, Vector3 p2)
        {
            if (p1 == null) throw new BaseArgumentNullException("p1");
            if (p2 == null) throw new BaseArgumentNullException("p2");
            
            // The points are cloned so that later edits to this line never move the caller's
            // vectors.
            this.p1 = (Vector3)p1.Clone();
            this.p2 = (Vector3)p2.Clone();
            this.tag = null;
        }

        ///<summary>
        /// Constructor
        ///</summary>
        ///<param name="line">2D line</param>
        public Line3(Line2 line)
        {
            if (line == null) throw new BaseArgumentNullException("line");
            this.p1 = new Vector3(line.p1);
            this.p2 = new Vector3(line.p2);
            this.tag = line.Tag;
        }

        ///<summary>
        /// Construct as clone of another line.
        ///</summary>
        public Line3(Line3 sourceLine)
        {
            if (sourceLine == null) throw new BaseArgumentNullException(
                "sourceLine");

            this.p1 = (Vector3)sourceLine.p1.Clone();
            this.p2 = (Vector3)sourceLine.p2.Clone();
            // The tag reference is shared with the source, not cloned.
            this.tag = sourceLine.tag;
        }

        ///<summary>
        /// Serialization constructor
        ///</summary>
        protected Line3(SerializationInfo info, StreamingContext context)
        {
            // tag is not serialized, so a deserialized line always has a null tag.
            this.p1 = (Vector3) info.GetValue("p1", typeof(Vector3));
            this.p2 = (Vector3) info.GetValue("p2", typeof(Vector3));
        }
        
        #endregion 

        /// <summary>
        /// Update location for matrix transfomation
        /// </summary>
        public void Transform(Matrix4 matrix)
        {
            p1.Transform(matrix);
            p2.Transform(matrix);
        }

        ///<summary>
        /// Update locations by translation
        ///</summary>
        public void Translate(Vector3 translation)
        {
            p1.Translate(translation);
            p2.Translate(translation);
        }

        ///<summary>
        /// Rotate about axis through center
        ///</summary>
        public void Rotate(Vector3 center, Vector3 axis, double angle)
        {
            // sin and cos are computed once and shared by both points.
            double sin = Util.Sin(angle);
            double cos = Util.Cos(angle);

            p1.Rotate(center, axis, sin, cos);
            p2.Rotate(center, axis, sin, cos);
        }

        ///<summary>
        /// Gets the Axis Aligned Bounding Box 
        ///</summary>
        public BBox3 GetBBox()
        {
            return new BBox3(
                Util.Min(p1.x, p2.x),
                Util.Min(p1.y, p2.y),
                Util.Min(p1.z, p2.z),
                Util.Max(p1.x, p2.x),
                Util.Max(p1.y, p2.y),
                Util.Max(p1.z, p2.z));
        }

        #region ICloneable Members

        ///<summary>
        /// Makes deep clone of this line
        ///</summary>
        public object Clone()
        {
            return new Line3(this);
        }

        #endregion

        #region ISerializable Members

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("p1", this.p1);
            info.AddValue("p2", this.p2);
        }

        #endregion

        #region Properties

        ///<summary>
        /// Gets or sets Tag data
        ///</summary>
        public object Tag
        {
            get { return this.tag; }
            set { this.tag = value; }
        }

        ///<summary>
        /// Gets the angle (in radians) representing the direction from 
        /// start to end points of this line in 2-d space
        ///</summary>
        public double Angle
        {
            get
            {
                double dx = this.p2.x - this.p1.x;
                double dy = this.p2.y - this.p1.y;

                // Returns 0 when the XY extent is below 1e-05, including segments that run along
                // z.
                if (Util.Abs(dx) < 1e-05 &&
                    Util.Abs(dy) < 1e-05)
                {
                    return 0.0;
                }

                return Util.Atan2(dy, dx);
            }
        }
        
        /// <summary>
        /// Gets the angle from the start point to the endpoint
        /// </summary>
        public double Inclination
        {
            get
            {
                double dx = this.p2.x - this.p1.x;
                double dy = this.p2.y - this.p1.y;
                double phi = 0.0;
                if (dx <= 1e-05 && dy > 0) phi = Util.TwoPiD4;

                if (dx <= 1e-05 && dy < 0) phi = -(Util.TwoPiD4);

                if (Util.Abs(dx) > 1e-05)
                    phi = Util.Atan2(dy, dx);
                // A negative angle for a downward direction is shifted by TwoPi, so the result is
                // never negative.
                if (dy < 0)
                    phi = Util.TwoPi + phi;

                return phi;
            }
        }

        /// <summary>
        /// Gets the length of the line
        /// </summary>
        public double Length
        {
            get { return p1.GetDistanceTo(p2); }
        }

        ///<summary>
        /// Gets the slope from the start point to the endpoint
        ///</summary>
        public double Slope
        {
            get
            {
                if (this.Length < 1e-05) return 0.0;
                // An XY-vertical line reports Double.MaxValue as its slope. A line shorter than
                // 1e-05 reports 0.
                if (Util.Abs(p2.x - p1.x) < 1e-05) return Double.MaxValue;
                return (p2.y - p1.y)/(p2.x - p1.x);
            }
        }

        #endregion

        #region Methods

        ///<summary>
        /// Copies all values of this line to destination
        ///</summary>
        public void CopyValuesTo(Line3 destination)
        {
            //validate destination
            if (destination == null) throw new BaseArgumentNullException(
                "destination");

            //get out if source is destination
            if (destination == this) return;
            
            // Values are written into destination's existing vectors. The tag is not copied.
            p1.CopyValuesTo(destination.p1);
            p2.CopyValuesTo(destination.p2);
        }

        ///<summary>
        /// Writes source line over all values of this line
        ///</summary>
        public virtual void CopyValuesFrom(Line3 source)
        {
            //validate source
            if (source == null) throw new BaseArgumentNullException("source");

            //get out if destination is source
            if (source == this) return;

            source.CopyValuesTo(this);
        }
        
        ///<summary>
        /// Translates line
        ///</summary>
        public void Translate(double dx, double dy, double dz)
        {
            p1.Translate(dx, dy, dz);
            p2.Translate(dx, dy, dz);
        }
      
        ///<summary>
        /// Swaps end points of line
        ///</summary>
        public void SwapPoints()
        {
            // p1 must be saved before it is overwritten. The Vector3 instances themselves stay in
            // place.
            Vector3 v = new Vector3(p1);
            p1.CopyValuesFrom(p2);
            p2.CopyValuesFrom(v);
        }

        ///<summary>
        /// Gets perpendicular distance from line to point
        ///</summary>
        public double GetDistanceTo(Vector3 p)
        {
            double a = p2.x - p1.x;
            double b = p2.y - p1.y;
            double u = p.x - p1.x;
            double v = p.y - p1.y;

            // A segment shorter than 1e-05 in both x and y has no direction, so this returns the
            // unsigned XY distance from p1 instead.
            if (Util.Abs(a) < 1e-05 &&
                    Util.Abs(b) < 1e-05)
                return Util.Sqrt(u * u + v * v);

            // Signed distance measured in the XY plane only; z is ignored. It is positive when the
            // point lies to the left of p1→p2. Example: line (0,0)-(2,0), point (1,3): a=2, b=0,
            // u=1, v=3, so (2*3 - 0*1)/2 = 3.
            return  (a * v - b * u) /
                        Util.Sqrt(a * a + b * b);
        }
        
        /// <summary>
        /// Gets the main line parameter value of the line intersection with its
        /// perpendicular line from passed point.
        /// </summary>
        public double GetLambdaPerpendicular(Vector3 point)
        {
            // The result is a distance along the line from p1, not a 0..1 fraction. Example:
            // p1=(0,0,0), p2=(4,0,0), point (3,5,0) gives 3.
            Vector3 u = Vector3.Normalize(this.p2 - this.p1);  //create unit direction vector
            // 1e30 is the sentinel returned when the unit direction has no usable length.
            if (Vector3.DotProduct(u, u) < 1e-10)     //check if direction vector length > 0
                return 1e30;     //no line intersection
                             
            //get linepoints vector
            Vector3 v = point - this.p1;
            double uxs = Vector3.DotProduct(u, v);
            
            return uxs;
        }

        ///<summary>
        /// Gets line direction vector (unnormalized)
        ///</summary>
        public Vector3 GetDirection()
        {
            return GetDirection(false);
        }

        ///<summary>
        /// Gets line direction vector wit normalized option
        ///</summary>
        public Vector3 GetDirection(bool normalized)
        {
            Vector3 result = this.p2 - this.p1;
            if (normalized)
            {
                result.Normalize();
            }
            return result;
        }

        ///<summary>
        /// Creates a parallel line with same length at passed distance away
        ///</summary>
        public Line3 CreateParallel(double distance)
        {
            Line3 line = new Line3();
            CreateParallel(distance, line);
            return line;
        }

        ///<summary>
        /// Creates a parallel line with same length at passed distance away
        ///</summary>
        public void CreateParallel(double distance, Line3 result)
        {
            //validate
            if (result == null) throw new BaseArgumentNullException("result");
            
            //calc auxiliary vector
            //calc length of the segment
            double dx = this.p2.x - this.p1.x;
            double dy = this.p2.y - this.p1.y;
            double t = Util.Sqrt(dx * dx + dy * dy);

            //calc side vec and copy values
            if (t < 1e-05)
            {
                // A segment with no XY extent has no side direction, so result becomes an
                // unshifted copy and a warning is logged.
                Logging.Log(this, 
                "CreateParallel","Line is empty", LoggingType.Warning);
                result.CopyValuesFrom(this);
                return;
            }

            //calc side vector components
            double xs = dy / t;
            // (dy/t, -dx/t) is the unit normal on the right-hand side of p1→p2 in XY, so a
            // positive distance moves the line right. Example: (0,0)→(2,0) with distance 1 gives
            // xs=0, ys=1, and the copy lands at y=-1.
            double ys = dx / t;
 
            //get displacement
            double distx = distance * xs;
            double disty = distance * -ys;

            //copy to new line
            result.p1.x = this.p1.x + distx;
            result.p1.y = this.p1.y + disty;
            result.p2.x = this.p2.x + distx;
            result.p2.y = this.p2.y + disty;
            result.p1.z = this.p1.z;
            result.p2.z = this.p2.z;
        }

        ///<summary>
        /// Creates a parallel line with same length at passed distance away
        ///</summary>
        public Line3 CreateParallelEx(double distance, Plane plane)
        {
            Line3 line = new Line3();
            CreateParallelEx(distance, plane, line);
            return line;
        }

        ///<summary>
        /// Creates a parallel line with same length at passed distance away
        ///</summary>
        public void CreateParallelEx(double distance, Plane plane, Line3 result)
        {
            //validate
            if (result == null) throw new BaseArgumentNullException("result");
            
            //copy line
            result.CopyValuesFrom(this);

            //reverse translation vector to get parallel translation
            Vector3 trans = plane.Normal.CrossProduct(this.GetDirection(true));
            result.Translate(trans * -distance);
        }

        ///<summary>
        /// Creates a collinear vertex value
        ///</summary>
        public Vector3 CreateCollinearPoint(double distFromP1)
        {
            double length = this.Length;
            
            //validate length
            if (length < 1e-05) throw new InvalidOperationException(
                "Line is empty");

            if (Util.Abs(distFromP1) > 1e-05)
            {
                // The distance is scaled by each unit-direction component, so negative values land
                // before p1. Example: p1=(0,0,0), p2=(3,4,0), length 5, dist 10: (6,8,0).
                double d = distFromP1 * (p2.x - p1.x) / length;
                double e = distFromP1 * (p2.y - p1.y) / length;
                double f = distFromP1 * (p2.z - p1.z) / length;

                return new Vector3(
                    p1.x + d, p1.y + e, p1.z + f);
            }
            else
            {
                return new Vector3(this.p1);
            }
        }

        /// <summary>
        /// Creates a collinear vertex value
        /// </summary>
        public Vector3 CreateCollinearPointEx(double u)
        {
            double length = this.Length;

            //validate length
            if (length < 1e-05) throw new InvalidOperationException(
                "Line is empty");

            // u is a fraction of the length: 0 gives p1, 0.5 the midpoint, 1 gives p2.
            double dist = u * length;
            return this.CreateCollinearPoint(dist);
        }

        ///<summary>
        /// Extends the line at both points
        ///</summary>
        public void Extend(double atStart, double atEnd)
        {
            // A negative distance from p1 moves p1 outward, away from p2. A zero-length line
            // throws here.
            if (!Util.NearZero(atStart))
            {
                Vector3 s1 = CreateCollinearPoint(-atStart);
                p1.CopyValuesFrom(s1);
            }
            if (!Util.NearZero(atEnd))
            {
                // Swapping makes p2 the start so the same outward step applies at the end. The
                // second swap restores the original orientation. The end step uses the length
                // already changed at the start.
                this.SwapPoints();
                Vector3 s1 = CreateCollinearPoint(-atEnd);
                p1.CopyValuesFrom(s1);
                this.SwapPoints();
            }
        }

        /// <summary>
        /// Gets the perpendicular of a line from a point passed named point p
        /// </summary>
        public static Vector3 PerpendicularPoint(Vector3 lineP1, Vector3 lineP2,
            Vector3 point)
        {       
            double lx = lineP2.x - lineP1.x;
            double ly = lineP2.y - lineP1.y;
            double lz = lineP2.z - lineP1.z;

            double temp = lx * lx + ly * ly + lz * lz;
            // The squared length is compared with the squared tolerance, which avoids a square
            // root.
            if (temp < 1e-05 * 1e-05)
                throw new System.InvalidOperationException(
                    "length of line must not be 0");

            // temp becomes the projection fraction along lineP1→lineP2; 0 maps to lineP1 and 1 to
            // lineP2.
            temp = ((point.x - lineP1.x) * lx + (point.y - lineP1.y) * 
                ly + (point.z - lineP1.z) * lz) / temp;

            return new Vector3(lineP1.x + temp * lx, lineP1.y + temp * ly, 
                lineP1.z + temp * lz);
        }
        
        ///<summary>
        /// Gets perpendicular point of the passed value
        ///</summary>
        public Vector3 PerpendicularPoint(Vector3 point)
        {
            return PerpendicularPoint(p1, this.p2, point);
        }

        ///<summary>
        /// Gets the angle between this line and XPlane, YPlane or ZPlane
        ///</summary>
        public double GetAngleTo(Util.PlaneType refPlane)
        {
            double ux = 0.0;
            double uy = 0.0;

            switch (refPlane)
            {
                case Util.PlaneType.PlaneXY:
                    //projection of the line on the xy plane
                    {
                        double dx = p2.x - p1.x;
                        double dy = p2.y - p1.y;
                        ux = Util.Sqrt(dx * dx + dy * dy);
                    }
                    //projection of the line on the z axis
                    uy = p2.z - p1.z;
                    break;


                case Util.PlaneType.PlaneXZ:
                    //projection of the line on the xz plane
                    {
                        double dx = p2.x - p1.x;
                        double dz = p2.z - p1.z;
                        ux = Util.Sqrt(dx * dx + dz * dz);
                    }
                    //projection of the line on the y axis
                    uy = p2.y - p1.y;
                    break;


                case Util.PlaneType.PlaneYZ:
                    //projection of the line on the yz plane
                    {
                        double dy = p2.y - p1.y;
                        double dz = p2.z - p1.z;
                        ux = Util.Sqrt(dy * dy + dz * dz);
                    }
                    //projection of the line on the x axis
                    uy = p2.x - p1.x;
                    break;


                case Util.PlaneType.PlaneSelf:
                    //Not available. ux and uy stay at initial value
                    break;
            }

            // ux is never negative, so the result is the elevation from the plane within [-π/2,
            // π/2]. PlaneSelf and a zero-length line both return 0.
            if (Util.Abs(ux) < 1e-05 &&
                Util.Abs(uy) < 1e-05)
            {
                return 0.0;
            }

            return Util.Atan2(uy, ux);
        }

        /// <summary>
        /// Projects a point onto the line with default tolerance.
        /// </summary>
        public Vector3 Project(Vector3 point)
        {
            return Project(point, 1e-05);
        }

        /// <summary>
        ///	Project a vertex onto the line. This function returns the vertex on the line
        ///	which is end of the normal vector expanded by the input vertex.
        /// </summary>
        /// <returns>Project Vertex</returns>
        public Vector3 Project(Vector3 point, double tolerance)
        {
            if (point == null) throw new BaseArgumentNullException("point");

            // The squared length is compared with the squared tolerance; a degenerate line throws
            // instead of projecting.
            Vector3 d = this.p2 - this.p1;
            double dl2 = d.LengthSquared;

            //return if vector is 0 length
            if (dl2 < tolerance * tolerance)
                throw new InvalidOperationException(
                    "length of line must not be 0");

            d.Normalize();
            // dl2 is reused to hold the signed distance of the projection from p1.
            dl2 = Vector3.DotProduct(d, point - this.p1);
            return this.p1 + dl2 * d;
        }
      
        ///<summary>
        /// Intersection with a plane
        ///</summary>
        public IntersectionResult Intersection(Plane plane)
        {
            return plane.Intersection(this);
        }

        /// <summary>
        /// Intersection with a line
        /// </summary>
        /// <remarks>
        /// For lines that are outside of line bounds.
        /// </remarks>
        public IntersectionResult Intersection(Line3 line)
        {
            //first we need to calc intersection plane and transform both lines
            //see if they intersect in 2D
            Plane intersectionPlane = new Plane(p1, p2, line.p1);
            if (!(Util.NearZero(
                Util.Abs(intersectionPlane.GetDistance(line.p2)))))
            {
                // parallel lines or skew lines are not intersecting!
                return new IntersectionResult();
            }
            
            // Both copies are moved into the plane's local frame so a 2D intersection can be used.
            // The hit is then mapped back with the inverse matrix.
            Brivelin.CyMath.Matrix4 rotMatrix = intersectionPlane.CreateInverseMatrix();
            Line3 lineTransform = (Line3)this.Clone();
            lineTransform.Transform(rotMatrix);
            Line3 lineTransform2 = (Line3)line.Clone();
            lineTransform2.Transform(rotMatrix);

            Line2 l1 = new Line2(lineTransform.p1.x, lineTransform.p1.y,
                lineTransform.p2.x, lineTransform.p2.y);
            Line2 l2 = new Line2(lineTransform2.p1.x, lineTransform2.p1.y,
                lineTransform2.p2.x, lineTransform2.p2.y);

            IntersectionResult iResult = l1.Intersection(l2);
            if (iResult.IsIntersecting)
            {
                Vector3 intersection = new Vector3(iResult.Intersection2);
                intersection.Transform(rotMatrix.Inverse());

                return new IntersectionResult(iResult.IsIntersecting,
                    iResult.LambdaA, iResult.LambdaB, intersection);
            }

            // A non-intersecting 2D result is returned unchanged, without a 3D point.
            return iResult;
        }
        
        /// <summary>
        /// Etermines if passed point lies on line with default tolerance
        /// </summary>
        public bool OnLineSegment(Vector3 point)
        {
            return OnLineSegment(point, 1e-05);
        }

        /// <summary>
        ///  Etermine if passed point lies on line with passed tolerance
        /// </summary>
        public bool OnLineSegment(Vector3 point, double tolerance)
        {
            double tol = Util.Abs(tolerance);
            if (Util.Abs(this.GetDistanceTo(point)) < tol)
            {
                // The perpendicular test uses the XY-only GetDistanceTo, so points off the line in
                // z can still pass. The range check then accepts u within tolerance of [0,1].
                double u = this.SegmentParameter(point, tol);
                return -tolerance < u && u < 1.0 + tolerance;
            }
            return false;
        }
        
        ///<summary>
        /// Gets the segment parameter of the point along the axis with the
        /// largest line extent
        ///</summary>
        public double SegmentParameter(Vector3 point)
        {
            return SegmentParameter(point, 1e-05);
        }

        /// <summary>
        /// Gets the segment parameter of the point along the axis with the
        /// largest line extent
        /// </summary>
        public double SegmentParameter(Vector3 point, double tolerance)
        {
            // The differences run from p2 to p1, so the parameter returned is 0 at p2 and 1 at p1.
            // This is the reverse of the out-parameter overload of OnLineSegment, which measures
            // from p1.
            double dx_xy = p1.x - p2.x;
            double dy_xy = p1.y - p2.y;
            double dz_xy = p1.z - p2.z;

            // Divide along the axis with the largest extent so that a near-zero component is never
            // the divisor. Example: p1=(0,0,0), p2=(0,10,1): the y extent wins and point y=5 gives
            // (5-10)/(-10)=0.5.
            int swap_xy = 1;
            double d = Util.Abs(dx_xy);
            if (d < Util.Abs(dy_xy))
            {
                swap_xy = 2;
                d = Util.Abs(dy_xy);
            }
            if (d < Util.Abs(dz_xy))
            {
                swap_xy = 3;
                d = Util.Abs(dz_xy);
            }
            // A segment shorter than tolerance on every axis yields 0 rather than dividing by a
            // tiny extent.
            if (d < tolerance) return 0.0;

            if (swap_xy == 1)
                return (point.x - p2.x) / dx_xy;
            if (swap_xy == 2)
                return (point.y - p2.y) / dy_xy;
            if (swap_xy == 3)
                return (point.z - p2.z) / dz_xy;

            return 0;
        }

        /// <summary>
        /// Determines if passed point is on line and gets the parameter point
        /// value
        /// </summary>
        public bool OnLineSegment(Vector3 point, double tolerance, out double u)
        {
            double distance;
            Vector3 intersection = new Vector3();
            return this.OnLineSegment(point, intersection, tolerance, out distance, out u);
        }
        
        ///<summary>
        /// Determines if the passed point, lies on the line segment, returning
        /// distance plus intersection plus U param
        ///</summary>
        public bool OnLineSegment(Vector3 point, Vector3 intersection, double tolerance, 
                out double distance, out double u)
        {
            distance = 0.0;

            double l = this.Length;
            // Here u is the projection fraction measured from p1: 0 at p1 and 1 at p2. Example:
            // p1=(0,0,0), p2=(4,0,0), point (1,2,0): u=4/16=0.25.
            u = ((point.x - this.p1.x) * (p2.x - p1.x) +
                 (point.y - this.p1.y) * (p2.y - p1.y) +
                 (point.z - this.p1.z) * (p2.z - p1.z)) / (l * l);

            // When u is out of range, intersection is left untouched and distance stays 0.
            if (u < -tolerance || u > 1.0 + tolerance) return false;
            intersection.x = p1.x + u * (p2.x - p1.x);
            intersection.y = p1.y + u * (p2.y - p1.y);
            intersection.z = p1.z + u * (p2.z - p1.z);
            distance = Vector3.Subtract(intersection, point).Length;
            return true;
        }
 
        ///<summary>
        /// Checks if passed line is nearly equal as this
        ///</summary>
        public bool NearEqual(Line3 line)
        {
            return NearEqual(line, false);
        }
        
        ///<summary>
        ///  Checks if passed line is nearly equal as this and ignores
        /// direction if line is not symmetric
        ///</summary>
        public bool NearEqual(Line3 line, bool ignoreDirection)
        {
            if (ignoreDirection == true)
            {
                // With ignoreDirection, a reversed line (p1↔p2) also matches. Each point is
                // compared with a fixed tolerance of 1e-05.
                if (!(this.p1.NearEqual(line.p1, 1e-05) &&
                    this.p2.NearEqual(line.p2, 1e-05)))
                {
                    if (this.p1.NearEqual(line.p2, 1e-05))
                        return this.p2.NearEqual(line.p1,
                            1e-05);
                    else
                        return false;
                }
                return true;
            }
            else
            {
                if (this.p1.NearEqual(line.p1, 1e-05))
                    return this.p2.NearEqual(line.p2, 1e-05);
                else
                    return false;
            }
        }

        /// <summary>
        /// Checks to determine if one line is parallel to another
        /// </summary>
        public bool IsParallelTo(Line3 line)
        {
            // This is the XY cross product of the two directions; z is ignored. Because it is not
            // normalized, the 1e-08 threshold scales with both lengths. Example: (0,0)-(10,0) and
            // (0,0)-(10,0.001) give 0.01, so they are not parallel.
            if ((Util.Abs((line.p2.y - line.p1.y) * (this.p2.x - this.p1.x) -
                (line.p2.x - line.p1.x) * (this.p2.y - this.p1.y))) <
                1e-08)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        #endregion

        /// <summary>
        /// Returns a string formatted listing of values
        /// </summary>
        public override string ToString()
        {
            StringBuilder sb = new StringBuilder("Line3:");
            sb.Append(Environment.NewLine);
            sb.Append(p1.ToString());
            sb.Append(Environment.NewLine);
            sb.Append(p2.ToString());
            sb.Append(Environment.NewLine);

            return sb.ToString();
        }
    }
}
