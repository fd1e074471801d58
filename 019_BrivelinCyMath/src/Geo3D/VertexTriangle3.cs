using System;

namespace Brivelin.CyMath.Geo3D
{
    /// <summary>
    /// A triangle of three vertices (points with normal and texture coordinate).
    /// </summary>
    [Serializable]
    public class VertexTriangle3
    {
        public Vertex3 p1;
        public Vertex3 p2;
        public Vertex3 p3;

        /// <summary>
        /// The vertices are taken by reference.
        /// </summary>
        public VertexTriangle3(Vertex3 p1, Vertex3 p2, Vertex3 p3)
        {
            this.p1 = p1;
            this.p2 = p2;
            this.p3 = p3;
        }
    }
}
