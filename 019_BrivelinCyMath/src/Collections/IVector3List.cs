using System;
using System.Collections.Generic;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A list of Vector3 elements, accessed by index.
    /// </summary>
    public interface IVector3List : IList<Vector3>
    {
    }
}
