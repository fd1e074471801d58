using System;
using System.Collections.Generic;
using Brivelin.CyMath.Geo2D;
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
        /// Takes out every pair of triangles that share two corners and together make an
        /// axis-parallel rectangle, and returns those rectangles.
        /// </summary>
        public Rect2List ExtractRectangles()
        {
            Rect2List result = new Rect2List();
            for (int i = 0; i < Count; i++)
            {
                for (int j = i + 1; j < Count; j++)
                {
                    Poly2 corners = this[i].CreatePolygon();
                    int shared = 0;
                    foreach (Vector2 p in this[j].CreatePolygon().Points)
                    {
                        if (corners.IsPointOfPoly(p, true))
                            shared++;
                        else
                            corners.Points.Add(p);
                    }
                    if (shared != 2 || corners.PointCount != 4 || !IsAxisParallelRectangle(corners))
                        continue;
                    result.Add(new Rect2(corners));
                    RemoveAt(j);
                    RemoveAt(i);
                    i--;
                    break;
                }
            }
            return result;
        }

        private static bool IsAxisParallelRectangle(Poly2 corners)
        {
            BBox2 box = corners.GetBBox();
            Poly2 boxCorners = Poly2.CreateShapeRectangular(box.min.x, box.min.y, box.max.x, box.max.y);
            foreach (Vector2 p in boxCorners.Points)
            {
                if (!corners.IsPointOfPoly(p, true))
                    return false;
            }
            return true;
        }
    }
}
