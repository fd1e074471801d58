using System.Collections;

namespace A
{
    /// <summary>
    /// The facing rafter pairs (RafterPair) of a roof, between which collar beams run.
    /// </summary>
    internal class RafterPairList : ArrayList
    {
        /// <summary>
        /// Takes over the pairs of another list.
        /// </summary>
        public void AddPairs(RafterPairList pairs)
        {
            if (pairs != null)
            {
                AddRange(pairs);
            }
        }
    }
}
