using System;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath.Geo3D
{
    /// <summary>
    /// Represents a triangle in threedimensional space.
    /// </summary>
    [Serializable]
    public class Triangle3 : IGeo3D, ITransformable, ICloneable
    {
        public Vector3 p1;
        public Vector3 p2;
        public Vector3 p3;
        private object tag;

        public Triangle3()
            : this(new Vector3(), new Vector3(), new Vector3())
        {
        }

        /// <summary>
        /// The points are taken by reference.
        /// </summary>
        public Triangle3(Vector3 p1, Vector3 p2, Vector3 p3)
        {
            this.p1 = p1;
            this.p2 = p2;
            this.p3 = p3;
        }

        /// <summary>
        /// Places a planar triangle at z = 0.
        /// </summary>
        public Triangle3(Triangle2 triangle)
            : this(new Vector3(triangle.p1), new Vector3(triangle.p2), new Vector3(triangle.p3))
        {
            tag = triangle.Tag;
        }

        /// <summary>
        /// Copies of the points of a closed polygon with exactly three points, as Triangle2(Poly2).
        /// </summary>
        public Triangle3(Poly3 poly)
        {
            if (poly == null)
                throw new Brivelin.PrilaZo.BaseArgumentNullException("poly");
            if (!poly.Closed || poly.PointCount != 3)
                throw new Brivelin.PrilaZo.BaseInvalidOperationException("Polygon must have three points and must be closed");
            p1 = new Vector3(poly.Points[0]);
            p2 = new Vector3(poly.Points[1]);
            p3 = new Vector3(poly.Points[2]);
        }

        public Triangle3(Triangle3 triangle)
            : this(new Vector3(triangle.p1), new Vector3(triangle.p2), new Vector3(triangle.p3))
        {
            tag = triangle.tag;
        }

        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }

        /// <summary>
        /// Unit normal after the right hand rule p1→p2→p3; a degenerate triangle gives a zero vector.
        /// </summary>
        public Vector3 Normal
        {
            get { return (p2 - p1).CrossProduct(p3 - p1).Normalized(); }
        }

        public double Area
        {
            get { return 0.5 * (p2 - p1).CrossProduct(p3 - p1).Length; }
        }

        public virtual object Clone()
        {
            return new Triangle3(this);
        }

        public void Transform(Matrix4 matrix)
        {
            p1.Transform(matrix);
            p2.Transform(matrix);
            p3.Transform(matrix);
        }

        public BBox3 GetBBox()
        {
            return CreatePolygon().GetBBox();
        }

        public void Translate(Vector3 translation)
        {
            p1.Translate(translation);
            p2.Translate(translation);
            p3.Translate(translation);
        }

        public void Rotate(Vector3 center, Vector3 axis, double angle)
        {
            p1.Rotate(center, axis, angle);
            p2.Rotate(center, axis, angle);
            p3.Rotate(center, axis, angle);
        }

        /// <summary>
        /// False when two of the points are near equal, as Triangle2.IsValid.
        /// </summary>
        public bool IsValid
        {
            get { return !p1.NearEqual(p2) && !p2.NearEqual(p3) && !p3.NearEqual(p1); }
        }

        /// <summary>
        /// The number of points of this triangle near equal to a point of the other
        /// (Triangle2.CountSharedPoints).
        /// </summary>
        internal int CountSharedPoints(Triangle3 other)
        {
            int count = 0;
            foreach (Vector3 p in new Vector3[] { p1, p2, p3 })
            {
                if (p.NearEqual(other.p1) || p.NearEqual(other.p2) || p.NearEqual(other.p3))
                    count++;
            }
            return count;
        }

        /// <summary>
        /// The rectangle of this triangle and the other when both have a right angle at their
        /// unshared point, else null (Triangle2.CreateRectWith).
        /// </summary>
        internal Rect3 CreateRectWith(Triangle3 other)
        {
            int x = UnsharedCorner(other);
            int y = other.UnsharedCorner(this);
            if (x == 0 || y == 0)
                return null;
            if (!Util.NearEqual(GetAngleAt(x), Math.PI / 2.0) || !Util.NearEqual(other.GetAngleAt(y), Math.PI / 2.0))
                return null;
            // The right-angle corner goes into the left-top slot, its neighbours beside it.
            switch (x)
            {
                case 1:
                    return new Rect3(p2, p1, p3);
                case 2:
                    return new Rect3(p1, p2, p3);
                default:
                    return new Rect3(p1, p3, p2);
            }
        }

        /// <summary>
        /// The corner (1..3) with a right angle, 0 if the triangle has none.
        /// </summary>
        public int GetRightAnglePointIndex()
        {
            for (int i = 1; i <= 3; i++)
            {
                if (Util.NearEqual(GetAngleAt(i), Math.PI / 2.0))
                    return i;
            }
            return 0;
        }

        /// <summary>
        /// The first corner (1..3) near equal to no point of the other triangle, 0 if none.
        /// </summary>
        private int UnsharedCorner(Triangle3 other)
        {
            Vector3[] corners = { p1, p2, p3 };
            for (int i = 0; i < 3; i++)
            {
                if (!corners[i].NearEqual(other.p1) && !corners[i].NearEqual(other.p2) && !corners[i].NearEqual(other.p3))
                    return i + 1;
            }
            return 0;
        }

        /// <summary>
        /// The angle at corner 1, 2 or 3 between the edges to the two other corners.
        /// </summary>
        private double GetAngleAt(int index)
        {
            switch (index)
            {
                case 1:
                    return (p2 - p1).GetAngleTo(p3 - p1);
                case 2:
                    return (p1 - p2).GetAngleTo(p3 - p2);
                default:
                    return (p1 - p3).GetAngleTo(p2 - p3);
            }
        }

        /// <summary>
        /// A closed polygon of copies of the three points.
        /// </summary>
        public Poly3 CreatePolygon()
        {
            Poly3 p = new Poly3();
            p.Points.Add(new Vector3(p1));
            p.Points.Add(new Vector3(p2));
            p.Points.Add(new Vector3(p3));
            p.Closed = true;
            p.Tag = tag;
            return p;
        }
    }
}
