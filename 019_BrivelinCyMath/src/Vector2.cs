using System;
using System.Collections;
using System.Drawing;
using System.Runtime.Serialization;

namespace Brivelin.CyMath
{
    /// <summary>
    /// A point or direction in the plane. Like Vector3 it is a class with public mutable fields, so
    /// the shared instances below must not be changed in place.
    /// </summary>
    [Serializable]
    public class Vector2 : ICloneable, IComparable, IComparer, ISerializable
    {
        #region Member Variables

        public static readonly Vector2 zeroVector = new Vector2(0.0, 0.0);
        public static readonly Vector2 unitX = new Vector2(1.0, 0.0);
        public static readonly Vector2 unitY = new Vector2(0.0, 1.0);

        public double x, y;

        private object tag;

        #endregion

        #region Constructors

        public Vector2()
        {
        }

        public Vector2(double x, double y)
        {
            this.x = x;
            this.y = y;
        }

        public Vector2(double x, double y, object tag)
            : this(x, y)
        {
            this.tag = tag;
        }

        public Vector2(Vector2 vSrc)
        {
            x = vSrc.x;
            y = vSrc.y;
            tag = vSrc.tag;
        }

        /// <summary>
        /// Drops z; the tag is carried over.
        /// </summary>
        public Vector2(Vector3 vSrc)
        {
            x = vSrc.x;
            y = vSrc.y;
            tag = vSrc.Tag;
        }

        /// <summary>
        /// Projects along the given axis onto the other two, as Poly3 does: X gives (y, z),
        /// Y gives (x, z), Z gives (x, y).
        /// </summary>
        public Vector2(Vector3 vSrc, Util.AxisType axis)
        {
            switch (axis)
            {
                case Util.AxisType.XAxis: x = vSrc.y; y = vSrc.z; break;
                case Util.AxisType.YAxis: x = vSrc.x; y = vSrc.z; break;
                default: x = vSrc.x; y = vSrc.y; break;
            }
            tag = vSrc.Tag;
        }

        public Vector2(PointF p)
            : this(p.X, p.Y) { }

        protected Vector2(SerializationInfo info, StreamingContext context)
        {
            x = info.GetDouble("x");
            y = info.GetDouble("y");
        }

        #endregion

        #region Properties

        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }

        public double Length
        {
            get { return Math.Sqrt(x * x + y * y); }
            set
            {
                // As Vector3.Length: a near-matching length leaves the vector as it is, a zero
                // vector cannot be scaled, a negative value reverses the direction.
                double lengthSqr = this.LengthSquared;
                if (value >= 0.0 && Math.Abs(lengthSqr - value * value) < 1.0000000000000002e-10)
                    return;
                if (lengthSqr <= 1.0000000000000002e-10)
                    throw new System.InvalidOperationException("Cannot change the length of a zero-length vector.");
                double scale = value / Math.Sqrt(lengthSqr);
                x *= scale;
                y *= scale;
            }
        }

        /// <summary>
        /// x at index 0, y at index 1, as the Vector3 indexer.
        /// </summary>
        public double this[int index]
        {
            get
            {
                switch (index)
                {
                    case 0: return x;
                    case 1: return y;
                    default: throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, "The index must be 0 or 1.");
                }
            }
            set
            {
                switch (index)
                {
                    case 0: x = value; break;
                    case 1: y = value; break;
                    default: throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, "The index must be 0 or 1.");
                }
            }
        }

        public double LengthSquared
        {
            get { return x * x + y * y; }
        }

        /// <summary>
        /// Direction angle in radians against the x axis, -π..π.
        /// </summary>
        public double Angle
        {
            get { return Math.Atan2(y, x); }
        }

        /// <summary>
        /// The unit vector in the direction of the angle in radians against the x axis (the
        /// inverse of Angle).
        /// </summary>
        public static Vector2 Vector2FromAngle(double angle)
        {
            return new Vector2(Math.Cos(angle), Math.Sin(angle));
        }

        #endregion

        #region ICloneable, IComparable, ISerializable

        public virtual object Clone()
        {
            return new Vector2(this);
        }

        /// <summary>
        /// Exact lexicographic order, x before y.
        /// </summary>
        public int CompareTo(object obj)
        {
            Vector2 val = (Vector2)obj;
            if (x < val.x) return -1;
            if (x > val.x) return 1;
            if (y < val.y) return -1;
            if (y > val.y) return 1;
            return 0;
        }

        /// <summary>
        /// Vectors within 1e-05 on both axes compare as equal, otherwise as CompareTo (as Vector3 does).
        /// </summary>
        public int Compare(object a, object b)
        {
            if (((Vector2)a).NearEqual((Vector2)b))
                return 0;
            return ((Vector2)a).CompareTo(b);
        }

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("x", x);
            info.AddValue("y", y);
        }

        #endregion

        #region Copy

        public void CopyValuesFrom(Vector2 source)
        {
            x = source.x;
            y = source.y;
        }

        public void CopyValuesTo(Vector2 destination)
        {
            destination.x = x;
            destination.y = y;
        }

        public void SetValues(double x, double y)
        {
            this.x = x;
            this.y = y;
        }

        public void Set(double x, double y)
        {
            SetValues(x, y);
        }

        #endregion

        #region Calculation

        public double DotProduct(Vector2 v)
        {
            return x * v.x + y * v.y;
        }

        /// <summary>
        /// z of the 3D cross product: positive when v lies counter-clockwise of this.
        /// </summary>
        public double CrossProduct(Vector2 v)
        {
            return x * v.y - y * v.x;
        }

        /// <summary>
        /// Makes the vector unit length and returns its former length; vectors shorter than
        /// double.Epsilon stay as they are.
        /// </summary>
        public double Normalize()
        {
            double length = Length;
            if (length > double.Epsilon)
            {
                x /= length;
                y /= length;
            }
            return length;
        }

        public Vector2 Normalized()
        {
            Vector2 result = new Vector2(this);
            result.Normalize();
            return result;
        }

        public static Vector2 Normalize(Vector2 v)
        {
            return v.Normalized();
        }

        public double GetDistanceTo(Vector2 v)
        {
            double dx = v.x - x, dy = v.y - y;
            return Math.Sqrt(dx * dx + dy * dy);
        }

        public static double GetDistanceTo(Vector2 a, Vector2 b)
        {
            return a.GetDistanceTo(b);
        }

        /// <summary>
        /// Angle in radians from this direction to v, 0..π.
        /// </summary>
        public double GetAngleTo(Vector2 v)
        {
            double l = Length * v.Length;
            if (l < double.Epsilon)
                return 0.0;
            double c = DotProduct(v) / l;
            return Math.Acos(Math.Max(-1.0, Math.Min(1.0, c)));
        }

        public Vector2 MidPoint(Vector2 v)
        {
            return new Vector2((x + v.x) * 0.5, (y + v.y) * 0.5);
        }

        public static Vector2 MidPoint(Vector2 a, Vector2 b)
        {
            return a.MidPoint(b);
        }

        public void Add(Vector2 v)
        {
            x += v.x;
            y += v.y;
        }

        public Vector2 Added(Vector2 v)
        {
            return new Vector2(x + v.x, y + v.y);
        }

        public Vector2 Subtracted(Vector2 v)
        {
            return new Vector2(x - v.x, y - v.y);
        }

        /// <summary>
        /// Unit direction from v to this point.
        /// </summary>
        public Vector2 SubtractNormalized(Vector2 v)
        {
            return Subtracted(v).Normalized();
        }

        public void Multiply(double s)
        {
            x *= s;
            y *= s;
        }

        /// <summary>
        /// Moves this point by distance along direction (which need not be unit length).
        /// </summary>
        public void AddToPoint(double distance, Vector2 direction)
        {
            Vector2 d = direction.Normalized();
            x += d.x * distance;
            y += d.y * distance;
        }

        public Vector2 AddedToPoint(double distance, Vector2 direction)
        {
            Vector2 result = new Vector2(this);
            result.AddToPoint(distance, direction);
            return result;
        }

        /// <summary>
        /// Turns the vector a quarter turn counter-clockwise (to the left).
        /// </summary>
        public void Perpendicular()
        {
            double t = x;
            x = -y;
            y = t;
        }

        public Vector2 Perpendiculared()
        {
            return new Vector2(-y, x);
        }

        /// <summary>
        /// Turns the vector a quarter turn clockwise (to the right).
        /// </summary>
        public void PerpendicularRight()
        {
            double t = x;
            x = y;
            y = -t;
        }

        public Vector2 PerpendicularedRight()
        {
            return new Vector2(y, -x);
        }

        public void Invert()
        {
            x = -x;
            y = -y;
        }

        public Vector2 Inverted()
        {
            return new Vector2(-x, -y);
        }

        public void Translate(double dx, double dy)
        {
            x += dx;
            y += dy;
        }

        public void Translate(Vector2 translation)
        {
            Translate(translation.x, translation.y);
        }

        public Vector2 Translated(Vector2 translation)
        {
            return new Vector2(x + translation.x, y + translation.y);
        }

        public void Scale(double sx, double sy)
        {
            x *= sx;
            y *= sy;
        }

        public void Scale(Vector2 v)
        {
            Scale(v.x, v.y);
        }

        /// <summary>
        /// Rotates counter-clockwise about the origin by angle (radians).
        /// </summary>
        public void Rotate(double angle)
        {
            Rotate(Math.Sin(angle), Math.Cos(angle));
        }

        public void Rotate(double sinAngle, double cosAngle)
        {
            double nx = x * cosAngle - y * sinAngle;
            double ny = x * sinAngle + y * cosAngle;
            x = nx;
            y = ny;
        }

        public void Rotate(Vector2 center, double angle)
        {
            Rotate(center, Math.Sin(angle), Math.Cos(angle));
        }

        public void Rotate(Vector2 center, double sinAngle, double cosAngle)
        {
            x -= center.x;
            y -= center.y;
            Rotate(sinAngle, cosAngle);
            x += center.x;
            y += center.y;
        }

        public Vector2 Rotated(Vector2 center, double angle)
        {
            Vector2 result = new Vector2(this);
            result.Rotate(center, angle);
            return result;
        }

        /// <summary>
        /// Transforms the point as (x, y, 0) by the row-vector matrix and drops z.
        /// </summary>
        public void Transform(Matrix4 mat)
        {
            Vector3 v = new Vector3(x, y, 0.0);
            v.Transform(mat);
            x = v.x;
            y = v.y;
        }

        public Vector2 Transformed(Matrix4 mat)
        {
            Vector2 result = new Vector2(this);
            result.Transform(mat);
            return result;
        }

        public void Transform(Matrix34 mat)
        {
            Vector3 v = mat.MultPoint(x, y, 0.0);
            x = v.x;
            y = v.y;
        }

        public Vector2 Transformed(Matrix34 mat)
        {
            Vector2 result = new Vector2(this);
            result.Transform(mat);
            return result;
        }

        #endregion

        #region Comparison

        public bool NearEqual(Vector2 vector)
        {
            return NearEqual(vector, 0.00001);
        }

        public bool NearEqual(Vector2 vector, double tolerance)
        {
            return Util.NearEqual(x, vector.x, tolerance)
                && Util.NearEqual(y, vector.y, tolerance);
        }

        public static bool NearEqual(Vector2 a, Vector2 b)
        {
            return a.NearEqual(b);
        }

        public static bool NearEqual(Vector2 a, Vector2 b, double tolerance)
        {
            return a.NearEqual(b, tolerance);
        }

        /// <summary>
        /// True if the points are closer than tolerance.
        /// </summary>
        public static bool TestDistanceLower(Vector2 a, Vector2 b, double tolerance)
        {
            return a.GetDistanceTo(b) < tolerance;
        }

        public override bool Equals(object obj)
        {
            Vector2 val = obj as Vector2;
            return val != null && x == val.x && y == val.y;
        }

        public override int GetHashCode()
        {
            return x.GetHashCode() ^ y.GetHashCode();
        }

        public override string ToString()
        {
            return string.Format("({0}, {1})", x, y);
        }

        #endregion

        #region Position to lines

        /// <summary>
        /// True if this point lies left of the directed line a→b (counter-clockwise side).
        /// </summary>
        public bool OnLeftSide(Vector2 a, Vector2 b)
        {
            return (b.x - a.x) * (y - a.y) - (b.y - a.y) * (x - a.x) > 0.0;
        }

        /// <summary>
        /// The side of the directed line a→b this point lies on; within 1e-5 of the line is Collinear.
        /// </summary>
        public Util.VectorSide GetLocation(Vector2 a, Vector2 b)
        {
            double cross = (b.x - a.x) * (y - a.y) - (b.y - a.y) * (x - a.x);
            double length = GetDistanceTo(a, b);
            if (Math.Abs(cross) <= 1e-5 * length)
                return Util.VectorSide.Collinear;
            if (cross > 0.0)
                return Util.VectorSide.LeftSide;
            if (cross < 0.0)
                return Util.VectorSide.RightSide;
            return Util.VectorSide.Collinear;
        }

        public bool OnLineSegment(Vector2 a, Vector2 b)
        {
            return OnLineSegment(a, b, true);
        }

        /// <summary>
        /// True if this point lies on the segment a–b within 1e-5; includeEnds decides whether
        /// the end points count.
        /// </summary>
        public bool OnLineSegment(Vector2 a, Vector2 b, bool includeEnds)
        {
            if (NearEqual(a) || NearEqual(b))
                return includeEnds;
            return IsPointOnLine(this, a, b, 0.00001);
        }

        /// <summary>
        /// True if this point lies on the segment a–b (end points included) within the tolerance.
        /// </summary>
        public bool OnLineSegment(Vector2 a, Vector2 b, double tolerance)
        {
            return OnLineSegment(a, b, true, tolerance);
        }

        /// <summary>
        /// As OnLineSegment(a, b, includeEnds), within the given tolerance.
        /// </summary>
        public bool OnLineSegment(Vector2 a, Vector2 b, bool includeEnds, double tolerance)
        {
            if (NearEqual(a, tolerance) || NearEqual(b, tolerance))
                return includeEnds;
            return IsPointOnLine(this, a, b, tolerance);
        }

        /// <summary>
        /// True if p lies within tol of the segment p1–p2.
        /// </summary>
        public static bool IsPointOnLine(Vector2 p, Vector2 p1, Vector2 p2, double tol)
        {
            double lambda = CalcLambdaPlumb(p, p1, p2);
            double len = p1.GetDistanceTo(p2);
            if (len < double.Epsilon)
                return p.GetDistanceTo(p1) <= tol;
            if (lambda * len < -tol || (lambda - 1.0) * len > tol)
                return false;
            return Math.Abs(DistancePointLine(p, p1, p2)) <= tol;
        }

        /// <summary>
        /// Parameter of the foot of the perpendicular from p on the line p1→p2 (0 at p1, 1 at p2).
        /// </summary>
        public static double CalcLambdaPlumb(Vector2 p, Vector2 p1, Vector2 p2)
        {
            double dx = p2.x - p1.x, dy = p2.y - p1.y;
            double l2 = dx * dx + dy * dy;
            if (l2 < double.Epsilon)
                return 0.0;
            return ((p.x - p1.x) * dx + (p.y - p1.y) * dy) / l2;
        }

        /// <summary>
        /// Foot of the perpendicular from p on the line p1→p2; parameter receives its lambda.
        /// </summary>
        public static Vector2 SounderPoint(Vector2 p, Vector2 p1, Vector2 p2, ref double parameter)
        {
            parameter = CalcLambdaPlumb(p, p1, p2);
            return new Vector2(p1.x + parameter * (p2.x - p1.x), p1.y + parameter * (p2.y - p1.y));
        }

        /// <summary>
        /// Signed distance of p from the infinite line p1→p2, positive on the left side.
        /// </summary>
        public static double DistancePointLine(Vector2 p, Vector2 p1, Vector2 p2)
        {
            double len = p1.GetDistanceTo(p2);
            if (len < double.Epsilon)
                return p.GetDistanceTo(p1);
            return ((p2.x - p1.x) * (p.y - p1.y) - (p2.y - p1.y) * (p.x - p1.x)) / len;
        }

        /// <summary>
        /// True if p and q lie on the same side of the line a–b (a point on the line counts for
        /// both sides).
        /// </summary>
        public static bool OnSameSide(Vector2 p, Vector2 q, Vector2 a, Vector2 b)
        {
            double cp1 = (b.x - a.x) * (p.y - a.y) - (b.y - a.y) * (p.x - a.x);
            double cp2 = (b.x - a.x) * (q.y - a.y) - (b.y - a.y) * (q.x - a.x);
            return cp1 * cp2 >= 0.0;
        }

        /// <summary>
        /// Angle in radians at p1 (the vertex, as the callers pass it) from the ray p1→p2 to the
        /// ray p1→p3, counter-clockwise positive, in -π..π.
        /// </summary>
        public static double AngleBetweenThreePoints(Vector2 p1, Vector2 p2, Vector2 p3)
        {
            double ax = p2.x - p1.x, ay = p2.y - p1.y;
            double bx = p3.x - p1.x, by = p3.y - p1.y;
            return Math.Atan2(ax * by - ay * bx, ax * bx + ay * by);
        }

        /// <summary>
        /// Intersection of the infinite lines start1→end1 and start2→end2; null if parallel.
        /// </summary>
        public static Vector2 InterSectionTwoRays(Vector2 start1, Vector2 end1, Vector2 start2, Vector2 end2)
        {
            double d1x = end1.x - start1.x, d1y = end1.y - start1.y;
            double d2x = end2.x - start2.x, d2y = end2.y - start2.y;
            double denom = d1x * d2y - d1y * d2x;
            if (Math.Abs(denom) < 1e-12)
                return null;
            double t = ((start2.x - start1.x) * d2y - (start2.y - start1.y) * d2x) / denom;
            return new Vector2(start1.x + t * d1x, start1.y + t * d1y);
        }

        /// <summary>
        /// True if the segments p1–p2 and a–b lie on one line (within distTol) and share a piece
        /// longer than overlapTol.
        /// </summary>
        public static bool OverlapingTwoLines(Vector2 p1, Vector2 p2, Vector2 a, Vector2 b, double distTol, double overlapTol)
        {
            if (Math.Abs(DistancePointLine(a, p1, p2)) > distTol || Math.Abs(DistancePointLine(b, p1, p2)) > distTol)
                return false;
            double len = p1.GetDistanceTo(p2);
            if (len < double.Epsilon)
                return false;
            double la = CalcLambdaPlumb(a, p1, p2) * len;
            double lb = CalcLambdaPlumb(b, p1, p2) * len;
            double lo = Math.Max(0.0, Math.Min(la, lb));
            double hi = Math.Min(len, Math.Max(la, lb));
            return hi - lo > overlapTol;
        }

        #endregion

        #region Operators

        public static bool operator ==(Vector2 vl, Vector2 vr)
        {
            if (ReferenceEquals(vl, vr))
                return true;
            if ((object)vl == null || (object)vr == null)
                return false;
            return vl.x == vr.x && vl.y == vr.y;
        }

        public static bool operator !=(Vector2 vl, Vector2 vr)
        {
            return !(vl == vr);
        }

        /// <summary>
        /// The order of CompareTo (x before y), so a sorted list can be binary searched.
        /// </summary>
        public static bool operator <(Vector2 vl, Vector2 vr)
        {
            return vl.CompareTo(vr) < 0;
        }

        public static bool operator >(Vector2 vl, Vector2 vr)
        {
            return vl.CompareTo(vr) > 0;
        }

        public static Vector2 operator -(Vector2 v)
        {
            return new Vector2(-v.x, -v.y);
        }

        public static Vector2 operator +(Vector2 vl, Vector2 vr)
        {
            return new Vector2(vl.x + vr.x, vl.y + vr.y);
        }

        public static Vector2 operator -(Vector2 vl, Vector2 vr)
        {
            return new Vector2(vl.x - vr.x, vl.y - vr.y);
        }

        public static Vector2 operator *(Vector2 vl, double s)
        {
            return new Vector2(vl.x * s, vl.y * s);
        }

        public static Vector2 operator *(double s, Vector2 vr)
        {
            return new Vector2(vr.x * s, vr.y * s);
        }

        public static Vector2 operator /(Vector2 vl, double s)
        {
            return new Vector2(vl.x / s, vl.y / s);
        }

        #endregion
    }
}
