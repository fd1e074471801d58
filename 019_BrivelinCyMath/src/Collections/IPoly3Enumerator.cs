using System;
using System.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// Typed enumerator of a Poly3List.
    /// </summary>
    public interface IPoly3Enumerator : IEnumerator
    {
        /// <summary>The element at the enumerator's position.</summary>
        new Poly3 Current { get; }
    }
}
