using System.Collections.Generic;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyCore.Quantities
{
    /// <summary>
    /// The dissection results of an area's polygons, one per polygon.
    /// </summary>
    public class DissectionResult3List : List<DissectionResult3>
    {
        public DissectionResult3List(int capacity) : base(capacity)
        {
        }
    }
}
