using System;
using System.Collections;

namespace A
{
    /// <summary>
    /// The straight pieces of a stair's walking line, in order.
    /// </summary>
    internal class PJ
    {
        private readonly ArrayList items = new ArrayList();

        public int Count
        {
            get { return items.Count; }
        }

        public MJ this[int index]
        {
            get { return (MJ)items[index]; }
        }

        /// <summary>
        /// Appends a line; returns its index.
        /// </summary>
        public int L(MJ line)
        {
            return items.Add(line);
        }
    }
}
