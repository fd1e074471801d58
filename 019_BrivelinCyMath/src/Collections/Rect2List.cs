using System;
using System.Collections.Generic;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A list of Rect2s.
    /// </summary>
    [Serializable]
    public class Rect2List : List<Rect2>
    {
        public Rect2List()
        {
        }

        public Rect2List(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// Adds the item at the end and returns its index.
        /// </summary>
        public new int Add(Rect2 item)
        {
            base.Add(item);
            return Count - 1;
        }

        /// <summary>
        /// A new list of copies of the items.
        /// </summary>
        public Rect2List Copy()
        {
            Rect2List result = new Rect2List(Count);
            foreach (Rect2 item in this)
                result.Add(new Rect2(item));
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
                foreach (Rect2 item in this)
                    area += item.Area;
                return area;
            }
        }

        /// <summary>
        /// Merges rectangles that share a whole edge until no two of them do.
        /// </summary>
        public void CombineRectangles()
        {
            bool merged = true;
            while (merged)
            {
                merged = false;
                for (int i = 0; i < Count && !merged; i++)
                {
                    for (int j = i + 1; j < Count; j++)
                    {
                        Rect2 combined = this[i].MergeWith(this[j]);
                        if (combined != null)
                        {
                            this[i] = combined;
                            RemoveAt(j);
                            merged = true;
                            break;
                        }
                    }
                }
            }
        }
    }
}
