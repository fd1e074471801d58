using System;
using System.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// Typed enumerator of a Transform3DList.
    /// </summary>
    public interface ITransform3DEnumerator : IEnumerator
    {
        /// <summary>The element at the enumerator's position.</summary>
        new Transform3D Current { get; }
    }
}
