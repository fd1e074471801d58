using System;
using System.Collections.Generic;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A list of Trapezoid3s.
    /// </summary>
    [Serializable]
    public class Trapezoid3List : List<Trapezoid3>
    {
        public Trapezoid3List()
        {
        }

        public Trapezoid3List(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// Adds the item at the end and returns its index.
        /// </summary>
        public new int Add(Trapezoid3 item)
        {
            base.Add(item);
            return Count - 1;
        }

        /// <summary>
        /// A new list of copies of the items.
        /// </summary>
        public Trapezoid3List Copy()
        {
            Trapezoid3List result = new Trapezoid3List(Count);
            foreach (Trapezoid3 item in this)
                result.Add(new Trapezoid3(item));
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
                foreach (Trapezoid3 item in this)
                    area += item.Area;
                return area;
            }
        }
    }
}
