using System;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath.Geo3D
{
    /// <summary>
    /// Represents a trapezoid in threedimensional space by its four corners in order.
    /// </summary>
    [Serializable]
    public class Trapezoid3 : ITransformable, ICloneable
    {
        public Vector3 p1;
        public Vector3 p2;
        public Vector3 p3;
        public Vector3 p4;
        private object tag;

        /// <summary>
        /// Places a planar trapezoid at z = 0.
        /// </summary>
        public Trapezoid3(Trapezoid2 trapezoid)
        {
            p1 = new Vector3(trapezoid.p1);
            p2 = new Vector3(trapezoid.p2);
            p3 = new Vector3(trapezoid.p3);
            p4 = new Vector3(trapezoid.p4);
            tag = trapezoid.Tag;
        }

        public Trapezoid3(Trapezoid3 trapezoid)
        {
            p1 = new Vector3(trapezoid.p1);
            p2 = new Vector3(trapezoid.p2);
            p3 = new Vector3(trapezoid.p3);
            p4 = new Vector3(trapezoid.p4);
            tag = trapezoid.tag;
        }

        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }

        /// <summary>
        /// Sum of the triangles p1 p2 p3 and p1 p3 p4.
        /// </summary>
        public double Area
        {
            get
            {
                return 0.5 * ((p2 - p1).CrossProduct(p3 - p1).Length + (p3 - p1).CrossProduct(p4 - p1).Length);
            }
        }

        public virtual object Clone()
        {
            return new Trapezoid3(this);
        }

        public void Transform(Matrix4 matrix)
        {
            p1.Transform(matrix);
            p2.Transform(matrix);
            p3.Transform(matrix);
            p4.Transform(matrix);
        }

        /// <summary>
        /// A copy of one edge of the parallel pair, as Trapezoid2.GetParallelEdge: true gives the
        /// first edge of the pair, false the second; a zero-length line when no opposite edges
        /// are parallel, and the second pair wins when both pairs are.
        /// </summary>
        public Line3 GetParallelEdge(bool firstFound)
        {
            Line3 edge = new Line3();
            Line3 l1 = new Line3(new Vector3(p1), new Vector3(p2));
            Line3 l2 = new Line3(new Vector3(p3), new Vector3(p4));
            if (Vector3.Collinear(Vector3.zeroVector, (p2 - p1).Normalized(), (p4 - p3).Normalized()))
                edge = firstFound ? l1 : l2;
            Line3 l3 = new Line3(new Vector3(p2), new Vector3(p3));
            Line3 l4 = new Line3(new Vector3(p4), new Vector3(p1));
            if (Vector3.Collinear(Vector3.zeroVector, (p3 - p2).Normalized(), (p1 - p4).Normalized()))
                edge = firstFound ? l3 : l4;
            return edge;
        }

        public Poly3 CreatePolygon()
        {
            Poly3 p = new Poly3();
            p.Points.Add(new Vector3(p1));
            p.Points.Add(new Vector3(p2));
            p.Points.Add(new Vector3(p3));
            p.Points.Add(new Vector3(p4));
            p.Closed = true;
            p.Tag = tag;
            return p;
        }
    }
}
