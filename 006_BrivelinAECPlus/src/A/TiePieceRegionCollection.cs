/*
 * Stores TiePieceRegion groups in a list and finds one whose plane point lies within a tolerance
 * of a given origin.
 */
using Brivelin.CyMath;
namespace A
{
    /// <summary>
    /// The rafter groups of a section union, found by their origin.
    /// </summary>
    class TiePieceRegionCollection : System.Collections.CollectionBase
    {
        public int Add(TiePieceRegion group)
        {
            return List.Add(group);
        }

        public TiePieceRegion Find(Vector3 origin, double tolerance)
        {
            foreach (TiePieceRegion group in List)
            {
                // The first group in insertion order that is close enough wins; with tolerance
                // 0.5, a distance of 0.3 matches.
                if ((group.Plane.Point - origin).Length <= tolerance) return group;
            }
            // Null when the list is empty or no plane point is close enough.
            return null;
        }

        public TiePieceRegion this[int index]
        {
            get { return (TiePieceRegion)List[index]; }
        }
    }
}
