using System;
using System.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A list of VertexPoly3 elements, accessed by index.
    /// </summary>
    public interface IVertexPoly3List : IList
    {
    }
}
