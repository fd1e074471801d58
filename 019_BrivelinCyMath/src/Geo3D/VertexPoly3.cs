using System;
using Brivelin.CyMath.Collections;

namespace Brivelin.CyMath.Geo3D
{
    /// <summary>
    /// A polygon of vertices that carry normals and texture coordinates besides their positions.
    /// </summary>
    [Serializable]
    public class VertexPoly3 : ICloneable
    {
        private Vertex3List points;
        private bool closed;
        private object tag;

        public VertexPoly3()
        {
            points = new Vertex3List();
        }

        /// <summary>
        /// Deep copy: the vertices are cloned.
        /// </summary>
        public VertexPoly3(VertexPoly3 poly)
        {
            points = new Vertex3List();
            foreach (Vertex3 v in poly.points)
                points.Add(new Vertex3(v));
            closed = poly.closed;
            tag = poly.tag;
        }

        public Vertex3List Points
        {
            get { return points; }
        }

        public bool Closed
        {
            get { return closed; }
            set { closed = value; }
        }

        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }

        public virtual object Clone()
        {
            return new VertexPoly3(this);
        }
    }
}
