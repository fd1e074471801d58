using System;
using System.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// Typed enumerator of a Triangle3List.
    /// </summary>
    public interface ITriangle3Enumerator : IEnumerator, IDisposable
    {
        /// <summary>The element at the enumerator's position.</summary>
        new Triangle3 Current { get; }
    }
}
