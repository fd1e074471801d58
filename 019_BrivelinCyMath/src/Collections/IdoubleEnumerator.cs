using System;
using System.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// Typed enumerator of a doubleList.
    /// </summary>
    public interface IdoubleEnumerator : IEnumerator
    {
        /// <summary>The element at the enumerator's position.</summary>
        new double Current { get; }
    }
}
