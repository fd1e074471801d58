using System;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    /// <summary>
    /// The detail's zone outlines the tools snap to (in no file; written from its callers, the
    /// extend tools; ToolRectangleEx's PolygonFinder.GetPolygons/SnapToCurve are the same calls).
    /// </summary>
    internal static class LocationHelper
    {
        /// <summary>Fills the list anew with the contours of the detail's zones.</summary>
        internal static void ToPoly2List(Poly2List list, BaseObjectCollList objects)
        {
            list.Clear();
            foreach (object obj in objects)
            {
                ISuperElement zone = obj as ISuperElement;
                if (zone == null || zone.BoundPolys == null)
                {
                    continue;
                }
                foreach (Poly2Ex boundPoly in zone.BoundPolys)
                {
                    foreach (Poly2 contour in boundPoly.Contours)
                    {
                        list.Add(contour);
                    }
                }
            }
        }

        /// <summary>
        /// The point of the polygons' outlines nearest to the point within the snap radius of the
        /// view (a corner before an edge), or null when none lies within it.
        /// </summary>
        internal static Vector2 GetClosetPointByMultiplePoly2List_InViewMapC(IViewMap viewMap, PsiDetailElement detail, Poly2List polys, Vector3 point)
        {
            double radius = Tool.GetSnapRadiusWC(point, viewMap as ViewMapGeo);
            Vector2 p = new Vector2(point.x, point.y);
            Vector2 corner = null, onEdge = null;
            double cornerDist = radius, edgeDist = radius;
            foreach (Poly2 poly in polys)
            {
                int n = poly.Points.Count;
                for (int i = 0; i < n; i++)
                {
                    Vector2 a = poly.Points[i];
                    Vector2 b = poly.Points[(i + 1) % n];
                    double dist = (a - p).Length;
                    if (dist <= cornerDist)
                    {
                        corner = a;
                        cornerDist = dist;
                    }
                    Vector2 foot = NearestPointOnSegment(a, b, p);
                    dist = (foot - p).Length;
                    if (dist <= edgeDist)
                    {
                        onEdge = foot;
                        edgeDist = dist;
                    }
                }
            }
            if (corner != null)
            {
                return new Vector2(corner.x, corner.y);
            }
            return onEdge;
        }

        /// <summary>The point of the segment a-b nearest to p (the foot of the perpendicular, kept between the ends).</summary>
        internal static Vector2 NearestPointOnSegment(Vector2 a, Vector2 b, Vector2 p)
        {
            double dx = b.x - a.x, dy = b.y - a.y, len2 = dx * dx + dy * dy;
            double t = len2 > 0.0 ? Math.Max(0.0, Math.Min(1.0, ((p.x - a.x) * dx + (p.y - a.y) * dy) / len2)) : 0.0;
            return new Vector2(a.x + t * dx, a.y + t * dy);
        }
    }
}
