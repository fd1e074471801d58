using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;

namespace A
{
    /// <summary>
    /// Plane geometry helpers of the stair math: point lists cleaned of repeated points, angles,
    /// parallel lines, points on segments.
    /// </summary>
    internal static class StairGeometry
    {
        /// <summary>
        /// The points without those within distance of their predecessor, and without middle
        /// points where the line turns by less than direction (sine of the turn). dimension 2: x, y.
        /// </summary>
        public static Vector2List SimplifyPoints(int dimension, Vector2List points, double distance, double direction)
        {
            Vector2List result = RemoveRepeatedPoints(dimension, points, distance);
            for (int i = result.Count - 2; i > 0; i--)
            {
                if (Math.Abs(TurnSine(result[i - 1], result[i], result[i + 1])) < direction && (result[i].x - result[i - 1].x) * (result[i + 1].x - result[i].x) + (result[i].y - result[i - 1].y) * (result[i + 1].y - result[i].y) > 0.0)
                {
                    result.RemoveAt(i);
                }
            }
            return result;
        }

        /// <summary>
        /// The points without those within tolerance of their predecessor.
        /// </summary>
        public static Vector2List RemoveRepeatedPoints(int dimension, Vector2List points, double tolerance)
        {
            if (points == null)
            {
                return null;
            }
            Vector2List result = new Vector2List();
            foreach (Vector2 point in points)
            {
                if (result.Count == 0 || result[result.Count - 1].GetDistanceTo(point) > tolerance)
                {
                    result.Add(new Vector2(point));
                }
            }
            return result;
        }

        /// <returns>The angle of (dx, dy) in radians.</returns>
        public static double Angle(double dy, double dx)
        {
            return Math.Atan2(dy, dx);
        }

        /// <returns>The sine of the turn from p1→p2 to p2→p3 (left positive); 0 for a point pair.</returns>
        public static double TurnSine(Vector2 p1, Vector2 p2, Vector2 p3)
        {
            Vector2 a = p2 - p1;
            Vector2 b = p3 - p2;
            if (a.Length < 1E-12 || b.Length < 1E-12)
            {
                return 0.0;
            }
            a = Vector2.Normalize(a);
            b = Vector2.Normalize(b);
            return a.x * b.y - a.y * b.x;
        }

        /// <summary>
        /// The line moved parallel by offset (to its left for positive values) into result; false
        /// for a line of no length.
        /// </summary>
        public static bool TryOffsetLine(Line2 line, double offset, ref Line2 result)
        {
            Vector2 dir = line.p2 - line.p1;
            if (dir.Length < 1E-12)
            {
                return false;
            }
            dir = Vector2.Normalize(dir);
            Vector2 shift = new Vector2(-dir.y * offset, dir.x * offset);
            result = new Line2(line.p1 + shift, line.p2 + shift);
            return true;
        }

        public static bool TryOffsetSegment(WalkingLineSegment line, double offset, ref WalkingLineSegment result)
        {
            Line2 moved = null;
            if (!TryOffsetLine(line, offset, ref moved))
            {
                return false;
            }
            bool usable = line.Active;
            result = new WalkingLineSegment(moved.p1, moved.p2);
            result.Active = usable;
            return true;
        }

        /// <summary>
        /// Moves the line parallel by offset (to its left for positive values).
        /// </summary>
        public static void OffsetLine(Line2 line, double offset)
        {
            Line2 moved = null;
            if (TryOffsetLine(line, offset, ref moved))
            {
                line.p1 = moved.p1;
                line.p2 = moved.p2;
            }
        }

        /// <returns>True if the point lies on the segment within tolerance.</returns>
        public static bool IsOnSegment(Vector2 point, Line2 segment, double tolerance)
        {
            return IsOnSegment(point, segment.p1, segment.p2, tolerance);
        }

        public static bool IsOnSegment(Vector2 point, Vector2 start, Vector2 end, double tolerance)
        {
            Vector2 d = end - start;
            double length2 = d.x * d.x + d.y * d.y;
            if (length2 < 1E-24)
            {
                return point.GetDistanceTo(start) <= tolerance;
            }
            double t = ((point.x - start.x) * d.x + (point.y - start.y) * d.y) / length2;
            t = Math.Max(0.0, Math.Min(1.0, t));
            return point.GetDistanceTo(new Vector2(start.x + t * d.x, start.y + t * d.y)) <= tolerance;
        }

        /// <summary>
        /// Puts the two values in ascending order.
        /// </summary>
        public static void SortAscending(ref double low, ref double high)
        {
            if (low > high)
            {
                double swap = low;
                low = high;
                high = swap;
            }
        }

        /// <summary>
        /// The piece of the point list at its first (index 0) or last point, from there to the next
        /// (previous) point at least minLength away; null if there is none.
        /// </summary>
        public static Line2 GetEndLine(Vector2List points, int index, double minLength)
        {
            if (points == null || points.Count < 2)
            {
                return null;
            }
            if (index <= 0)
            {
                for (int i = 1; i < points.Count; i++)
                {
                    if (points[0].GetDistanceTo(points[i]) >= minLength)
                    {
                        return new Line2(points[0], points[i]);
                    }
                }
                return null;
            }
            for (int i = index - 1; i >= 0; i--)
            {
                if (points[index].GetDistanceTo(points[i]) >= minLength)
                {
                    return new Line2(points[i], points[index]);
                }
            }
            return null;
        }
    }
}
