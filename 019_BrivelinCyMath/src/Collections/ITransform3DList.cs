using System;
using System.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A list of Transform3D elements, accessed by index.
    /// </summary>
    public interface ITransform3DList : IList
    {
    }
}
