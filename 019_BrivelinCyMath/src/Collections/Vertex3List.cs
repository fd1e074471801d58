using System;
using System.Collections.Generic;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A list of Vertex3s (points with normal and texture coordinate).
    /// </summary>
    [Serializable]
    public class Vertex3List : List<Vertex3>
    {
        public Vertex3List()
        {
        }

        public Vertex3List(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// A new list of copies of the items.
        /// </summary>
        public object Clone()
        {
            Vertex3List result = new Vertex3List(Count);
            foreach (Vertex3 item in this)
                result.Add(new Vertex3(item));
            return result;
        }

        /// <summary>
        /// Adds the item at the end and returns its index.
        /// </summary>
        public new int Add(Vertex3 item)
        {
            base.Add(item);
            return Count - 1;
        }

        /// <summary>
        /// A new list of copies of the items.
        /// </summary>
        public Vertex3List Copy()
        {
            Vertex3List result = new Vertex3List(Count);
            foreach (Vertex3 item in this)
                result.Add(new Vertex3(item));
            return result;
        }
    }
}
