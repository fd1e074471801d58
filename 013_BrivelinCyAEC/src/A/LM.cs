using System.Collections;

namespace A
{
    /// <summary>
    /// The facing rafter pairs (ZM) of a roof, between which collar beams run.
    /// </summary>
    internal class LM : ArrayList
    {
        /// <summary>
        /// Takes over the pairs of another list.
        /// </summary>
        public void L(LM pairs)
        {
            if (pairs != null)
            {
                AddRange(pairs);
            }
        }
    }
}
