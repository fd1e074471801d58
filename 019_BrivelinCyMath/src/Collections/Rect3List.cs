using System;
using System.Collections.Generic;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A list of Rect3s.
    /// </summary>
    [Serializable]
    public class Rect3List : List<Rect3>
    {
        public Rect3List()
        {
        }

        public Rect3List(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// Adds the item at the end and returns its index.
        /// </summary>
        public new int Add(Rect3 item)
        {
            base.Add(item);
            return Count - 1;
        }

        /// <summary>
        /// A new list of copies of the items.
        /// </summary>
        public Rect3List Copy()
        {
            Rect3List result = new Rect3List(Count);
            foreach (Rect3 item in this)
                result.Add(new Rect3(item));
            return result;
        }

        /// <summary>
        /// Sum of the areas of the items.
        /// </summary>
        public double Area
        {
            get
            {
                double area = 0.0;
                foreach (Rect3 item in this)
                    area += item.Area;
                return area;
            }
        }
    }
}
