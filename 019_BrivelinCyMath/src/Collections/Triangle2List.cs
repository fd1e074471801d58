using System;
using System.Collections.Generic;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A list of Triangle2s.
    /// </summary>
    [Serializable]
    public class Triangle2List : List<Triangle2>
    {
        public Triangle2List()
        {
        }

        public Triangle2List(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// Adds the item at the end and returns its index.
        /// </summary>
        public new int Add(Triangle2 item)
        {
            base.Add(item);
            return Count - 1;
        }

        /// <summary>
        /// A new list of copies of the items.
        /// </summary>
        public Triangle2List Copy()
        {
            Triangle2List result = new Triangle2List(Count);
            foreach (Triangle2 item in this)
                result.Add(new Triangle2(item));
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
                foreach (Triangle2 item in this)
                    area += item.Area;
                return area;
            }
        }

        /// <summary>
        /// Takes out every pair of valid triangles that share two corners and have a right angle
        /// at their unshared corners, and returns the rectangles they make; the same scan as
        /// Triangle3List.ExtractRectangles.
        /// </summary>
        public Rect2List ExtractRectangles()
        {
            Rect2List result = new Rect2List();
            List<Triangle2> used = new List<Triangle2>();
            int c = Count;
            for (int i = 0; i < c; i++)
            {
                if (!this[i].IsValid || used.Exists(u => (object)u == (object)this[i]))
                    continue;
                for (int j = 0; j < c; j++)
                {
                    if (j == i || this[i].CountSharedPoints(this[j]) != 2)
                        continue;
                    Rect2 rect = this[i].CreateRectWith(this[j]);
                    if (rect != null)
                    {
                        result.Add(rect);
                        used.Add(this[i]);
                        used.Add(this[j]);
                    }
                }
            }
            foreach (Triangle2 t in used)
                Remove(t);
            return result;
        }
    }
}
