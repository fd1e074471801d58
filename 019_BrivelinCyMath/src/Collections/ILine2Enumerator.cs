using System;
using System.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// Typed enumerator of a Line2List.
    /// </summary>
    public interface ILine2Enumerator : IEnumerator, IDisposable
    {
        /// <summary>The element at the enumerator's position.</summary>
        new Line2 Current { get; }
    }
}
