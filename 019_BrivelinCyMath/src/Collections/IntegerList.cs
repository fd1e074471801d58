using System;
using System.Collections.Generic;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A list of integers.
    /// </summary>
    [Serializable]
    public class IntegerList : List<int>
    {
        public IntegerList()
        {
        }

        public IntegerList(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// Adds the item at the end and returns its index.
        /// </summary>
        public new int Add(int item)
        {
            base.Add(item);
            return Count - 1;
        }

        /// <summary>
        /// A new list of copies of the items.
        /// </summary>
        public IntegerList Copy()
        {
            IntegerList result = new IntegerList(Count);
            foreach (int item in this)
                result.Add(item);
            return result;
        }
    }
}
