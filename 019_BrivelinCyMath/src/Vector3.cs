/*
 * A mutable 3D double-precision vector used both as a point and as a direction, with a free-form
 * Tag object carried alongside the coordinates. Arithmetic comes in three forms: static methods
 * that allocate a result, static overloads that write into a caller-supplied result, and instance
 * methods that mutate this vector, whose past-tense twins (Normalized, Clamped, RotatedZ and so
 * on) copy first and then call the mutating version. Matrix work funnels through Transform, which
 * the Rotate methods reach via Matrix4.Rotation. The later static helpers build line and plane
 * geometry (foot of perpendicular, line–plane intersection, segment tests) from DotProduct,
 * CrossProduct and PlumbPoint, each with its own small tolerance. Serialization and the config
 * string form store x, y and z but not the tag.
 */
using System;
using System.Collections;
using System.Globalization;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo3D;
using System.Runtime.Serialization;

namespace Brivelin.CyMath
{
    [Serializable]
    public class Vector3 : IGeo3D, ITransformable, ICloneable, IComparable, IComparer, System.Collections.Generic.IComparer<Vector3>, ISerializable, ICyConfigValueProvider
    {
        #region Member Variables

        /// <summary>
        /// Shared instances; Perpendicular and RandomDeviant compare or cross against these rather
        /// than building new vectors.
        /// </summary>
        public static readonly Vector3 zeroVector = new Vector3(0f, 0f, 0f);
        public static readonly Vector3 unitX = new Vector3(1f, 0f, 0f);
        public static readonly Vector3 unitY = new Vector3(0f, 1f, 0f);
        public static readonly Vector3 unitZ = new Vector3(0f, 0f, 1f);
        public static readonly Vector3 negativeUnitX = new Vector3(-1f, 0, 0);
        public static readonly Vector3 negativeUnitY = new Vector3(0, -1f, 0);
        public static readonly Vector3 negativeUnitZ = new Vector3(0, 0, -1f);
        public static readonly Vector3 unitVector = new Vector3(1f, 1f, 1f);

        /// <summary>
        /// Public, directly writable fields; every method reads and writes them in place, with no
        /// validation or change notification.
        /// </summary>
        public double x, y, z;

        /// <summary>
        /// Copied by the Vector2 and Vector3 copy constructors and so by Clone, but not by
        /// CopyValuesTo, serialization or any arithmetic result, all of which leave it null.
        /// </summary>
        private object tag;

        #endregion

        #region Constructors

        public Vector3()
        {
            // Assigning a float literal widens it to double, so all three components start at
            // exactly zero.
            x = y = z = 0.0f;
            tag = null;
        }

        public Vector3(double x, double y, double z)
        {
            this.x = x;
            this.y = y;
            this.z = z;
            tag = null;
        }

        public Vector3(double x, double y, double z, object tag)
            : this(x, y, z)
        {
            this.tag = tag;
        }

        public Vector3(Vector2 vSrc)
            : this(vSrc, 0.0) { }

        /// <summary>
        /// Lifts a 2D point into 3D at the given height and keeps its Tag; a null source throws
        /// before any field is touched.
        /// </summary>
        public Vector3(Vector2 vSrc, double defaultZ)
        {
            if (vSrc == null)
            {
                throw new BaseArgumentNullException("vSrc", "構築元が Null です");
            }

            this.x = vSrc.x;
            this.y = vSrc.y;
            this.z = defaultZ;
            this.tag = vSrc.Tag;
        }

        public Vector3(Vector3 vSrc)
        {
            if (vSrc == null)
            {
                throw new BaseArgumentNullException("vSrc", "構築元が Null です");
            }

            x = vSrc.x;
            y = vSrc.y;
            z = vSrc.z;
            tag = vSrc.tag;
        }

        /// <summary>
        /// Deserialization constructor paired with GetObjectData; the tag is not stored there, so a
        /// deserialized vector always has a null tag.
        /// </summary>
        protected Vector3(SerializationInfo info, StreamingContext context)
        {
            x = (double)info.GetValue("x", typeof(System.Double));
            y = (double)info.GetValue("y", typeof(System.Double));
            z = (double)info.GetValue("z", typeof(System.Double));
        }
        #endregion

        #region ICloneable メンバ

        /// <summary>
        /// Goes through the copy constructor, so the clone shares the same Tag reference but has
        /// its own coordinates.
        /// </summary>
        public virtual object Clone()
        {
            return new Vector3(this);
        }

        #endregion

        #region IComparable メンバ

        /// <summary>
        /// Orders lexicographically: x decides first, y only breaks an x tie, and z only breaks an
        /// x and y tie, e.g. (1,9,9) sorts before (2,0,0). Any argument that is not a Vector3, null
        /// included, throws.
        /// </summary>
        public int CompareTo(object obj)
        {
            if (obj is Vector3)
            {
                Vector3 val = (Vector3)obj;

                if (x < val.x)
                    return -1;
                if (x > val.x)
                    return 1;
                if (y < val.y)
                    return -1;
                if (y > val.y)
                    return 1;
                if (z < val.z)
                    return -1;
                if (z > val.z)
                    return 1;
                return 0;
            }

            throw new BaseArgumentException("比較対象がVector3ではありません");
        }

        #endregion

        #region IComparer メンバ

        /// <summary>
        /// Treats vectors within the default NearEqual tolerance of 1e-05 per component as equal,
        /// and otherwise falls back to the exact lexicographic CompareTo. The first argument is
        /// checked to be a Vector3; the second is cast directly, so a non-Vector3 second argument
        /// fails at the cast.
        /// </summary>
        public int Compare(object a, object b)
        {
            Vector3 first = a as Vector3;
            if (null == (a as Vector3))
            {
                throw new BaseArgumentException("比較対象がVector3ではありません");
            }

            if (first.NearEqual((Vector3)b))
            {
                return 0;
            }
            else
            {
                return ((Vector3)a).CompareTo(b);
            }
        }

        /// <summary>
        /// Generic comparer entry point; it routes to the tolerant non-generic Compare, so sorting
        /// with this comparer uses the same near-equality rule.
        /// </summary>
        int System.Collections.Generic.IComparer<Vector3>.Compare(Vector3 a, Vector3 b)
        {
            return Compare(a, b);
        }

        #endregion

        #region ISerializable メンバ

        /// <summary>
        /// Field names written here must match the keys read back by the protected deserialization
        /// constructor.
        /// </summary>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("x", x, typeof(System.Double));
            info.AddValue("y", y, typeof(System.Double));
            info.AddValue("z", z, typeof(System.Double));
        }

        #endregion

        #region ICyConfigValueProvider Members

        public void InitializeWithString(string valueString)
        {
            string[] tokens = valueString.Split(',');
            double[] numbers = new double[tokens.Length];

            for (int i = 0; i < tokens.Length; ++i)
            {
                numbers[i] = Convert.ToDouble(tokens[i], CultureInfo.InvariantCulture);
            }

            if (numbers.Length == 3)
            {
                x = numbers[0];
                y = numbers[1];
                z = numbers[2];
            }
        }

        public string ValuesToString()
        {
            // Formatting uses the invariant culture, matching the parsing in
            // InitializeWithString, so the round trip does not depend on the current culture.
            return string.Format(CultureInfo.InvariantCulture, "{0},{1},{2}", x, y, z);
        }
        #endregion

        #region Calculation Function

        /// <summary>
        /// Adds the translation in place; this is the ITransformable form, and Translate(tx, ty,
        /// tz) is the same with loose numbers.
        /// </summary>
        public void Translate(Vector3 translation)
        {
            x += translation.x;
            y += translation.y;
            z += translation.z;
        }

        /// <summary>
        /// Builds a rotation matrix about the line through center along axis and applies it with
        /// Transform, so the result also goes through Transform's division by w.
        /// </summary>
        public void Rotate(Vector3 center, Vector3 axis, double angle)
        {
            Matrix4 rotate = Matrix4.Rotation(center, axis, angle);
            Transform(rotate);
        }
        /// <summary>
        /// バウンディングボックスを取得
        /// </summary>
        /// <returns>バウンディングボックス</returns>
        public BBox3 GetBBox()
        {
            // Every argument is this point's own coordinate, so the box has zero extent and sits
            // on the point.
            return new BBox3(x, y, z, x, y, z);
        }

        public static Vector3 Add(Vector3 vl, Vector3 vr)
        {
            return new Vector3(vl.x + vr.x, vl.y + vr.y, vl.z + vr.z);
        }
        public static Vector3 Add(Vector3 vl, double s)
        {
            return new Vector3(vl.x + s, vl.y + s, vl.z + s);
        }
        /// <summary>
        /// Result-parameter overloads write into an existing vector and allocate nothing. Each
        /// component is read before that same component is written, so res may be the same object
        /// as vl or vr, e.g. Add(v, w, v) adds w to v in place.
        /// </summary>
        public static void Add(Vector3 vl, Vector3 vr, Vector3 res)
        {
            res.x = vl.x + vr.x;
            res.y = vl.y + vr.y;
            res.z = vl.z + vr.z;
        }
        public static void Add(Vector3 vl, double s, Vector3 res)
        {
            res.x = vl.x + s;
            res.y = vl.y + s;
            res.z = vl.z + s;
        }
        public static Vector3 Subtract(Vector3 vl, Vector3 vr)
        {
            return new Vector3(vl.x - vr.x, vl.y - vr.y, vl.z - vr.z);
        }
        public static Vector3 Subtract(Vector3 vl, double s)
        {
            return new Vector3(vl.x - s, vl.y - s, vl.z - s);
        }
        /// <summary>
        /// Scalar on the left subtracts each component from it: Subtract(10, (1,2,3)) gives
        /// (9,8,7).
        /// </summary>
        public static Vector3 Subtract(double s, Vector3 vr)
        {
            return new Vector3(s - vr.x, s - vr.y, s - vr.z);
        }
        public static void Subtract(Vector3 vl, Vector3 vr, Vector3 res)
        {
            res.x = vl.x - vr.x;
            res.y = vl.y - vr.y;
            res.z = vl.z - vr.z;
        }
        public static void Subtract(Vector3 vl, double s, Vector3 res)
        {
            res.x = vl.x - s;
            res.y = vl.y - s;
            res.z = vl.z - s;
        }
        public static void Subtract(double s, Vector3 vr, Vector3 res)
        {
            res.x = s - vr.x;
            res.y = s - vr.y;
            res.z = s - vr.z;
        }
        public static Vector3 Multiply(Vector3 vl, double s)
        {
            return new Vector3(vl.x * s, vl.y * s, vl.z * s);
        }
        public static void Multiply(Vector3 vl, double s, Vector3 res)
        {
            res.x = vl.x * s;
            res.y = vl.y * s;
            res.z = vl.z * s;
        }
        /// <summary>
        /// Component-wise division with doubles; a zero divisor component yields an infinity or NaN
        /// in that component instead of throwing.
        /// </summary>
        public static Vector3 Divide(Vector3 vl, Vector3 vr)
        {
            return new Vector3(vl.x / vr.x, vl.y / vr.y, vl.z / vr.z);
        }
        public static Vector3 Divide(Vector3 vl, double s)
        {
            return new Vector3(vl.x / s, vl.y / s, vl.z / s);
        }
        public static Vector3 Divide(double s, Vector3 vr)
        {
            return new Vector3(s / vr.x, s / vr.y, s / vr.z);
        }
        public static void Divide(Vector3 vl, Vector3 vr, Vector3 res)
        {
            res.x = vl.x / vr.x;
            res.y = vl.y / vr.y;
            res.z = vl.z / vr.z;
        }
        public static void Divide(Vector3 vl, double s, Vector3 res)
        {
            res.x = vl.x / s;
            res.y = vl.y / s;
            res.z = vl.z / s;
        }
        public static void Divide(double s, Vector3 vr, Vector3 res)
        {
            res.x = s / vr.x;
            res.y = s / vr.y;
            res.z = s / vr.z;
        }
        public static double DotProduct(Vector3 vl, Vector3 vr)
        {
            // Starts from zero and adds the three products, e.g. (1,2,3)·(4,5,6) = 4 + 10 + 18 =
            // 32.
            double result = 0.0f;

            result += vl.x * vr.x;
            result += vl.y * vr.y;
            result += vl.z * vr.z;

            return result;
        }
        /// <summary>
        /// Right-handed cross product: unitX × unitY = unitZ, and swapping the operands flips the
        /// sign.
        /// </summary>
        public static Vector3 CrossProduct(Vector3 vl, Vector3 vr)
        {
            Vector3 result = new Vector3();

            result.x = vl.y * vr.z - vl.z * vr.y;
            result.y = vl.z * vr.x - vl.x * vr.z;
            result.z = vl.x * vr.y - vl.y * vr.x;

            return result;
        }
        /// <summary>
        /// a · (b × c), the signed volume of the parallelepiped spanned by the three vectors; e.g.
        /// unitX, unitY, unitZ give 1, and swapping b and c gives -1.
        /// </summary>
        public static double ScalarTripleProduct(Vector3 a, Vector3 b, Vector3 c)
        {
            return DotProduct(a, CrossProduct(b, c));
        }
        public static Vector3 Negate(Vector3 v)
        {
            return new Vector3(-v.x, -v.y, -v.z);
        }
        /// <summary>
        /// 3点が同一線上にあるかどうか
        /// </summary>
        /// <param name="p1"></param>
        /// <param name="p2"></param>
        /// <param name="p3"></param>
        /// <returns></returns>
        public static bool Collinear(Vector3 p1, Vector3 p2, Vector3 p3)
        {
            // The squared length of this cross product is (twice the triangle area)², so it
            // vanishes when the three points lie on one line; e.g. (0,0,0), (1,1,1), (2,2,2) give
            // a zero cross product. The result is tested with Util.NearEqual against zero.
            Vector3 temp = Vector3.CrossProduct(p2 - p1, p3 - p1);
            return Util.NearEqual((temp.x * temp.x + temp.y * temp.y + temp.z * temp.z), 0);

        }
        /// <summary>
        /// 内外判定(点p1,p2が直線ABに関して同じ側にあるかどうか)
        /// </summary>
        /// <param name="p1"></param>
        /// <param name="p2"></param>
        /// <param name="a"></param>
        /// <param name="b"></param>
        /// <returns></returns>
        public static bool OnSameSide(Vector3 p1, Vector3 p2, Vector3 a, Vector3 b)
        {
            // Both cross products share the edge b − a, so their dot product is positive when p1
            // and p2 sit on the same side of line ab. E.g. a=(0,0,0), b=(1,0,0), p1=(0,1,0),
            // p2=(0,2,0) give (0,0,1)·(0,0,2)=2, which is true. With p2=(0,-1,0) the result is -1,
            // which is false. A point lying on the line gives a zero cross product, and so gives
            // true.
            Vector3 p = new Vector3(b - a);
            Vector3 p1v = p.CrossProduct(p1 - a);

            Vector3 p2v = new Vector3(b - a);
            Vector3 p2pq = p2v.CrossProduct(p2 - a);
            if (p1v.DotProduct(p2pq) >= 0)
            {
                return true;
            }
            else
            {
                return false;
            }

        }
        /// <summary>
        /// 内外判定(点pは線分ab上にあるかどうか)
        /// </summary>
        /// <param name="p"></param>
        /// <param name="a"></param>
        /// <param name="b"></param>
        /// <returns></returns>
        public static bool OnLineSegment(Vector3 p, Vector3 a, Vector3 b)
        {
            // Collinearity puts p on the infinite line through a and b; the per-axis range checks,
            // each widened by 1e-05, then cut that line down to the segment between the endpoints.
            if (Collinear(p, a, b))
            {
                if (p.x < Util.Min(a.x - 1e-05, b.x - 1e-05))
                {
                    return false;
                }
                if (p.x > Util.Max(a.x + 1e-05, b.x + 1e-05))
                {
                    return false;
                }
                if (p.y < Util.Min(a.y - 1e-05, b.y - 1e-05))
                {
                    return false;
                }
                if (p.y > Util.Max(a.y + 1e-05, b.y + 1e-05))
                {
                    return false;
                }
                if (p.z < Util.Min(a.z - 1e-05, b.z - 1e-05))
                {
                    return false;
                }
                if (p.z > Util.Max(a.z + 1e-05, b.z + 1e-05))
                {
                    return false;
                }
                return true;
            }
            else
            {
                return false;
            }
        }

        #endregion

        #region Operator Overloading
        /// <summary>
        /// Exact component equality, unlike the tolerance-based NearEqual and Compare; the tag
        /// plays no part.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj is Vector3)
            {
                Vector3 val = (Vector3)obj;
                return (x == val.x) && (y == val.y) && (z == val.z);
            }
            return false;
        }

        public override int GetHashCode()
        {
            // XOR of the component hashes keeps equal vectors hashing equally, but permutations
            // such as (1,2,3) and (3,2,1) also collide.
            return x.GetHashCode() ^ y.GetHashCode() ^ z.GetHashCode();
        }

        public override string ToString()
        {
            // Formats with the current culture, so unlike ValuesToString its output is for display
            // and not for InitializeWithString.
            return string.Format("({0}, {1}, {2})", x, y, z);
        }

        public static bool operator ==(Vector3 vl, Vector3 vr)
        {
            // Covers both operands being null or the same instance; the later casts to object keep
            // the null test from calling this operator again.
            if (System.Object.ReferenceEquals(vl, vr))
            {
                return true;
            }
            // If one is null, but not both, return false.
            if (((object)vl == null) || ((object)vr == null))
            {
                return false;
            }
            // Return true if the fields match:
            return vl.Equals(vr);
        }

        public static bool operator !=(Vector3 vl, Vector3 vr)
        {
            return !(vl == vr);
        }

        /// <summary>
        /// True only when every component is strictly greater, so these operators are not a total
        /// order: (1,2,3) and (2,1,3) are neither &lt; nor &gt; each other, and !(a &lt; b) does
        /// not imply a &gt;= b.
        /// </summary>
        public static bool operator >(Vector3 vl, Vector3 vr)
        {
            if (vl.x > vr.x)
                if (vl.y > vr.y)
                    return vl.z > vr.z;
            return false;
        }

        public static bool operator <(Vector3 vl, Vector3 vr)
        {
            if (vl.x < vr.x)
                if (vl.y < vr.y)
                    return vl.z < vr.z;
            return false;
        }

        public static bool operator >=(Vector3 vl, Vector3 vr)
        {
            if (vl.x >= vr.x)
                if (vl.y >= vr.y)
                    return vl.z >= vr.z;
            return false;
        }

        public static bool operator <=(Vector3 vl, Vector3 vr)
        {
            // The same all-components rule as >=, written as one expression.
            return vl.x <= vr.x && vl.y <= vr.y && vl.z <= vr.z;
        }

        public static explicit operator Vector4(Vector3 vec3)
        {
            // w is set to 1, so the result is treated as a point and picks up translation when
            // multiplied by a matrix.
            return new Vector4(vec3.x, vec3.y, vec3.z, 1.0f);
        }

        public static Vector3 operator -(Vector3 v)
        {
            return Negate(v);
        }

        public static Vector3 operator +(Vector3 vl, Vector3 vr)
        {
            return Add(vl, vr);
        }

        public static Vector3 operator +(Vector3 vl, double s)
        {
            return Add(vl, s);
        }

        public static Vector3 operator +(double s, Vector3 vr)
        {
            return Add(vr, s);
        }

        public static Vector3 operator -(Vector3 vl, Vector3 vr)
        {
            return Subtract(vl, vr);
        }

        public static Vector3 operator -(Vector3 vl, double s)
        {
            return Subtract(vl, s);
        }

        public static Vector3 operator -(double s, Vector3 vr)
        {
            return Subtract(s, vr);
        }
        /// <summary>
        /// Vector * vector is the cross product, not the dot product: unitX * unitY gives unitZ.
        /// </summary>
        public static Vector3 operator *(Vector3 vl, Vector3 vr)
        {
            return CrossProduct(vl, vr);
        }

        public static Vector3 operator *(Vector3 vl, double scalar)
        {
            return Multiply(vl, scalar);
        }

        public static Vector3 operator *(double scalar, Vector3 vr)
        {
            return Multiply(vr, scalar);
        }

        public static Vector3 operator /(Vector3 vl, double s)
        {
            return Divide(vl, s);
        }

        public static Vector3 operator /(double s, Vector3 vr)
        {
            return Divide(s, vr);
        }
        #endregion

        #region Indexer 
        /// <summary>
        /// Index 0, 1 and 2 map to x, y and z for both reading and writing; any other index throws
        /// an out-of-range exception.
        /// </summary>
        public double this[int index]
        {
            get
            {
                switch (index)
                {
                    case 0: return x;
                    case 1: return y;
                    case 2: return z;
                    default:
                        throw new BaseArgumentOutOfRangeException("index", index,
                            "添え字は 0 から 2 になると思います。0 ～ 2.");
                }
            }

            set
            {
                switch (index)
                {
                    case 0: x = value; break;
                    case 1: y = value; break;
                    case 2: z = value; break;
                    default:
                        throw new BaseArgumentOutOfRangeException("index", index,
                            "添え字は 0 から 2 になると思います。0 ～ 2.");
                }
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Copies only the coordinates; the destination keeps its own tag. Null throws, and copying
        /// onto itself returns early.
        /// </summary>
        public void CopyValuesTo(Vector3 destination)
        {
            if ((object)destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            if ((object)destination == (object)this)
            {
                return;
            }
            destination.x = x;
            destination.y = y;
            destination.z = z;
        }

        /// <summary>
        /// Delegates to source.CopyValuesTo(this) after the same null and self checks, so the tag
        /// is not copied this way either.
        /// </summary>
        public void CopyValuesFrom(Vector3 source)
        {
            if ((object)source == null)
            {
                throw new BaseArgumentNullException("source");
            }

            if ((object)source == (object)this)
            {
                return;
            }

            source.CopyValuesTo(this);
        }

        public void SetValues(double x, double y, double z)
        {
            this.x = x;
            this.y = y;
            this.z = z;
        }

        public double DotProduct(Vector3 vector)
        {
            return DotProduct(this, vector);
        }

        public Vector3 CrossProduct(Vector3 vector)
        {
            return CrossProduct(this, vector);
        }

        /// <summary>
        /// Crossing with unitX gives a vector at right angles to this one, unless this vector lies
        /// along X. In that case the cross product is near zero and unitY is used instead, e.g.
        /// (2,0,0) × unitY = (0,0,2). A zero vector still yields zero. The result is not
        /// normalized.
        /// </summary>
        public Vector3 Perpendicular()
        {
            Vector3 perp = this.CrossProduct(Vector3.unitX);

            // Check the length of the vector. If it is small, you used the
            // wrong cross vector. Otherwise, return the perpendicular vector.

            if (perp.LengthSquared < double.Epsilon)
            {
                perp = this.CrossProduct(Vector3.unitY);
            }

            return perp;
        }

        /// <summary>
        /// A zero up vector is replaced by Perpendicular(). The up vector is then spun about this
        /// vector by a random angle from Util.UnitRandom() times 2π, and finally this vector is
        /// rotated by angle about that spun axis. The result is a direction tilted from this one by
        /// the given angle in a random direction.
        /// </summary>
        public Vector3 RandomDeviant(double angle, Vector3 up)
        {
            Vector3 newUp = up;

            if (up == Vector3.zeroVector)
            {
                newUp = Perpendicular();
            }

            newUp = Quaternion.FromAngleAxis(Util.UnitRandom() * 2 * System.Math.PI, this) * newUp;

            return Quaternion.FromAngleAxis(angle, newUp) * this;
        }

        /// <summary>
        /// Average of the two points, e.g. (0,0,0) and (4,2,6) give (2,1,3).
        /// </summary>
        public Vector3 MidPoint(Vector3 vector)
        {
            return new Vector3(
                (x + vector.x) * 0.5f,
                (y + vector.y) * 0.5f,
                (z + vector.z) * 0.5f);
        }

        /// <summary>
        /// Raises each component to compare's value when that is larger, a component-wise maximum
        /// in place; e.g. (1,5,2) with (3,4,2) becomes (3,5,2). Floor is the mirror-image minimum.
        /// </summary>
        public void Ceil(Vector3 compare)
        {
            if (compare.x > this.x) x = compare.x;
            if (compare.y > this.y) y = compare.y;
            if (compare.z > this.z) z = compare.z;
        }

        public void Floor(Vector3 compare)
        {
            if (compare.x < this.x) x = compare.x;
            if (compare.y < this.y) y = compare.y;
            if (compare.z < this.z) z = compare.z;
        }

        /// <summary>
        /// Each component is clamped independently into [minVal, maxVal], checking the upper bound
        /// first.
        /// </summary>
        public void Clamp(double minVal, double maxVal)
        {
            if (x > maxVal) x = maxVal;
            else if (x < minVal) x = minVal;

            if (y > maxVal) y = maxVal;
            else if (y < minVal) y = minVal;

            if (z > maxVal) z = maxVal;
            else if (z < minVal) z = minVal;
        }

        public Vector3 Clamped(double minVal, double maxVal)
        {
            Vector3 result = new Vector3(this);
            result.Clamp(minVal, maxVal);

            return result;
        }

        /// <summary>
        /// Shifts each component by whole multiples of the range until it falls inside the bounds,
        /// e.g. Wrap(0, 360) turns 370 into 10 and -30 into 330. The loop runs once per range step,
        /// so values far outside the bounds take many iterations.
        /// </summary>
        public void Wrap(double minVal, double maxVal)
        {
            double range = Util.Abs(maxVal - minVal);

            while (x < minVal)
                x += range;
            while (x > maxVal)
                x -= range;
            while (y < minVal)
                y += range;
            while (y > maxVal)
                y -= range;
            while (z < minVal)
                z += range;
            while (z > maxVal)
                z -= range;
        }

        public Vector3 Wrapped(double minVal, double maxVal)
        {
            Vector3 result = new Vector3(this);
            result.Wrap(minVal, maxVal);

            return result;
        }

        /// <summary>
        /// Rotates the components left, (x,y,z) to (y,z,x); ShuffleRight gives (z,x,y), and each
        /// undoes the other.
        /// </summary>
        public void ShuffleLeft()
        {
            double temp = x;

            x = y;
            y = z;
            z = temp;
        }

        public Vector3 ShuffledLeft()
        {
            return new Vector3(y, z, x);
        }

        public void ShuffleRight()
        {
            double temp = z;

            z = y;
            y = x;
            x = temp;
        }

        public Vector3 ShuffledRight()
        {
            return new Vector3(z, x, y);
        }

        /// <summary>
        /// Returns the smallest signed component; on ties a later component wins, e.g. (1,1,2)
        /// returns y, which has the same value.
        /// </summary>
        public double MinVal()
        {
            if (x < y)
            {
                if (x < z)
                {
                    return x;
                }
            }

            if (y < z)
            {
                return y;
            }

            return z;
        }

        public double MaxVal()
        {
            if (x > y)
            {
                if (x > z)
                {
                    return x;
                }
            }

            if (y > z)
            {
                return y;
            }

            return z;
        }

        /// <summary>
        /// Sets this to the component-wise minimum of v1 and v2, taking v2's value on ties; the old
        /// contents of this are ignored. Minimized fills a fresh vector the same way.
        /// </summary>
        public void Minimize(Vector3 v1, Vector3 v2)
        {
            if (v1.x < v2.x)
                x = v1.x;
            else
                x = v2.x;

            if (v1.y < v2.y)
                y = v1.y;
            else
                y = v2.y;

            if (v1.z < v2.z)
                z = v1.z;
            else
                z = v2.z;
        }

        public Vector3 Minimized(Vector3 v)
        {
            Vector3 result = new Vector3();

            result.Minimize(v, this);

            return result;
        }

        /// <summary>
        /// Component-wise maximum of v1 and v2 written into this, taking v2's value on ties.
        /// </summary>
        public void Maximize(Vector3 v1, Vector3 v2)
        {
            if (v1.x > v2.x)
                x = v1.x;
            else
                x = v2.x;

            if (v1.y > v2.y)
                y = v1.y;
            else
                y = v2.y;

            if (v1.z > v2.z)
                z = v1.z;
            else
                z = v2.z;
        }

        public Vector3 Maximized(Vector3 v)
        {
            Vector3 result = new Vector3();

            result.Maximize(v, this);

            return result;
        }

        public double GetDistanceTo(Vector3 v)
        {
            // These locals shadow the fields, which is why the fields are read through this.
            double x = this.x - v.x;
            double y = this.y - v.y;
            double z = this.z - v.z;

            return Util.Sqrt(x * x + y * y + z * z);
        }

        /// <summary>
        /// Both vectors are normalized first, and a zero vector stays zero after Normalize, so it
        /// is caught here and raises DivideByZeroException. Clamping cos to 0 or π when rounding
        /// pushes it to or past ±1 keeps out-of-range input away from Util.ACos. E.g. unitX and
        /// unitY give cos 0 and the ACos of 0.
        /// </summary>
        public double GetAngleTo(Vector3 v)
        {
            Vector3 v1 = Normalized();
            Vector3 v2 = v.Normalized();

            if (v1.LengthSquared == 0 || v2.LengthSquared == 0)
                throw new DivideByZeroException("Divide by Zero");
            
            double cos = v1.DotProduct(v2);

            if (cos >= 1)
            {
                return 0.0;
            }

            if (cos <= -1)
            {
                return System.Math.PI;
            }

            return  Util.ACos(cos);
        }

        /// <summary>
        /// Shortest-arc rotation from this direction to destination, with both normalized on
        /// copies. For unit vectors with dot d and cross c, the quaternion is (c/s, s/2) where s =
        /// √(2(1+d)). E.g. unitX to unitY: c=(0,0,1), d=0, s=√2, giving (0,0,0.7071, w 0.7071), a
        /// quarter-turn about Z.
        /// </summary>
        public Quaternion GetRotationTo(Vector3 destination)
        {
            Quaternion reslt = new Quaternion();

            Vector3 v0 = new Vector3(this);
            Vector3 v1 = new Vector3(destination);

            double len0 = v0.Normalize();
            double len1 = v1.Normalize();

            Vector3 axis = v0.CrossProduct(v1);
            double dot = v0.DotProduct(v1);

            // Parallel vectors give the identity. Opposite vectors give a half-turn about an
            // axis perpendicular to this vector.
            if (dot >= 1)
            {
                return Quaternion.identityQuat;
            }

            if (dot < -1 || Util.NearEqual(dot, -1))
            {
                Vector3 perp = v0.Perpendicular();
                perp.Normalize();
                return Quaternion.FromAngleAxis(System.Math.PI, perp);
            }

            double s = Util.Sqrt((1 + dot) * 2);
            double invs = 1 / s;

            reslt.x = axis.x * invs;
            reslt.y = axis.y * invs;
            reslt.z = axis.z * invs;
            reslt.w = s * 0.5f;

            return reslt;
        }

        /// <summary>
        /// Scales in place to unit length and returns the length from before scaling. E.g. (3,4,0)
        /// returns 5 and becomes (0.6,0.8,0). A length at or below double.Epsilon leaves the vector
        /// untouched.
        /// </summary>
        public double Normalize()
        {
            double length = this.Length;

            if (length > double.Epsilon)
            {
                double invLength = 1.0f / length;

                x *= invLength;
                y *= invLength;
                z *= invLength;
            }

            return length;
        }

        public Vector3 Normalized()
        {
            Vector3 result = new Vector3(this);

            double length = result.Normalize();

            return result;
        }

        /// <summary>
        /// Mirror reflection v − 2(v·n)n, which assumes normal has unit length. E.g. (1,-1,0) off
        /// normal (0,1,0): the dot is -1, so the result is (1,-1,0) − (0,-2,0) = (1,1,0).
        /// </summary>
        public Vector3 Reflect(Vector3 normal)
        {
            return this - (2 * this.DotProduct(normal) * normal);
        }

        public void Rotate(Vector3 center, Vector3 axis, double sinAngle, double cosAngle)
        {
            Matrix4 rotate = Matrix4.Rotation(center, axis, sinAngle, cosAngle);
            Transform(rotate);
        }

        /// <summary>
        /// Rotates in the XY plane about the origin and leaves z alone. The temporaries hold the
        /// new x until y has been computed, because the y formula needs the old x.
        /// </summary>
        public void RotateZ(double angle)
        {
            double cosA = Util.Cos(angle);
            double sinA = Util.Sin(angle);

            double tmpX = x * cosA - y * sinA;
            double tmpY = x * sinA + y * cosA;

            this.x = tmpX;
            this.y = tmpY;
        }

        public Vector3 RotatedZ(double angle)
        {
            Vector3 result = new Vector3(this);

            result.RotateZ(angle);

            return result;
        }

        /// <summary>
        /// Moves center to the origin, rotates, then moves back, so center stays fixed; center.z is
        /// ignored and z is unchanged.
        /// </summary>
        public void RotateZ(Vector3 center, double angle)
        {
            double cosA = Util.Cos(angle);
            double sinA = Util.Sin(angle);

            double tmpX = (x-center.x) * cosA - (y-center.y) * sinA + center.x;
            double tmpY = (x-center.x) * sinA + (y-center.y) * cosA + center.y;

            x = tmpX;
            y = tmpY;

        }

        public Vector3 RotatedZ(Vector3 center, double angle)
        {
            Vector3 result = new Vector3(this);

            result.RotateZ(center, angle);

            return result;
        }

        public void RotateZ(double cx, double cy, double angle)
        {
            double cosA = Util.Cos(angle);
            double sinA = Util.Sin(angle);

            double tmpX = (x - cx) * cosA - (y - cy) * sinA + cx;
            double tmpY = (x - cx) * sinA + (y - cy) * cosA + cy;

            x = tmpX;
            y = tmpY;

        }

        public Vector3 RotatedZ(double cx, double cy, double angle)
        {
            Vector3 result = new Vector3(this);

            result.RotateZ(cx, cy, angle);

            return result;
        }

        public Vector3 Translated(Vector3 v)
        {
            return new Vector3(x + v.x, y + v.y, z + v.z);
        }

        public void Translate(double tx, double ty, double tz)
        {
            x += tx;
            y += ty;
            z += tz;
        }

        public Vector3 Translated(double tx, double ty, double tz)
        {
            return new Vector3(x + tx, y + ty, z + tz);
        }

        public void Scale(Vector3 v)
        {
            x *= v.x;
            y *= v.y;
            z *= v.z;
        }

        public Vector3 Scaled(Vector3 v)
        {
            return new Vector3(x * v.x, y * v.y, z * v.z);
        }

        public void Scale(double sx, double sy, double sz)
        {
            x *= sx;
            y *= sy;
            z *= sz;
        }

        public Vector3 Scaled(double sx, double sy, double sz)
        {
            return new Vector3(x * sx, y * sy, z * sz);
        }

        /// <summary>
        /// Treats the vector as a row vector (x, y, z, 1) times mat, so row 3 carries the
        /// translation and column 3 produces w, which is then divided out. An affine matrix gives w
        /// = 1. A matrix giving w = 0 fills the components with infinities or NaN.
        /// </summary>
        public void Transform(Matrix4 mat)
        {
            if (mat == null)
            {
                throw new BaseArgumentNullException("mat");
            }

            double vw = x * mat[0,3] + y * mat[1,3] + z * mat[2,3] + mat[3,3];

            double vx = x * mat[0,0] + y * mat[1,0] + z * mat[2,0] + mat[3,0];
            double vy = x * mat[0,1] + y * mat[1,1] + z * mat[2,1] + mat[3,1];
            double vz = x * mat[0,2] + y * mat[1,2] + z * mat[2,2] + mat[3,2];

            x = vx / vw;
            y = vy / vw;
            z = vz / vw;
        }

        /// <summary>
        /// Same row-vector product without row 3 or the w divide, so translation has no effect and
        /// only the upper 3x3 applies. All three results are computed before assignment, so the
        /// write order does not matter.
        /// </summary>
        public void TransformDirection(Matrix4 mat)
        {
            if (mat == null)
            {
                throw new BaseArgumentNullException("mat");
            }

            double vx = x * mat[0,0] + y * mat[1,0] + z * mat[2,0];
            double vy = x * mat[0,1] + y * mat[1,1] + z * mat[2,1];
            double vz = x * mat[0,2] + y * mat[1,2] + z * mat[2,2];

            z = vz;
            x = vx;
            y = vy;
        }

        /// <summary>
        /// Indexes mat with rows and columns swapped, multiplying by the transpose of the upper
        /// 3x3, then renormalizes so the result has unit length unless it is zero.
        /// </summary>
        public void TransformNormal(Matrix4 mat)
        {
            if (mat == null)
            {
                throw new BaseArgumentNullException("mat");
            }

            double vx = x * mat[0,0] + y * mat[0,1] + z * mat[0,2];
            double vy = x * mat[1,0] + y * mat[1,1] + z * mat[1,2];
            double vz = x * mat[2,0] + y * mat[2,1] + z * mat[2,2];

            z = vz;
            x = vx;
            y = vy;

            this.Normalize();
        }

        public Vector3 Transformed(Matrix4 mat)
        {
            Vector3 result = new Vector3(this);

            result.Transform(mat);
            return result;
        }

        /// <summary>
        /// Overwrites this with v1 + (v2 − v1)·f: f=0 gives v1, f=1 gives v2, and values outside
        /// [0,1] extrapolate. E.g. (0,0,0) to (10,0,0) at f=0.25 gives (2.5,0,0).
        /// </summary>
        public void Lerp(Vector3 v1, Vector3 v2, double f)
        {
            x = v1.x + (v2.x - v1.x) * f;
            y = v1.y + (v2.y - v1.y) * f;
            z = v1.z + (v2.z - v1.z) * f;
        }

        public Vector3 Lerped(Vector3 v, double f)
        {
            Vector3 result = new Vector3(this);

            // The copy's old values are replaced entirely, since Lerp reads from this and v rather
            // than from result.
            result.Lerp(this, v, f);
            return result;
        }

        public void Invert()
        {
            x = -x;
            y = -y;
            z = -z;
        }

        public Vector3 Inverted()
        {
            return Vector3.Negate(this);
        }

        /// <summary>
        /// Exchanges coordinates with v component by component; tags stay where they are.
        /// </summary>
        public void Swap(Vector3 v)
        {
            double temp = x;
            x = v.x;
            v.x = temp;
            temp = y;
            y = v.y;
            v.y = temp;
            temp = z;
            z = v.z;
            v.z = temp;
        }
        /// <summary>
        /// 値が一番小さいコンポーネントのインデックスを返す
        /// 
        /// 0 - X
        /// 1 - Y
        /// 2 - Z
        /// </summary>
        /// <returns></returns>
        public int SmallestComponent()
        {
            // Compares absolute values, so (-5,1,2) reports y. On ties the later index wins, e.g.
            // (1,1,3) gives 1.
            if (Util.Abs(x) < Util.Abs(y))
            {
                if (Util.Abs(x) < Util.Abs(z))
                {
                    return 0; // X
                }
            }

            if (Util.Abs(y) < Util.Abs(z))
            {
                return 1; // Y
            }

            return 2; //Z
        }
        /// <summary>
        /// 値が一番大きいコンポーネントのインデックスを返す
        /// 
        /// 0 - X
        /// 1 - Y
        /// 2 - Z
        /// </summary>
        /// <returns></returns>
        public int LargestComponent()
        {
            // Also by absolute value with later indices winning ties, so (2,2,1) gives 1 and
            // (1,1,1) gives 2.
            if (Util.Abs(x) > Util.Abs(y))
            {
                if (Util.Abs(x) > Util.Abs(z))
                {
                    return 0; // X
                }
            }

            if (Util.Abs(y) > Util.Abs(z))
            {
                return 1; // Y
            }

            return 2; // Z
        }

        public bool NearEqual(Vector3 vector)
        {
            // The default tolerance of 1e-05 per component is the same one Compare relies on.
            return NearEqual(vector, 0.00001);
        }

        public bool NearEqual(Vector3 vector, double tolerance)
        {
            return Util.NearEqual(x, vector.x, tolerance)
                && Util.NearEqual(y, vector.y, tolerance)
                && Util.NearEqual(z, vector.z, tolerance);
        }

        public Util.AxisType GetNormalAxis()
        {
            // Picks the axis with the largest absolute component, testing X then Y with
            // Util.NearEqual, so near-ties favor X over Y over Z; e.g. (0.3,-0.9,0.1) gives YAxis.
            double maxVal = Util.Max(Util.Max(Util.Abs(x), Util.Abs(y)), Util.Abs(z));

            if (Util.NearEqual(maxVal, Util.Abs(x)))
            {
                return Util.AxisType.XAxis;
            }
            else if (Util.NearEqual(maxVal, Util.Abs(y)))
            {
                return Util.AxisType.YAxis;
            }
            else
            {
                return Util.AxisType.ZAxis;
            }
        }
        /// <summary>
        /// 同一直線上かどうか
        /// </summary>
        /// <param name="p1"></param>
        /// <param name="p2"></param>
        /// <returns></returns>
        public bool Collinear(Vector3 p1, Vector3 p2)
        {
            // Instance form of Collinear with this as the shared vertex; the squared cross-product
            // length is tested with Util.NearZero rather than NearEqual against zero.
            Vector3 temp = Vector3.CrossProduct(p1 - this, p2 - this);
            return Util.NearZero(temp.x * temp.x + temp.y * temp.y + temp.z * temp.z);

        }
        /// <summary>
        /// 内外判定(線分上にあるかどうか)
        /// </summary>
        /// <param name="a"></param>
        /// <param name="b"></param>
        /// <returns></returns>
        public bool OnLineSegment(Vector3 a, Vector3 b)
        {
            // Same segment test as the static three-point OnLineSegment, but the collinearity
            // check is the instance Collinear.
            if (this.Collinear(a, b))
            {
                // XYZ範囲チェック
                if (this.x < Util.Min(a.x - 1e-05, b.x - 1e-05))
                {
                    return false;
                }
                if (this.x > Util.Max(a.x + 1e-05, b.x + 1e-05))
                {
                    return false;
                }
                if (this.y < Util.Min(a.y - 1e-05, b.y - 1e-05))
                {
                    return false;
                }
                if (this.y > Util.Max(a.y + 1e-05, b.y + 1e-05))
                {
                    return false;
                }
                if (this.z < Util.Min(a.z - 1e-05, b.z - 1e-05))
                {
                    return false;
                }
                if (this.z > Util.Max(a.z + 1e-05, b.z + 1e-05))
                {
                    return false;
                }
                return true;
            }
            else
            {
                return false;
            }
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
            get
            {
                return Util.Sqrt(x * x + y * y + z * z);
            }
            set
            {
                double lengthSqr = this.LengthSquared;

                // Setting the length it already has (within a small squared tolerance) returns
                // early without rescaling.
                if (value >= 0.0
                    && Util.Abs(lengthSqr - value * value) < 1.0000000000000002e-10)
                {
                    return;
                }

                // A zero or near-zero vector has no direction to stretch, so asking to change its
                // length throws InvalidOperationException.
                if (lengthSqr <= 1.0000000000000002e-10)
                {
                    throw new System.InvalidOperationException("長さ ゼロ ベクトルの長さを変更できません。");
                }

                // Multiplies by target/current, e.g. (3,4,0) set to 10 scales by 2 to give
                // (6,8,0). A negative target also reverses the direction: -5 gives (-3,-4,0).
                double scale = value;
                scale /= Util.Sqrt(lengthSqr);
                x *= scale;
                y *= scale;
                z *= scale;
            }
        }
        public double LengthSquared
        {
            get
            {
                return x * x + y * y + z * z;
            }
        }

        public double Angle
        {
            get
            {
                // Drops z and reports the heading of the XY projection as Vector2.Angle computes
                // it.
                Vector2 _2dVec = new Vector2(this); //XY平面のベクトル
                return _2dVec.Angle;
            }
        }
        #endregion     

        #region Additional Calculation

        /// <summary>
        /// 鉛直点取得
        /// </summary>
        /// <param name="P">描く場所の始点</param>
        /// <param name="P1">始点</param>
        /// <param name="P2">終点</param>
        /// <param name="lambda"></param>
        /// <returns></returns>
        public static Vector3 PlumbPoint(
            Vector3 P,
            Vector3 P1,
            Vector3 P2,
            ref double lambda)
        {
            // Foot of the perpendicular from P onto the line P1–P2. N runs from P2 to P1, so
            // lambda is 0 at P1 and -1 at P2. E.g. P1=(0,0,0), P2=(10,0,0), P=(3,5,0):
            // N=(-10,0,0), delta=-30, N2=100, lambda=-0.3, and the foot is (3,0,0). When P1 and P2
            // coincide, the result is a copy of P1 with lambda 0.
            lambda = 0.0;
            Vector3 N = new Vector3(P1 - P2);
            double delta = N.x * (P.x - P1.x) + N.y * (P.y - P1.y) + N.z * (P.z - P1.z);
            double N2 = N.x * N.x + N.y * N.y + N.z * N.z;

            if (N2 > 1e-14) // not zero
            {
                lambda = delta / N2;
                return new Vector3(
                    P1.x + lambda * N.x,
                    P1.y + lambda * N.y,
                    P1.z + lambda * N.z);
            }

            return new Vector3(P1);
        }
        /// <summary>
        /// 直線と平面が交差座標を求める
        /// </summary>
        /// <param name="LP1"></param>
        /// <param name="LP2"></param>
        /// <param name="P0"></param>
        /// <param name="N"></param>
        public static Vector3 IntersectionLinePlane(
            Vector3 LP1, 
            Vector3 LP2,
            Vector3 P0,
            Vector3 N
            )
        {
            // The plane passes through P0 with normal N, and the point is LP1 + tL with t =
            // N·(P0−LP1)/N·L. t is not limited, so this is the infinite line, not the segment.
            // E.g. LP1=(0,0,0), LP2=(0,0,1), P0=(0,0,5), N=(0,0,1) gives t=5 and (0,0,5). A line
            // parallel to the plane returns null.
            Vector3 L = LP2 - LP1;
            double fact = Vector3.DotProduct(N, L);
            if( System.Math.Abs( fact ) < 1.0e-8 )
            {
                return null;
            }
            else
            {
                Vector3 P0LP1 = new Vector3(P0 - LP1);
                double t = Vector3.DotProduct(N, P0LP1) / fact;
                return new Vector3(LP1.x + t * L.x, LP1.y + t * L.y, LP1.z + t * L.z);
            }
        }
        /// <summary>
        /// 直線と平面の交点を検索
        /// </summary>
        /// <param name="LP1"></param>
        /// <param name="LP2"></param>
        /// <param name="P0"></param>
        /// <param name="N"></param>
        /// <param name="interP"></param>
        /// <returns></returns>
        public static bool IntersectionLinePlane(
            Vector3 LP1,
            Vector3 LP2,
            Vector3 P0,
            Vector3 N,
            ref Vector3 interP)
        {
            // Same computation as the overload above, reporting a parallel line as false and
            // leaving interP as it was; interP is replaced only on success.
            Vector3 L = LP2 - LP1;
            double fact = Vector3.DotProduct(N, L);
            if (System.Math.Abs(fact) < 1.0e-8)
            {
                return false;
            }
            else
            {
                Vector3 P0LP1 = new Vector3(P0 - LP1);
                double t = Vector3.DotProduct(N, P0LP1) / fact;
                //交点座標を求める
                interP = new Vector3(
                     LP1.x + t * L.x,
                     LP1.y + t * L.y,
                     LP1.z + t * L.z
                    );
                return true;
            }
 
        }

        /// <summary>
        /// 正規化
        /// </summary>
        /// <param name="V"></param>
        /// <returns></returns>
        public static Vector3 Normalize(Vector3 V)
        {
            // Returns a new vector and leaves V alone. Magnitudes below 1e-10 are replaced by 1,
            // so a near-zero input comes back as an unchanged copy rather than NaN.
            double mag = V.Length;
            if (mag < 1e-10) // zero
            {
                mag = 1.0;
            }


            return new Vector3(V.x / mag, V.y / mag, V.z / mag);
        }
        /// <summary>
        /// 正規化
        /// </summary>
        /// <param name="V"></param>
        /// <returns></returns>
        public static Vector3 Normalize(Vector2 V)
        {
            double mag = V.Length;
            if (mag < 1e-10) // zero
            {
                mag = 1.0;
            }

            return new Vector3(V.x / mag, V.y / mag, 0);
        }
        /// <summary>
        /// 線分上にあるかどうか
        /// </summary>
        /// <param name="P"></param>
        /// <param name="P1"></param>
        /// <param name="P2"></param>
        /// <param name="dTol"></param>
        /// <returns></returns>
        public static bool OnLineSegment(
            Vector3 P,
            Vector3 P1,
            Vector3 P2,
            double dTol)
        {
            // A cheap box test around the endpoints comes first. The box grows by dTol as given,
            // while the final test compares the distance from P to its foot on the line against
            // |dTol|.
            if (P.x < System.Math.Min(P1.x, P2.x) - dTol)
            {
                return false;
            }
            if (P.y < System.Math.Min(P1.y, P2.y) - dTol)
            {
                return false;
            }
            if (P.z < System.Math.Min(P1.z, P2.z) - dTol)
            {
                return false;
            }
            if (P.x > System.Math.Max(P1.x, P2.x) + dTol)
            {
                return false;
            }
            if (P.y > System.Math.Max(P1.y, P2.y) + dTol)
            {
                return false;
            }
            if (P.z > System.Math.Max(P1.z, P2.z) + dTol)
            {
                return false;
            }

            double lambda = 0.0;
            Vector3 V = PlumbPoint(P, P1, P2, ref lambda);
            if (P.GetDistanceTo(V) < System.Math.Abs(dTol))
            {
                return true;
            }

            return false;
        }
        /// <summary>
        /// 鉛直方向に平面を延長したもの
        /// </summary>
        /// <param name="VertOrig"></param>
        /// <param name="EP"></param>
        /// <param name="N"></param>
        /// <returns></returns>
        public static Vector3 PiercingVertialWidthPlane
        (
            Vector3 VertOrig,
            Vector3 EP,
            Vector3 N
        )
        {
            // Finds where the vertical line through VertOrig meets the plane through EP with
            // normal N. Solving N·(VertOrig + (0,0,t) − EP) = 0 gives t = N·dir/N.z. E.g.
            // VertOrig=(1,2,0), EP=(0,0,3), N=(0,0,1): dir=(-1,-2,3), t=3, giving (1,2,3). A
            // vertical plane, with N.z near zero, returns null.
            Vector3 dir = EP - VertOrig;

            if (System.Math.Abs(N.z) < 1e-8)
            {
                return null;
            }

            double t = Vector3.DotProduct(N, dir) / N.z;
            return new Vector3(VertOrig.x, VertOrig.y, VertOrig.z + t);
        }
        /// <summary>
        /// プランブラインチェック
        /// </summary>
        /// <param name="EP1"></param>
        /// <param name="EP2"></param>
        /// <param name="P"></param>
        /// <returns></returns>
        public static double GetLambdaPlumb(
            Vector3 EP1,
            Vector3 EP2,
            Vector3 P
        )
        {
            // V is the unit direction from EP1 to EP2, so d2 is about 1, or near zero when the
            // endpoints coincide, because the static Normalize leaves tiny vectors as they are.
            // That degenerate case returns 1e30.
            Vector3 V = Vector3.Normalize(EP2 - EP1);
            double d2 = Vector3.DotProduct(V, V);

            if (d2 < 1e-8)
            {
                return (double)1e+30;
            }

            // Signed distance from EP1 along the line to P's projection, e.g. EP1=(0,0,0),
            // EP2=(10,0,0), P=(3,5,0) gives 3. PlumbPoint's lambda for the same input is -0.3, a
            // fraction of the opposite sign.
            return Vector3.DotProduct(V, P - EP1);
        }
        #endregion
    }
}
