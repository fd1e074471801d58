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
