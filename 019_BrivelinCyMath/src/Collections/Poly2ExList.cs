using System;
using System.Collections.Generic;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A list of Poly2Exs.
    /// </summary>
    [Serializable]
    public class Poly2ExList : List<Poly2Ex>
    {
        public Poly2ExList()
        {
        }

        public Poly2ExList(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// A list of the same polygons (the polygons themselves are not copied).
        /// </summary>
        public Poly2ExList(Poly2ExList collection)
            : base(collection)
        {
        }

        /// <summary>
        /// The area of all polygons (each its outer contour less its holes).
        /// </summary>
        public double Area
        {
            get
            {
                double area = 0.0;
                foreach (Poly2Ex polyEx in this)
                    area += polyEx.Area;
                return area;
            }
        }

        /// <summary>
        /// The box around all polygons; null when none has one.
        /// </summary>
        public BBox2 GetBBox()
        {
            BBox2 result = null;
            foreach (Poly2Ex polyEx in this)
            {
                BBox2 box = polyEx.GetBBox();
                if (box == null)
                    continue;
                if (result == null)
                    result = new BBox2(box);
                else
                    result.AddBounds(box);
            }
            return result;
        }

        /// <summary>
        /// The convex hull of all points of all contours.
        /// </summary>
        public Poly2 ConvexHull()
        {
            Vector2List points = new Vector2List();
            foreach (Poly2Ex polyEx in this)
                foreach (Poly2 contour in polyEx.Contours)
                    foreach (Vector2 v in contour.Points) points.Add(v);
            return Poly2.ConvexHull(points);
        }

        /// <summary>
        /// Adds the item at the end and returns its index.
        /// </summary>
        public new int Add(Poly2Ex item)
        {
            base.Add(item);
            return Count - 1;
        }

        /// <summary>
        /// A new list of copies of the items.
        /// </summary>
        public Poly2ExList Copy()
        {
            Poly2ExList result = new Poly2ExList(Count);
            foreach (Poly2Ex item in this)
                result.Add(new Poly2Ex(item));
            return result;
        }
    }
}
