using System;
using System.Collections.Generic;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A list of Trapezoid2s.
    /// </summary>
    [Serializable]
    public class Trapezoid2List : List<Trapezoid2>
    {
        public Trapezoid2List()
        {
        }

        public Trapezoid2List(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// Adds the item at the end and returns its index.
        /// </summary>
        public new int Add(Trapezoid2 item)
        {
            base.Add(item);
            return Count - 1;
        }

        /// <summary>
        /// A new list of copies of the items.
        /// </summary>
        public Trapezoid2List Copy()
        {
            Trapezoid2List result = new Trapezoid2List(Count);
            foreach (Trapezoid2 item in this)
                result.Add(new Trapezoid2(item));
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
                foreach (Trapezoid2 item in this)
                    area += item.Area;
                return area;
            }
        }
    }
}
