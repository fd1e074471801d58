using System;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath.Geo3D
{
    /// <summary>
    /// Represents a rectangle in threedimensional space by three of its corners, like Rect2.
    /// </summary>
    [Serializable]
    public class Rect3 : ITransformable, ICloneable
    {
        public Vector3 leftBottom;
        public Vector3 leftTop;
        public Vector3 rightTop;
        private object tag;

        /// <summary>
        /// Places a planar rectangle at z = 0.
        /// </summary>
        public Rect3(Rect2 rect)
        {
            leftBottom = new Vector3(rect.leftBottom);
            leftTop = new Vector3(rect.leftTop);
            rightTop = new Vector3(rect.rightTop);
            tag = rect.Tag;
        }

        /// <summary>
        /// The corners are taken by reference: left bottom, left top, right top.
        /// </summary>
        public Rect3(Vector3 p1, Vector3 p2, Vector3 p3)
        {
            leftBottom = p1;
            leftTop = p2;
            rightTop = p3;
        }

        public Rect3(Rect3 rect)
        {
            leftBottom = new Vector3(rect.leftBottom);
            leftTop = new Vector3(rect.leftTop);
            rightTop = new Vector3(rect.rightTop);
            tag = rect.tag;
        }

        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }

        /// <summary>
        /// The fourth corner, a new vector.
        /// </summary>
        public Vector3 RightBottom
        {
            get { return leftBottom + (rightTop - leftTop); }
        }

        /// <summary>
        /// The length of the top edge, as Rect2.Width.
        /// </summary>
        public double Width
        {
            get { return leftTop.GetDistanceTo(rightTop); }
        }

        /// <summary>
        /// The length of the left edge, as Rect2.Height.
        /// </summary>
        public double Height
        {
            get { return leftBottom.GetDistanceTo(leftTop); }
        }

        public double Area
        {
            get { return leftBottom.GetDistanceTo(leftTop) * leftTop.GetDistanceTo(rightTop); }
        }

        public virtual object Clone()
        {
            return new Rect3(this);
        }

        public void Transform(Matrix4 matrix)
        {
            leftBottom.Transform(matrix);
            leftTop.Transform(matrix);
            rightTop.Transform(matrix);
        }

        /// <summary>
        /// Closed polygon leftBottom, rightBottom, rightTop, leftTop.
        /// </summary>
        public Poly3 CreatePolygon()
        {
            Poly3 p = new Poly3();
            p.Points.Add(new Vector3(leftBottom));
            p.Points.Add(RightBottom);
            p.Points.Add(new Vector3(rightTop));
            p.Points.Add(new Vector3(leftTop));
            p.Closed = true;
            p.Tag = tag;
            return p;
        }
    }
}
