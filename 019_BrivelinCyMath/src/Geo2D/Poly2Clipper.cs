using System;
using Brivelin.CyMath.Collections;
using Clipper2Lib;

namespace Brivelin.CyMath.Geo2D
{
    /// <summary>
    /// Boolean operations on polygons (intersection, union, difference, exclusive or), done by
    /// the Clipper2 library. The result is a flat list of closed loops: outer loops
    /// counter-clockwise, holes clockwise. Within each operand the non-zero rule decides what is
    /// inside, so overlapping polygons of one operand are taken together and clockwise holes of a
    /// Poly2Ex stay holes.
    /// </summary>
    public class Poly2Clipper
    {
        /// <summary>
        /// The boolean operation.
        /// </summary>
        public enum OperationType
        {
            Intersection,
            Union,
            Difference,
            Xor
        }

        /// <summary>
        /// Digits kept after the decimal point when coordinates go to the library's integer grid.
        /// </summary>
        private const int Precision = 8;

        public static Poly2List Clip(OperationType type, Poly2 subject, Poly2 clip)
        {
            return Clip(type, ToPaths(subject), ToPaths(clip));
        }

        public static Poly2List Clip(OperationType type, Poly2Ex subject, Poly2 clip)
        {
            return Clip(type, ToPaths(subject.Contours), ToPaths(clip));
        }

        public static Poly2List Clip(OperationType type, Poly2Ex subject, Poly2Ex clip)
        {
            return Clip(type, ToPaths(subject.Contours), ToPaths(clip.Contours));
        }

        public static Poly2List Clip(OperationType type, Poly2Ex subject, Poly2List clip)
        {
            return Clip(type, ToPaths(subject.Contours), ToPaths(clip));
        }

        public static Poly2List Clip(OperationType type, Poly2List subject, Poly2List clip)
        {
            return Clip(type, ToPaths(subject), ToPaths(clip));
        }

        /// <summary>
        /// The union of the polygons: overlapping ones become one outline.
        /// </summary>
        public static Poly2List UnifyPolygons(Poly2List polygons)
        {
            return Clip(OperationType.Union, ToPaths(polygons), new PathsD());
        }

        private static Poly2List Clip(OperationType type, PathsD subject, PathsD clip)
        {
            PathsD solution = Clipper.BooleanOp(ToClipType(type), subject, clip, FillRule.NonZero, Precision);
            Poly2List result = new Poly2List(solution.Count);
            foreach (PathD path in solution)
            {
                if (path.Count < 3)
                    continue;
                Vector2List points = new Vector2List(path.Count);
                foreach (PointD p in path)
                    points.Add(new Vector2(p.x, p.y));
                result.Add(new Poly2(points, true));
            }
            return result;
        }

        private static ClipType ToClipType(OperationType type)
        {
            switch (type)
            {
                case OperationType.Intersection:
                    return ClipType.Intersection;
                case OperationType.Union:
                    return ClipType.Union;
                case OperationType.Difference:
                    return ClipType.Difference;
                default:
                    return ClipType.Xor;
            }
        }

        private static PathsD ToPaths(Poly2List polys)
        {
            PathsD paths = new PathsD(polys.Count);
            foreach (Poly2 poly in polys)
                paths.Add(ToPath(poly));
            return paths;
        }

        private static PathsD ToPaths(Poly2 poly)
        {
            PathsD paths = new PathsD(1);
            paths.Add(ToPath(poly));
            return paths;
        }

        private static PathD ToPath(Poly2 poly)
        {
            PathD path = new PathD(poly.PointCount);
            foreach (Vector2 v in poly.Points)
                path.Add(new PointD(v.x, v.y));
            return path;
        }
    }
}
