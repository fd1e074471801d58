/*
 * Holds a planar region as a list of contours, where a counter-clockwise contour is read as an
 * outer boundary and a clockwise one as a hole. Translation, rotation and matrix transforms are
 * applied to every contour in place. The area property treats contour 0 as the outer boundary and
 * subtracts all the others. The static clip and union helpers run Poly2Clipper and then regroup
 * its output by winding, attaching each clockwise result to every counter-clockwise result it
 * overlaps. Dissect cuts the region into strips in a frame aligned to its longest edge, splits
 * those strips with Poly2Splitter, and maps the pieces back.
 */
using System;
using System.Drawing;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using SRà = System.Runtime.Serialization;

namespace Brivelin.CyMath.Geo2D
{
    /// <summary>
    /// 2维度多边形类
    /// </summary>
    [Serializable]
    public class Poly2Ex : IGeo2D, ITransformable, ICloneable, SRà.ISerializable, ICopyable<Poly2Ex>
    {
        private const double DissectMargin = 0.1;
        private const int DefaultContoursCapacity = 1;

        public Poly2Ex()
            : this(1)
        {
        }

        /// <summary>
        /// The list starts empty; the argument only sets its initial capacity.
        /// </summary>
        public Poly2Ex(int contoursCapacity)
        {
            contours = new Poly2List(contoursCapacity);
        }

        public Poly2Ex(Poly2 poly)
            : this(poly, 1)
        {
        }

        /// <summary>
        /// The given polygon is stored by reference and keeps its winding, so it is not forced to
        /// be an outer boundary.
        /// </summary>
        public Poly2Ex(Poly2 poly, int contoursCapacity)
        {
            if (poly == null)
            {
                throw new BaseArgumentNullException("poly");
            }
            contours = new Poly2List(contoursCapacity);
            contours.Add(poly);
        }

        public Poly2Ex(Poly2List polys)
        {
            if (polys == null)
            {
                throw new BaseArgumentNullException("polys");
            }
            contours = polys.Copy();
        }

        /// <summary>
        /// With sorting on, clones of the counter-clockwise polygons come first and clones of the
        /// clockwise ones follow, so index 0 holds an outer boundary when there is one, as Area and
        /// ContourIsHole expect. A polygon with neither winding is left out. Without sorting this
        /// behaves like the Poly2List constructor.
        /// </summary>
        public Poly2Ex(Poly2List polys, bool sortPolygons)
        {
            if (polys == null)
            {
                throw new BaseArgumentNullException("polys");
            }
            if (sortPolygons)
            {
                contours = new Poly2List(polys.Count);
                foreach (Poly2 poly in polys)
                {
                    if (poly.Winding == Util.WindingRule.CounterClockwise)
                    {
                        contours.Add((Poly2)poly.Clone());
                    }
                }
                foreach (Poly2 poly2 in polys)
                {
                    if (poly2.Winding == Util.WindingRule.Clockwise)
                    {
                        int num = contours.Add((Poly2)poly2.Clone());
                    }
                }
                return;
            }
            contours = polys.Copy();
        }

        /// <summary>
        /// Each Poly3 contour of the source is converted through the Poly2 constructor, keeping its
        /// order; the tag is not carried over.
        /// </summary>
        public Poly2Ex(Poly3Ex poly)
        {
            if (poly == null)
            {
                throw new BaseArgumentNullException("poly");
            }
            contours = new Poly2List();
            foreach (Poly3 poly2 in poly.Contours)
            {
                int num = contours.Add(new Poly2(poly2));
            }
        }

        /// <summary>
        /// The contour list goes through Poly2List.Copy, and the same tag object is shared with the
        /// source.
        /// </summary>
        public Poly2Ex(Poly2Ex poly)
        {
            if (poly == null)
            {
                throw new BaseArgumentNullException("poly");
            }
            contours = poly.contours.Copy();
            tag = poly.tag;
        }

        /// <summary>
        /// Collects points into one polygon until it reaches a point whose type byte has the 0x80
        /// bit, the GDI+ close-subpath flag. The first closed figure becomes an outer contour and
        /// every later one becomes a hole. Example: a square followed by a smaller closed square
        /// gives one outer contour and one hole. Points after the last close flag are never added.
        /// </summary>
        public Poly2Ex(System.Drawing.Drawing2D.GraphicsPath path)
        {
            contours = new Poly2List();
            Poly2 value = new Poly2();
            int num = 0;
            for (int i = 0; i < path.PathPoints.Length; i++)
            {
                Vector2 vector = new Vector2((double)path.PathPoints[i].X, (double)path.PathPoints[i].Y);
                int num2 = value.Points.Add(vector);
                if ((path.PathTypes[i] & 128) != 0)
                {
                    if (num == 0)
                    {
                        this.AddContour(value);
                    }
                    else
                    {
                        this.AddHole(value);
                    }
                    // No new polygon is started after the final point, since nothing could be
                    // added to it.
                    if (i < path.PathPoints.Length - 1)
                    {
                        value = new Poly2();
                    }
                    num++;
                }
            }
        }

        /// <summary>
        /// Restores only the contour list; the tag is not read.
        /// </summary>
        protected Poly2Ex(SRà.SerializationInfo info, SRà.StreamingContext context)
        {
            contours = (Poly2List)info.GetValue("contours", typeof(Poly2List));
        }

        public void Transform(Matrix4 matrix)
        {
            foreach (Poly2 poly in contours)
            {
                poly.Transform(matrix);
            }
        }

        /// <summary>
        /// Scans every point of every contour. With no points, the returned box keeps min at
        /// double.MaxValue and max at double.MinValue, so min ends up greater than max.
        /// </summary>
        public BBox2 GetBBox()
        {
            Vector2 min = new Vector2(double.MaxValue, double.MaxValue);
            Vector2 max = new Vector2(double.MinValue, double.MinValue);
            foreach (Poly2 poly in Contours)
            {
                foreach (Vector2 vector in poly.Points)
                {
                    min.x = Util.Min(min.x, vector.x);
                    min.y = Util.Min(min.y, vector.y);
                    max.x = Util.Max(max.x, vector.x);
                    max.y = Util.Max(max.y, vector.y);
                }
            }
            return new BBox2(min, max);
        }

        public void Translate(double dx, double dy)
        {
            foreach (Poly2 poly in contours)
            {
                poly.Translate(dx, dy);
            }
        }

        public void Translate(Vector2 translation)
        {
            this.Translate(translation.x, translation.y);
        }

        /// <summary>
        /// Rotation is about the origin, not about the region's own center.
        /// </summary>
        public void Rotate(double angle)
        {
            this.Rotate(Vector2.zeroVector, angle);
        }

        public void Rotate(Vector2 center, double angle)
        {
            foreach (Poly2 poly in contours)
            {
                poly.Rotate(center, angle);
            }
        }

        public object Clone()
        {
            return new Poly2Ex(this);
        }

        /// <summary>
        /// When both hold the same number of contours, each destination contour object is updated
        /// in place, so references to them stay valid. Otherwise the destination's list is replaced
        /// by a copy of this one. The tag is not copied.
        /// </summary>
        public void CopyValuesTo(Poly2Ex destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }
            if (destination == this)
            {
                return;
            }
            if (destination.contours.Count == contours.Count)
            {
                for (int i = 0; i < contours.Count; i++)
                {
                    contours[i].CopyValuesTo(destination.contours[i]);
                }
                return;
            }
            destination.contours = contours.Copy();
        }

        /// <summary>
        /// Copying from itself does nothing; otherwise the work is done by the source's
        /// CopyValuesTo.
        /// </summary>
        public void CopyValuesFrom(Poly2Ex source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException("source");
            }
            if (source == this)
            {
                return;
            }
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// Writes only the contours, under the same key the serialization constructor reads.
        /// </summary>
        public virtual void GetObjectData(SRà.SerializationInfo info, SRà.StreamingContext context)
        {
            info.AddValue("contours", contours);
        }

        public Poly2List Contours
        {
            get
            {
                return contours;
            }
        }

        public int ContourCount
        {
            get
            {
                return contours.Count;
            }
        }

        /// <summary>
        /// Subtracts the area of every later contour from contour 0's area, so the result is a net
        /// area only when contour 0 is the outer boundary and the rest are holes. Example: an outer
        /// contour of 100 with holes of 20 and 5 gives 75. With no contours the result is 0.
        /// </summary>
        public double Area
        {
            get
            {
                if (contours == null || contours.Count < 1)
                {
                    return 0.0;
                }
                double num = contours[0].Area;
                for (int i = 1; i < contours.Count; i++)
                {
                    num -= contours[i].Area;
                }
                return num;
            }
        }

        public object Tag
        {
            get
            {
                return tag;
            }
            set
            {
                tag = value;
            }
        }

        /// <summary>
        /// Clips sub against all contours of ope, closes every result polygon and regroups the
        /// output. Counter-clockwise results that keep more than two points after cleanup become
        /// separate regions. Each clockwise result is added as a hole to every region it
        /// intersects, so one hole object can be shared by several regions. Returns null when the
        /// clip yields nothing, when no outer result survives, or when any exception is thrown,
        /// including for a null ope; the exception message is logged.
        /// </summary>
        public static System.Collections.Generic.List<Poly2Ex> ClipPoly2Ex(Poly2Clipper.OperationType type, Poly2Ex sub, Poly2Ex ope)
        {
            System.Collections.Generic.List<Poly2Ex> result;
            try
            {
                System.Collections.Generic.List<Poly2Ex> list = new System.Collections.Generic.List<Poly2Ex>();
                Poly2List poly2List = Poly2Clipper.Clip(type, sub, ope.Contours);
                if (poly2List == null || poly2List.Count < 1)
                {
                    result = null;
                }
                else
                {
                    Poly2List poly2List2 = new Poly2List();
                    foreach (Poly2 poly in poly2List)
                    {
                        poly.Closed = true;
                        if (poly.Winding == Util.WindingRule.CounterClockwise)
                        {
                            poly.RemoveUnnecessaryPoints();
                            if (poly.Points.Count > 2)
                            {
                                int num = poly2List2.Add(poly);
                            }
                        }
                    }
                    if (poly2List2.Count < 1)
                    {
                        result = null;
                    }
                    else
                    {
                        Poly2List poly2List3 = new Poly2List();
                        foreach (Poly2 poly2 in poly2List)
                        {
                            if (poly2.Winding == Util.WindingRule.Clockwise)
                            {
                                poly2.RemoveUnnecessaryPoints();
                                if (poly2.Points.Count > 2)
                                {
                                    poly2List3.Add(poly2);
                                }
                            }
                        }
                        foreach (Poly2 poly3 in poly2List2)
                        {
                            Poly2Ex poly2Ex = new Poly2Ex();
                            poly2Ex.AddPoly(poly3);
                            foreach (Poly2 poly4 in poly2List3)
                            {
                                // Overlap is tested with a second, intersection clip; a non-empty
                                // result means the hole belongs to this region.
                                Poly2List poly2List4 = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, poly3, poly4);
                                if (poly2List4 != null && poly2List4.Count > 0)
                                {
                                    poly2Ex.AddHole(poly4);
                                }
                            }
                            list.Add(poly2Ex);
                        }
                        result = list;
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(null, "裁剪出错啦！", ex.Message, LoggingType.Error);
                result = null;
            }
            return result;
        }

        private static System.Collections.Generic.List<Poly2Ex> UnionPair(Poly2Ex first, Poly2Ex second)
        {
            return Poly2Ex.ClipPoly2Ex(Poly2Clipper.OperationType.Union, first, second);
        }

        /// <summary>
        /// Copies the collection into a list and unions it. Returns an empty collection when the
        /// union returns null or throws.
        /// </summary>
        public static Poly2ExList Union(Poly2ExList toUnion2D)
        {
            try
            {
                Poly2ExList poly2ExList = new Poly2ExList();
                System.Collections.Generic.List<Poly2Ex> list = new System.Collections.Generic.List<Poly2Ex>();
                foreach (Poly2Ex item in toUnion2D)
                {
                    list.Add(item);
                }
                System.Collections.Generic.List<Poly2Ex> list2 = Poly2Ex.Union(list);
                if (list2 != null)
                {
                    foreach (Poly2Ex item2 in list2)
                    {
                        int num = poly2ExList.Add(item2);
                    }
                }
                return poly2ExList;
            }
            catch
            {
                return new Poly2ExList();
            }
        }

        /// <summary>
        /// An empty list yields a new empty list, and a single region is returned as the same list
        /// instance. Otherwise each region is rebuilt from cleaned clones of its contours, dropping
        /// contours with two points or fewer and regions whose first contour is a hole. Only the
        /// survivors are merged, and any exception yields an empty list.
        /// </summary>
        public static System.Collections.Generic.List<Poly2Ex> Union(System.Collections.Generic.List<Poly2Ex> toUnion2D)
        {
            System.Collections.Generic.List<Poly2Ex> result;
            try
            {
                if (toUnion2D.Count < 1)
                {
                    result = new System.Collections.Generic.List<Poly2Ex>();
                }
                else
                {
                    if (toUnion2D.Count == 1)
                    {
                        result = toUnion2D;
                    }
                    else
                    {
                        System.Collections.Generic.List<Poly2Ex> list = new System.Collections.Generic.List<Poly2Ex>();
                        foreach (Poly2Ex poly2Ex in toUnion2D)
                        {
                            Poly2Ex poly2Ex2 = new Poly2Ex();
                            foreach (Poly2 poly in poly2Ex.Contours)
                            {
                                Poly2 poly2 = poly.Clone() as Poly2;
                                if (poly2 != null)
                                {
                                    poly2.RemoveUnnecessaryPoints();
                                    if (poly2.Points.Count > 2)
                                    {
                                        // Every kept contour goes through AddContour, which marks
                                        // it closed and sets its winding to counter-clockwise.
                                        poly2Ex2.AddContour(poly2);
                                    }
                                }
                            }
                            if (poly2Ex2.ContourCount > 0 && !poly2Ex2.ContourIsHole(0))
                            {
                                list.Add(poly2Ex2);
                            }
                        }
                        // With only one usable region nothing is merged, and a new list holding
                        // the unmodified input regions is returned.
                        if (list.Count == 1)
                        {
                            result = new System.Collections.Generic.List<Poly2Ex>(toUnion2D);
                        }
                        else
                        {
                            System.Collections.Generic.List<Poly2Ex> list2 = new System.Collections.Generic.List<Poly2Ex>();
                            // Two regions are merged directly; if that clip returns null, the
                            // input list itself is returned.
                            if (list.Count == 2)
                            {
                                list2 = Poly2Ex.UnionPair(list[0], list[1]);
                                if (list2 == null)
                                {
                                    result = toUnion2D;
                                    return result;
                                }
                            }
                            else
                            {
                                // Greedy merge over clones: the first region is unioned with each
                                // later one until a union gives exactly one region. That partner
                                // is removed, the first region is overwritten with the union, and
                                // the search restarts. When nothing merges with the first region,
                                // it moves to the output. Example: with A, B and C, where only A
                                // and C overlap, A∪B gives two regions and A∪C gives one, so the
                                // list becomes [A∪C, B]; A∪C then fails with B and is output, and
                                // B follows.
                                System.Collections.Generic.List<Poly2Ex> list3 = new System.Collections.Generic.List<Poly2Ex>();
                                foreach (Poly2Ex poly2Ex3 in list)
                                {
                                    list3.Add(poly2Ex3.Clone() as Poly2Ex);
                                }
                                while (list3.Count > 0)
                                {
                                    Poly2Ex poly2Ex = list3[0];
                                    Poly2Ex objB = null;
                                    System.Collections.Generic.List<Poly2Ex> list4 = null;
                                    for (int i = 1; i < list3.Count; i++)
                                    {
                                        Poly2Ex objA = list3[i];
                                        list4 = Poly2Ex.UnionPair(poly2Ex, objA);
                                        // A null result counts as no merge, the same as a union
                                        // that leaves separate regions.
                                        if (list4 != null && list4.Count == 1)
                                        {
                                            poly2Ex = list3[0];
                                            objB = list3[i];
                                            break;
                                        }
                                    }
                                    if (objB == null)
                                    {
                                        list2.Add(poly2Ex);
                                        bool flag = list3.Remove(poly2Ex);
                                    }
                                    else
                                    {
                                        list3.Remove(objB);
                                        list3[0].CopyValuesFrom(list4[0]);
                                    }
                                }
                            }
                            // Rebuilds each result so that holes get clockwise winding through
                            // AddHole, while other contours are added unchanged.
                            System.Collections.Generic.List<Poly2Ex> list5 = new System.Collections.Generic.List<Poly2Ex>();
                            foreach (Poly2Ex poly2Ex4 in list2)
                            {
                                Poly2Ex poly2Ex5 = new Poly2Ex();
                                foreach (Poly2 poly3 in poly2Ex4.Contours)
                                {
                                    if (poly2Ex4.ContourIsHole(poly2Ex4.Contours.IndexOf(poly3)))
                                    {
                                        poly2Ex5.AddHole(poly3);
                                    }
                                    else
                                    {
                                        poly2Ex5.AddPoly(poly3);
                                    }
                                }
                                list5.Add(poly2Ex5);
                            }
                            result = list5;
                        }
                    }
                }
            }
            catch
            {
                result = new System.Collections.Generic.List<Poly2Ex>();
            }
            return result;
        }

        /// <summary>
        /// Closes the polygon and sets its winding to counter-clockwise, then stores it by
        /// reference, so the caller's object is changed.
        /// </summary>
        public void AddContour(Poly2 poly)
        {
            if (poly == null)
            {
                throw new BaseArgumentNullException("poly");
            }
            poly.Closed = true;
            poly.Winding = Util.WindingRule.CounterClockwise;
            int num = contours.Add(poly);
        }

        /// <summary>
        /// Works like AddContour but sets clockwise winding, which ContourIsHole reads as a hole.
        /// </summary>
        public void AddHole(Poly2 poly)
        {
            if (poly == null)
            {
                throw new BaseArgumentNullException("poly");
            }
            poly.Closed = true;
            poly.Winding = Util.WindingRule.Clockwise;
            contours.Add(poly);
        }

        /// <summary>
        /// Stores the polygon with its current closed state and winding.
        /// </summary>
        public void AddPoly(Poly2 poly)
        {
            if (poly == null)
            {
                throw new BaseArgumentNullException("poly");
            }
            contours.Add(poly);
        }

        /// <summary>
        /// Throws for an index outside 0 to ContourCount - 1.
        /// </summary>
        public bool ContourIsHole(int index)
        {
            this.CheckIndex(index);
            return contours[index].Winding == Util.WindingRule.Clockwise;
        }

        public System.Drawing.Drawing2D.GraphicsPath ToGraphicsPath()
        {
            System.Drawing.Drawing2D.GraphicsPath graphicsPath = new System.Drawing.Drawing2D.GraphicsPath();
            for (int i = 0; i < this.ContourCount; i++)
            {
                PointF[] points = Contours[i].Points.ToPointFs();
                if (this.ContourIsHole(i))
                {
                    Array.Reverse(points);
                }
                graphicsPath.AddPolygon(points);
            }
            return graphicsPath;
        }

        public void RemoveUnnecessaryPoints()
        {
            foreach (Poly2 poly in this.Contours)
            {
                poly.RemoveUnnecessaryPoints();
            }
        }

        public void Revert()
        {
            foreach (Poly2 poly in contours)
            {
                poly.Revert();
            }
        }

        /// <summary>
        /// Moves the region so the start of contour 0's longest edge sits at the origin, then
        /// rotates it by the negative of that edge's angle. Every distinct x-coordinate, merged
        /// within 0.001, becomes a cut position. For each pair of neighbouring cuts, one rectangle
        /// covering everything left of the lower cut and one covering everything right of the upper
        /// cut are subtracted; both reach 0.1 past the bounding box, so only the strip between the
        /// cuts remains. Contour 0 must exist.
        /// </summary>
        public DissectionResult2 Dissect()
        {
            Line2 longestEdge = contours[0].GetLongestEdge();
            Vector2 vector = new Vector2(longestEdge.p1);
            double angle = longestEdge.Angle;
            this.Translate(-vector);
            this.Rotate(Vector2.zeroVector, -angle);
            DoubleList doubleList = new DoubleList();
            foreach (Poly2 poly in contours)
            {
                foreach (Vector2 value in poly.Points)
                {
                    int num = doubleList.Add(value.x);
                }
            }
            doubleList.RemoveDuplicates(0.001);
            doubleList.Sort();
            Poly2List poly2List = new Poly2List();
            Poly2List poly2List2 = new Poly2List(2);
            BBox2 bbox = this.GetBBox();
            // Example: cuts at 0, 2 and 5 give two strips. For i = 0 only the right rectangle
            // starting at 2 is used; for i = 1 only the left rectangle ending at 2 is used. With
            // fewer than two distinct x-values no strip is made.
            for (int i = 0; i < doubleList.Count - 1; i++)
            {
                Poly2 poly2 = null;
                Poly2 poly3 = null;
                if (i != 0)
                {
                    poly2 = Poly2.CreateShapeRectangular(bbox.min.x - 0.1, bbox.min.y - 0.1, doubleList[i], bbox.max.y + 0.1);
                }
                if (poly2 != null)
                {
                    int num2 = poly2List2.Add(poly2);
                }
                if (i < doubleList.Count - 2)
                {
                    poly3 = Poly2.CreateShapeRectangular(doubleList[i + 1], bbox.min.y - 0.1, bbox.max.x + 0.1, bbox.max.y + 0.1);
                }
                if (poly3 != null)
                {
                    int num3 = poly2List2.Add(poly3);
                }
                // What remains of the whole region is cleaned and then split at vertices lying
                // inside edges before it is collected.
                Poly2List poly2List3 = Poly2Clipper.Clip(Poly2Clipper.OperationType.Difference, this, poly2List2);
                if (poly2List3 != null)
                {
                    poly2List3.RemoveInvalidPolygons();
                    poly2List3.RemoveUnnecessaryPoints();
                    bool flag = Poly2Splitter.Split(poly2List3);
                    poly2List.AddRange(poly2List3);
                }
                // The rectangle list is reused, so it is emptied before the next strip.
                poly2List2.Clear();
            }
            DissectionResult2 dissectionResult = new DissectionResult2(poly2List);
            dissectionResult.Optimize();
            // Both the pieces and the region itself are rotated back before they are translated,
            // which reverses the forward order.
            dissectionResult.Rotate(Vector2.zeroVector, angle);
            dissectionResult.Translate(vector);
            this.Rotate(Vector2.zeroVector, angle);
            this.Translate(vector);
            return dissectionResult;
        }

        public Poly2 this[int index]
        {
            get
            {
                this.CheckIndex(index);
                return contours[index];
            }
            set
            {
                // The new polygon is stored by reference, and its winding is not changed.
                this.CheckIndex(index);
                contours[index] = value;
            }
        }

        private void CheckIndex(int index)
        {
            if (index < 0)
            {
                throw new BaseArgumentOutOfRangeException("index", index, "contours的index不能小于0");
            }
            if (index >= this.ContourCount)
            {
                throw new BaseArgumentOutOfRangeException("index", index, "index不能大于等于contourCount");
            }
        }

        /// <summary>
        /// Holds the contour order that Area and ContourIsHole rely on.
        /// </summary>
        private Poly2List contours;
        /// <summary>
        /// Caller data; it is copied by the copy constructor but not by CopyValuesTo or
        /// serialization.
        /// </summary>
        private object tag;
    }
}
