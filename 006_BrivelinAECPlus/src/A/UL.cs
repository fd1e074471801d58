using Brivelin.CyMath;
namespace A
{
    /// <summary>
    /// The rafter groups of a section union, found by their origin.
    /// </summary>
    class UL : System.Collections.CollectionBase
    {
        public int L(QL group)
        {
            return List.Add(group);
        }

        public QL L(Vector3 origin, double tolerance)
        {
            foreach (QL group in List)
            {
                if ((group.gs.Point - origin).Length <= tolerance) return group;
            }
            return null;
        }

        public QL this[int index]
        {
            get { return (QL)List[index]; }
        }
    }
}
