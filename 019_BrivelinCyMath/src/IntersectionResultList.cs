using System.Collections.Generic;

namespace Brivelin.CyMath
{
    /// <summary>
    /// A list of intersection results.
    /// </summary>
    public class IntersectionResultList : List<IntersectionResult>
    {
    }
}
