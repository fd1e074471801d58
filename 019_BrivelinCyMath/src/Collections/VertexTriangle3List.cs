using System;
using System.Collections.Generic;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A list of VertexTriangle3s.
    /// </summary>
    [Serializable]
    public class VertexTriangle3List : List<VertexTriangle3>
    {
        public VertexTriangle3List()
        {
        }

        public VertexTriangle3List(int capacity)
            : base(capacity)
        {
        }
    }
}
