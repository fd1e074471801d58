using System;
using System.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// Typed enumerator of a BBox2List.
    /// </summary>
    public interface IBBox2Enumerator : IEnumerator
    {
        /// <summary>The element at the enumerator's position.</summary>
        new BBox2 Current { get; }
    }
}
