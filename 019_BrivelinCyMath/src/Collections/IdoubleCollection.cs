using System;
using System.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A collection of double elements.
    /// </summary>
    public interface IdoubleCollection : ICollection
    {
    }
}
