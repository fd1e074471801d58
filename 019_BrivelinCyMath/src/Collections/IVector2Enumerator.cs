using System;
using System.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// Typed enumerator of a Vector2List.
    /// </summary>
    public interface IVector2Enumerator : IEnumerator
    {
        /// <summary>The element at the enumerator's position.</summary>
        new Vector2 Current { get; }
    }
}
