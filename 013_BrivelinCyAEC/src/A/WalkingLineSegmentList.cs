using System;
using System.Collections;

namespace A
{
    /// <summary>
    /// The straight pieces of a stair's walking line, in order.
    /// </summary>
    internal class WalkingLineSegmentList
    {
        private readonly ArrayList items = new ArrayList();

        public int Count
        {
            get { return items.Count; }
        }

        public WalkingLineSegment this[int index]
        {
            get { return (WalkingLineSegment)items[index]; }
        }

        /// <summary>
        /// Appends a line; returns its index.
        /// </summary>
        public int Add(WalkingLineSegment line)
        {
            return items.Add(line);
        }
    }
}
