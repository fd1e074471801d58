/*
 * Splits closed polygons at any vertex that lies strictly inside one of their edges.
 * MarkSplitPoint finds the first such vertex and stores on it, through its Tag, a cutting line
 * through the vertex perpendicular to that edge. SplitAtMarkedPoint then sorts the contour's
 * points to either side of that line, putting the marked vertex into both pieces. SplitRecursive
 * repeats this on the new pieces, and Split(Poly2List) replaces each polygon that split with its
 * pieces in the same list.
 */
using System;
using Brivelin.CyMath.Collections;

namespace Brivelin.CyMath.Geo2D
{
    /// <summary>
    /// 拆分多边形
    /// </summary>
    public sealed class Poly2Splitter
    {
        /// <summary>
        /// Returns true if any polygon was split. Originals are removed after the loop, because the
        /// list can't change while it is being enumerated, and the pieces are appended at its end.
        /// </summary>
        public static bool Split(Poly2List contours)
        {
            Poly2List poly2List = new Poly2List(contours.Count);
            Poly2List poly2List2 = new Poly2List();
            foreach (Poly2 poly in contours)
            {
                Poly2List poly2List3 = new Poly2List();
                if (Poly2Splitter.SplitRecursive(poly, poly2List3))
                {
                    poly2List.Add(poly);
                    poly2List2.AddRange(poly2List3);
                }
            }
            foreach (Poly2 item in poly2List)
            {
                contours.Remove(item);
            }
            contours.AddRange(poly2List2);
            return poly2List.Count > 0 || poly2List2.Count > 0;
        }

        /// <summary>
        /// Returns the pieces, or null when no vertex lies inside an edge.
        /// </summary>
        public static Poly2List Split(Poly2 contour)
        {
            Poly2List poly2List = new Poly2List();
            Poly2List result;
            if (Poly2Splitter.SplitRecursive(contour, poly2List))
            {
                result = poly2List;
            }
            else
            {
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Pieces are appended to the list. Only the last two pieces are split again, and a piece
        /// that splits further is replaced by its sub-pieces. A split that yields fewer than two pieces
        /// still reports success.
        /// </summary>
        private static bool SplitRecursive(Poly2 contour, Poly2List pieces)
        {
            bool result;
            // Recursion ends at a contour in which no vertex lies inside an edge.
            if (Poly2Splitter.MarkSplitPoint(contour))
            {
                bool flag = Poly2Splitter.SplitAtMarkedPoint(contour, pieces);
                if (flag)
                {
                    if (pieces.Count >= 2)
                    {
                        // Both pieces are captured before recursing, because the recursive calls
                        // append to the same list; each is removed afterwards only if it split
                        // further.
                        Poly2 poly = pieces[pieces.Count - 1];
                        Poly2 poly2 = pieces[pieces.Count - 2];
                        bool flag2 = Poly2Splitter.SplitRecursive(poly, pieces);
                        bool flag3 = Poly2Splitter.SplitRecursive(poly2, pieces);
                        if (flag2)
                        {
                            pieces.Remove(poly);
                        }
                        if (flag3)
                        {
                            pieces.Remove(poly2);
                        }
                    }
                }
                result = flag;
            }
            else
            {
                result = false;
            }
            return result;
        }

        /// <summary>
        /// Tests every vertex against every edge. A vertex qualifies when it is collinear with the
        /// edge and its parameter along the edge lies strictly between 1e-5 and 0.99999, which
        /// excludes the edge's own endpoints at 0 and 1. The cutting line starts at the vertex and
        /// runs along the edge's perpendicular. The input vertex itself is changed, since its Tag
        /// is set.
        /// </summary>
        private static bool MarkSplitPoint(Poly2 contour)
        {
            foreach (Line2 line in contour.GetEdges())
            {
                foreach (Vector2 vector in contour.Points)
                {
                    if (vector.GetLocation(line.p1, line.p2) == Util.VectorSide.Collinear)
                    {
                        double num;
                        if (line.OnLineSegment(vector, 1E-05, out num) && num > 1E-05 && num < 0.99999)
                        {
                            Vector2 vector2 = line.PerpendicularDirection();
                            vector.Tag = new Line2(vector, vector + vector2);
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// The first vertex with a Tag becomes the split point, and its line becomes the divider;
        /// left-side points go to poly and right-side points to poly2.
        /// </summary>
        private static bool SplitAtMarkedPoint(Poly2 contour, Poly2List pieces)
        {
            Vector2 vector = null;
            Line2 line = null;
            foreach (Vector2 vector2 in contour.Points)
            {
                if (vector2.Tag != null)
                {
                    vector = vector2;
                    line = (vector2.Tag as Line2);
                    break;
                }
            }
            if (vector != null && line != null)
            {
                Poly2 poly = new Poly2();
                Poly2 poly2 = new Poly2();
                bool flag = false;
                foreach (Vector2 vector3 in contour.Points)
                {
                    // The marked vertex is added to both pieces as untagged clones and flips the
                    // side, so the walk continues in the other piece.
                    if (ReferenceEquals(vector3, vector))
                    {
                        Vector2 vector4 = (Vector2)vector3.Clone();
                        vector4.Tag = null;
                        if (flag)
                        {
                            int num = poly.Points.Add(vector4);
                            int num2 = poly2.Points.Add((Vector2)vector4.Clone());
                            flag = false;
                        }
                        else
                        {
                            int num3 = poly2.Points.Add(vector4);
                            int num4 = poly.Points.Add((Vector2)vector4.Clone());
                            flag = true;
                        }
                    }
                    else
                    {
                        switch (vector3.GetLocation(line.p1, line.p2))
                        {
                            // A collinear point stays on the side the walk is currently on. When
                            // it is the first point, the side is taken from whether the second
                            // point lies left of the line.
                            case Util.VectorSide.Collinear:
                                if (ReferenceEquals(vector3, contour.Points[0]))
                                {
                                    flag = line.OnLeftSide(contour.Points[1]);
                                }
                                if (flag)
                                {
                                    int num5 = poly.Points.Add((Vector2)vector3.Clone());
                                    flag = true;
                                }
                                else
                                {
                                    int num6 = poly2.Points.Add((Vector2)vector3.Clone());
                                    flag = false;
                                }
                                break;
                            case Util.VectorSide.LeftSide:
                                poly.Points.Add((Vector2)vector3.Clone());
                                flag = true;
                                break;
                            case Util.VectorSide.RightSide:
                                poly2.Points.Add((Vector2)vector3.Clone());
                                flag = false;
                                break;
                        }
                    }
                }
                poly.Closed = true;
                poly2.Closed = true;
                // Pieces that are invalid or have near-zero area are dropped.
                if (poly.IsValid)
                {
                    if (!Util.NearZero(poly.Area))
                    {
                        int num7 = pieces.Add(poly);
                    }
                }
                if (poly2.IsValid)
                {
                    if (!Util.NearZero(poly2.Area))
                    {
                        pieces.Add(poly2);
                    }
                }
                return true;
            }
            return false;
        }
    }
}
