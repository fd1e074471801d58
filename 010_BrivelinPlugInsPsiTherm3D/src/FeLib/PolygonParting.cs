/*
 * Gathers boundary polygons of a macro mesh and checks whether they form closed solids. Each
 * polygon is kept as a Solid whose corners are positions in m_lineSegments, which holds one Surf
 * per distinct mesh point. find_four_points must run after all add calls. In ortho mode it pairs
 * each polygon side with the reversed side of another polygon, and in both modes it records each
 * point's distinct successors. The checks and solveNoPolygonsAlgorithm read these results, and the
 * latter copies each group of edge-connected polygons into a new PolygonParting.
 */
using Brivelin.CyMath.Collections;
using Brivelin.PlugIns.PsiTherm3D.Mesh;
using System;
using System.Collections.Generic;
using System.Linq;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo.Collections;
namespace Brivelin.PlugIns.PsiTherm3D.FeLib
{
    class PolygonParting
    {
        /// <summary>
        /// One distinct mesh point: index1 indexes m_macroMesh.coords, index2 is its position in
        /// m_lineSegments (the constructor takes index2 first). notPolyPoints lists, once each, the
        /// local points that follow it along any polygon.
        /// </summary>
        internal class Surf
        {
            internal int index1;
            internal int index2;

            internal bool add_four_points;

            internal List<int> notPolyPoints =
                                     new List<int>();
            internal Surf(int index2, int index1)
            {
                this.index2 = index2;
                this.index1 = index1;
            }
        }

        /// <summary>
        /// A side running from mesh point index1 to index2 in solid1 and in reverse in solid2;
        /// add_four_points marks a pair that failed the plane test in find_four_points.
        /// </summary>
        internal class Edge
        {
            internal int index1;
            internal int index2;
            internal Solid solid1;
            internal Solid solid2;
            internal bool add_four_points;
            internal Edge(int index1, int index2,
                Solid solid1, Solid solid2)
            {
                this.index1 = index1;
                this.index2 = index2;
                this.solid1 = solid1;
                this.solid2 = solid2;
            }
        }

        /// <summary>
        /// One polygon: polyPoints are positions in m_lineSegments in polygon order, and
        /// edgeTypes[i] is the Edge on the side from corner i to corner i + 1 (wrapping), or null
        /// while unpaired.
        /// </summary>
        internal class Solid
        {
            internal int[] polyPoints;
            internal Edge[] edgeTypes;
            internal Plane m_polyPlane;
            internal MacroSolidSurface m_poly;
            internal Solid(int polyPoints)
            {
                this.polyPoints = new int[
                                    polyPoints];
                edgeTypes = new Edge[polyPoints];
                for (int i = 0; i < polyPoints; i++)
                {
                    (this.edgeTypes)[i] = null;
                }
            }
        }
        /// <summary>
        /// Set when any shared edge gets add_four_points; find_four_points never clears it, and
        /// isInvalid uses it to enable the unpaired-side check.
        /// </summary>
        internal bool m_cloned;
        internal bool m_orthoShapedSolids;
        internal MacroMesh m_macroMesh;
        internal List<Surf> m_lineSegments =
         new List<Surf>();
        internal List<Solid> m_polyPolys =
         new List<Solid>();
        internal List<Edge> m_nonCellLines =
          new List<Edge>();
        public PolygonParting(MacroMesh macroMesh,
            bool orthoShapedSolids)
        {
            m_orthoShapedSolids = orthoShapedSolids;
            m_macroMesh = macroMesh;
        }
        /// <summary>
        /// Linear search by mesh point index, returning the first Surf with that index1, or null.
        /// </summary>
        private Surf findSurf(int index)
        {
            foreach (Surf plvb in
                  m_lineSegments)
            {
                if (plvb.index1 == index)
                {
                    return plvb;
                }
            }
            return null;
        } 

        /// <summary>
        /// Newell's method: each side adds to the normal components, giving a vector whose length
        /// is twice the polygon area. Returns null below 1E-08, as for collinear or repeated
        /// corners. Example: square (0,0,0),(1,0,0),(1,1,0),(0,1,0) sums to (0, 0, 2), so the
        /// normal is (0, 0, 1) and the offset from the first corner is 0. Call it on the parting
        /// whose list the polygon's indices refer to.
        /// </summary>
        private Plane makePlane(Solid gpvc)
        {
            double dx, dy, dz;
            int u1 = gpvc.polyPoints.Length;
            double sumX = 0;
            dz = sumX;
            dy = sumX;
            dx = sumX;
            double sumSQ3 = sumX;
            double sumSQ2 = sumX;
            double sumSQ1 = sumX;
            for (int i = 0; i < u1; i++)
            {
                // Wrapping i2 to 0 includes the closing side from the last corner back to the
                // first.
                int i2 = i + 1;
                if (i2 >= u1)
                {
                    i2 = 0;
                }
                Vector3 coordYi = m_macroMesh.coords[
                    (m_lineSegments[
                    gpvc.polyPoints[i]]).index1].coord;
                Vector3 coordYi2 = m_macroMesh.coords[
                    (m_lineSegments[
                    gpvc.polyPoints[i2]]).index1].coord;
                sumSQ1 += (coordYi.y -
                    coordYi2.y) * (coordYi.z +
                        coordYi2.z);
                sumSQ2 += (coordYi.z -
                    coordYi2.z) * (coordYi.x +
                        coordYi2.x);
                sumSQ3 += (coordYi.x -
                    coordYi2.x) * (coordYi.y +
                        coordYi2.y);
                dx += coordYi.x;
                dy += coordYi.y;
                dz += coordYi.z;
            }
            double sumSQ = Util.Sqrt(sumSQ1 *
                  sumSQ1 +
                  sumSQ2 * sumSQ2 +
                  sumSQ3 * sumSQ3);
            if (!(sumSQ >= 1E-08))
                return null;
            Vector3 vec3E = new Vector3(
                sumSQ1 / sumSQ,
                sumSQ2 / sumSQ,
                sumSQ3 / sumSQ);

            double dotProd = vec3E.DotProduct(
                    m_macroMesh.coords[(m_lineSegments[
                    gpvc.polyPoints[0]]).index1].coord);
            return new Plane(vec3E, dotProd);
        }  

        /// <summary>
        /// In ortho mode a polygon for which GetPolygonPlane yields null is dropped and takes no
        /// part in any check. Each mesh index is mapped to its Surf, created on first use, and the
        /// polygon stores the local positions.
        /// </summary>
        public void add(MacroSolidSurface poly)
        {
            Solid solid = new Solid(
                poly.indexList.Length);
            solid.m_poly = poly;
            if (m_orthoShapedSolids)
            {
                solid.m_polyPlane = poly.
                  GetPolygonPlane(m_macroMesh);
                if (solid.m_polyPlane == null)
                    return;
            }
            int num1 = 0;
            foreach (int num3 in poly.indexList)
            {
                Surf plab = findSurf(num3);
                if (plab == null)
                {
                    plab = new Surf(m_lineSegments.Count,
                        num3);
                    m_lineSegments.Add(plab);
                }
                solid.polyPoints[num1] =
                    plab.index2;
                num1++;
            }
            m_polyPolys.Add(solid);
        } 

        /// <summary>
        /// Copies polygon plvc from parting gpvc, whose polyPoints index gpvc's list: each corner
        /// is traced back to its mesh index and then to this parting's Surf, so shared corners stay
        /// shared in the copy.
        /// </summary>
        public void add(PolygonParting gpvc,
            Solid plvc)
        {
            Solid plvc2 = new Solid(
                plvc.polyPoints.Length);
            plvc2.m_poly = plvc.m_poly;
            if (m_orthoShapedSolids)
            {
                plvc2.m_polyPlane = plvc.
                    m_polyPlane;
                // A missing plane is rebuilt from gpvc's points; an existing one is passed to new
                // Plane, so the copy holds its own Plane instance.
                if (plvc2.m_polyPlane == null)
                {
                    plvc2.m_polyPlane =
                        gpvc.makePlane(plvc);
                }
                else
                {
                    plvc2.m_polyPlane =
                        new Plane(plvc2.
                        m_polyPlane);
                }
            }
            int i = 0;
            foreach (int num2 in plvc.polyPoints)
            {
                int num3 = (gpvc.m_lineSegments[
                    num2]).index1;
                Surf plab =
                   findSurf(num3);
                if (plab == null)
                {
                    plab = new Surf(m_lineSegments.Count,
                        num3);
                    m_lineSegments.Add(plab);
                }
                plvc2.polyPoints[i] =
                    plab.index2;
                i++;
            }
            m_polyPolys.Add(plvc2);
        } 

        /// <summary>
        /// Shell sort with gaps count/2, count/4 and so on down to 1, putting polygons with more
        /// corners first; equal counts are not swapped. Example: corner counts 3, 5, 4 become 5, 4,
        /// 3.
        /// </summary>
        public void prepareForSolution()
        {
            int count = m_polyPolys.Count;
            for (int gap = count / 2; gap > 0; gap /= 2)
            {
                for (int i = gap; i < count; i++)
                {
                    for (int j = i - gap; j >= 0 &&
                        m_polyPolys[j].polyPoints.Length <
                        m_polyPolys[j + gap].polyPoints.Length;
                        j -= gap)
                    {
                        Solid p1 = m_polyPolys[j];
                        m_polyPolys[j] = m_polyPolys[j + gap];
                        m_polyPolys[j + gap] = p1;
                    }
                }
            }
        } 

        public void find_four_points()
        {
            // Successor lists are rebuilt on every call, so a repeated call does not add
            // duplicates.
            foreach (Surf plab in m_lineSegments)
            {
                plab.notPolyPoints.Clear();
            }
            if (m_orthoShapedSolids)
            {
                // A side i to i2 pairs with another polygon's side j to j + 1 only when that side
                // runs the other way, as between neighbouring faces of a consistently oriented
                // surface. Each side gets at most one partner, and sides already paired are
                // skipped on both polygons.
                m_nonCellLines = new List<Edge>();
                foreach (Solid plvc6 in m_polyPolys)
                {
                    for (int i = 0; i < plvc6
                        .polyPoints.Length; i++)
                    {
                        int i2 = (i + 1) % plvc6.polyPoints.Length;
                        if ((plvc6.edgeTypes)[i] != null)
                            continue;
                        int index = (m_lineSegments[plvc6.polyPoints[i]]).index1;
                        int index2 = (m_lineSegments[plvc6.polyPoints[i2]]).index1;
                        foreach (Solid gpvc in m_polyPolys)
                        {
                            // Stops scanning further polygons once this side has found its
                            // partner.
                            if (plvc6.edgeTypes[i] != null)
                            {
                                break;
                            }
                            if (gpvc.Equals(plvc6))
                                continue;
                            for (int j = 0; j < gpvc.polyPoints.Length; j++)
                            {
                                if (gpvc.edgeTypes[j] != null)
                                    continue;
                                int index3 = (j + 1) % gpvc.polyPoints.Length;
                                int index4 = (m_lineSegments[gpvc.polyPoints[j]]).index1;
                                int index5 = (m_lineSegments[gpvc.polyPoints[index3]]).index1;
                                if (index == index5 && index2 == index4)
                                {
                                    Edge plvb = new Edge(index, index2, plvc6, gpvc);
                                    m_nonCellLines.Add(plvb);
                                    plvc6.edgeTypes[i] = plvb;
                                    gpvc.edgeTypes[j] = plvb;
                                    // v1 is perpendicular to the shared edge and to the
                                    // neighbour's normal, so coordXi + v1 steps away from the edge
                                    // in the neighbour's plane. If GetDistance places that point
                                    // more than 1E-05 from this polygon's plane, the pair is
                                    // flagged. Both polygons need a plane here.
                                    Vector3 coordXi = m_macroMesh.coords[index].coord;
                                    Vector3 v1 = Vector3.CrossProduct(m_macroMesh.coords[index2].coord - coordXi, gpvc.m_polyPlane.Normal);
                                    Vector3 t1 = coordXi + v1;
                                    if (plvc6.m_polyPlane.GetDistance(t1) > 1E-05)
                                    {
                                        plvb.add_four_points = true;
                                        m_cloned = true;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                // Records each corner's successor once; the Surf inherits add_four_points from a
                // flagged edge only when that edge first adds the successor.
                foreach (Solid gpvd in m_polyPolys)
                {
                    for (int num5 = 0; num5 < gpvd.polyPoints.Length; num5++)
                    {
                        int num2 = (num5 + 1) % gpvd.polyPoints.Length;
                        Surf plab2 = m_lineSegments[gpvd.polyPoints[num5]];
                        if (!plab2.notPolyPoints.Contains(gpvd.polyPoints[num2]))
                        {
                            plab2.notPolyPoints.Add(gpvd.polyPoints[num2]);
                            if (gpvd.edgeTypes[num5] != null && gpvd.edgeTypes[num5].add_four_points)
                            {
                                plab2.add_four_points = true;
                            }
                        }
                    }
                }
                return;
            }
            // Outside ortho mode no sides are paired, so only successor lists are built and every
            // edgeTypes entry stays null.
            foreach (Solid gpvd2 in m_polyPolys)
            {
                for (int i4 = 0; i4 < gpvd2.polyPoints.Length; i4++)
                {
                    int num6 = (i4 + 1) % gpvd2.polyPoints.Length;
                    Surf plab3 = m_lineSegments[gpvd2.polyPoints[i4]];
                    if (!plab3.notPolyPoints.Contains(gpvd2.polyPoints[num6]))
                    {
                        plab3.notPolyPoints.Add(gpvd2.polyPoints[num6]);
                    }
                }
            }
        }

        /// <summary>
        /// Returns the first node that MeshGenerator3D.isSameCoord places at coord, or null.
        /// </summary>
        private static MeshNode findNode(Vector3 coord,
            BaseList<MeshNode> nodes)
        {
            foreach (MeshNode node in nodes)
            {
                if (MeshGenerator3D.isSameCoord(coord, node.coord))
                    return node;
            }
            return null;
        }

        /// <summary>
        /// Builds a temporary parting from the surfaces. Without ortho shapes only the successor
        /// check applies, because m_cloned is set only in ortho mode. With ortho shapes every side
        /// must also be paired, and no shared edge may pierce another polygon.
        /// </summary>
        public static bool hasInvalidSolids(MacroMesh macroMesh,
            List<MacroSolidSurface> surfaces,
            bool orthoShapedSolids)
        {
            if (!orthoShapedSolids)
            {
                PolygonParting parting =
                    new PolygonParting(macroMesh, false);
                foreach (MacroSolidSurface surface in surfaces)
                {
                    parting.add(surface);
                }
                parting.find_four_points();
                if (parting.isInvalid())
                    return true;
            }
            else
            {
                PolygonParting parting =
                    new PolygonParting(macroMesh, true);
                foreach (MacroSolidSurface surface in surfaces)
                {
                    parting.add(surface);
                }
                parting.find_four_points();
                if (parting.extra_point(true))
                    return true;
                if (parting.find_intersecting_edges())
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Returns true when a shared edge crosses the interior of a polygon other than its own
        /// two; polygons without a plane are skipped.
        /// </summary>
        public bool find_intersecting_edges()
        {
            foreach (Edge edge in m_nonCellLines)
            {
                RayXYZ ray = new RayXYZ(true,
                    m_macroMesh.coords[edge.index1].coord,
                    m_macroMesh.coords[edge.index2].coord);

                foreach (Solid solid in m_polyPolys)
                {
                    if (solid.m_polyPlane == null)
                        continue;
                    if (solid.Equals(edge.solid1) ||
                        solid.Equals(edge.solid2))
                        continue;

                    PlanePN plane = new PlanePN(
                        m_macroMesh.coords[(m_lineSegments[
                        solid.polyPoints[0]]).index1].coord,
                        solid.m_polyPlane.Normal);
                    Vector3 intersection = ray.InterSection(plane);
                    if (intersection == null)
                        continue;
                    // The crossing must lie on the edge, widened by 0.0001 at each end, measured
                    // as lambda against the ray's direction length.
                    double lambda = ray.GetLambdaInterSection(plane);
                    if (lambda > -0.0001 &&
                        lambda < ray.Dir.Length + 0.0001)
                    {
                        // Maps the polygon and the crossing into the plane's local frame, so the
                        // inside test runs in 2D on x and y.
                        Matrix34 matrix = plane.CreateInverseMatrix();
                        Poly3 poly3 = new Poly3();
                        foreach (int num11 in solid.polyPoints)
                        {
                            int num12 = (m_lineSegments[num11]).index1;
                            poly3.Points.Add(matrix.MultPoint(
                                m_macroMesh.coords[num12].coord));
                        }
                        Poly2 poly2 = new Poly2(poly3);
                        Vector3 transformed = matrix.MultPoint(intersection);
                        Vector2 pointXY = new Vector2(transformed.x, transformed.y);
                        bool onEdge = false;
                        // A crossing on any polygon side, within 0.0001, counts as touching rather
                        // than piercing and is ignored.
                        for (int i = 0; i < poly2.Points.Count; i++)
                        {
                            int i2 = (i + 1) % poly2.Points.Count;
                            if (Vector2.IsPointOnLine(pointXY,
                                poly2.Points[i], poly2.Points[i2], 0.0001))
                            {
                                onEdge = true;
                                break;
                            }
                        }
                        if (!onEdge)
                        {
                            // Cleanup can leave fewer than three points for a degenerate polygon,
                            // which then cannot contain the crossing.
                            poly2.RemoveDuplicates();
                            poly2.RemoveUnnecessaryPoints();
                            if (poly2.Points.Count >= 3)
                            {
                                if (poly2.IsPointInside(pointXY, true, false))
                                {
                                    return true;
                                }
                            }
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Same question as find_intersecting_edges, answered with a Line3 against each other
        /// polygon's stored plane. It skips polygons that hold both edge ends within 1E-05, and
        /// edges whose ends lie at equal distance from the plane, meaning they run parallel to it.
        /// </summary>
        public bool find_non_coplanar_edges()
        {
            foreach (Edge plb2 in this.m_nonCellLines)
            {
                Line3 line3 = new Line3(
                    this.m_macroMesh.
                    coords[plb2.index1].coord,
                    this.m_macroMesh.
                    coords[plb2.index2].coord);

                foreach (Solid solid in
                    this.m_polyPolys)
                {
                    if (((solid.m_polyPlane != null) &&
                            !solid.Equals(plb2.
                            solid1)) &&
                            !solid.Equals(plb2.
                            solid2))
                    {
                        double num6 = solid.m_polyPlane.
                            GetDistance(line3.p1);
                        double num7 = solid.m_polyPlane.
                            GetDistance(line3.p2);
                        if (Math.Abs(num6) < 1E-05 &&
                            Math.Abs(num7) < 1E-05)
                            continue;
                        if (!(Math.Abs(num6 - num7) < 1E-05))
                        {
                            IntersectionResult is3 = line3.
                                Intersection(solid.m_polyPlane);
                            // Only crossings on the segment count. A crossing at a polygon corner,
                            // per isSameCoord, is not a hit, and neither is one on the mapped
                            // outline within 1E-07.
                            if (is3.IsIntersecting &&
                                line3.OnLineSegment(
                                is3.Intersection3, 1E-05))
                            {
                                Vector3 tvf2;
                                Matrix4 l2 = solid.m_polyPlane.
                                       CreateInverseMatrix();
                                Vector2 pointXY;
                                Poly3 list3 = new Poly3();
                                foreach (int num11 in
                                    solid.polyPoints)
                                {
                                    int num12 = (this.
                                        m_lineSegments[num11]).index1;
                                    Vector3 j2 = (this.
                                        m_macroMesh.coords[num12].
                                        coord).Clone() as Vector3;
                                    list3.Points.Add(j2);
                                }
                                   
                                    bool found = false;
                                    
                                    foreach (Vector3 v3 in
                                        list3.Points)
                                    {
                                        if (MeshGenerator3D.isSameCoord(v3, is3.Intersection3))
                                        {
                                            found = true;
                                            break;
                                        }
                                    }
                                    if (!found)
                                    {
                                        list3.Transform(l2);
                                        Poly2 list2 = new Poly2(list3);
                                        list2.RemoveDuplicates();
                                        list2.RemoveUnnecessaryPoints();
                                        if (list2.Points.Count >= 3)
                                        {
                                            tvf2 = is3.Intersection3.Transformed(l2);
                                            pointXY = new Vector2(tvf2.x, tvf2.y);
                                            if (!list2.IsPointOfPoly(pointXY, 1E-07))
                                            {
                                                if (list2.IsPointInside(pointXY, true, false))
                                                {
                                                    return true;
                                                }
                                            }
                                        }
                                    }
                                
                            }
                        }
                    }
                }
              
            }
            return false;
        } 

        /// <summary>
        /// Fails when a point starts fewer than three distinct polygon sides. Example: a point used
        /// by only two polygons has at most two successors and fails. With add_four_points true,
        /// any polygon side left unpaired also fails.
        /// </summary>
        public bool extra_point(bool add_four_points)
        {
            foreach (Surf plab in this.m_lineSegments)
            {
                if (plab.notPolyPoints.Count < 3)
                {
                    return true;
                }
            }

            if (add_four_points)
            {
                foreach (Solid plvc5 in
                    m_polyPolys)
                {
                    for (int i = 0; i < plvc5
                        .edgeTypes.Length; i++)
                    {
                        if (plvc5.edgeTypes[i] == null)
                        {
                            return true;
                        }
                    }
                }
               
            }
            return false;
        } 

        /// <summary>
        /// The unpaired-side check applies only once find_four_points has flagged some edge.
        /// </summary>
        public bool isInvalid()
        {
            return extra_point(this.m_cloned);
        } 

        /// <summary>
        /// Returns the polygons across plvc's paired sides that are not in plvcl; a neighbour
        /// sharing two sides with plvc appears twice.
        /// </summary>
        private List<Solid> getLeftParents(
            Solid plvc, List<Solid> plvcl)
        {
            
            List<Solid> list =
                new List<Solid>();
            foreach (Edge plab in plvc.edgeTypes)
            {
                if (plab == null)
                    continue;
                if (plvc.Equals(plab.solid1))
                {
                    if (plvcl.Contains(
                        plab.solid2))
                        continue;
                    list.Add(plab.solid2);
                    continue;
                }
                if (plvcl.Contains(plab.solid1))
                    continue;
                list.Add(plab.solid1);
            }

            return list;
        }

        /// <summary>
        /// Breadth-first walk over paired sides: list collects every polygon reached and list2
        /// holds the latest frontier. The start polygon is added after its neighbours. The walk
        /// ends when a round finds nothing new or after m_polyPolys.Count rounds. Duplicates can
        /// remain, and the caller removes them with Distinct.
        /// </summary>
        private List<Solid> getLeftParents(
            Solid plvc)
        {
            List<Solid> list =
                new List<Solid>();
            List<Solid> list2 =
                this.getLeftParents(plvc, list);
            list.AddRange(list2);
            list.Add(plvc);
            int num = 0;
            while (num < this.m_polyPolys.Count)
            {
                List<Solid> list3 =
                        new List<Solid>();
                foreach (Solid gpvd in list2)
                {
                    List<Solid> list4 =
                        this.getLeftParents(gpvd, list);
                    list.AddRange(list4);
                    list3.AddRange(list4);
                }
              
                if (list3.Count < 1)
                {
                    break;
                }
                list2 = list3;
                num++;
            }
            return list;
        } 

        /// <summary>
        /// Splits the polygons into groups joined by paired sides, so find_four_points in ortho
        /// mode must run first; otherwise every group is one polygon and nothing is produced.
        /// Returns null for fewer than 4 polygons and an empty list when one group holds them all.
        /// Groups of more than 3 become partings, kept only when isInvalid is false. Example: 12
        /// polygons forming two separate cubes yield two partings of 6, if each passes.
        /// </summary>
        public List<PolygonParting> solveNoPolygonsAlgorithm()
        {
            if (this.m_polyPolys.Count < 4)
            {
                return null;
            }
            List<PolygonParting> list = new List<PolygonParting>();
            List<Solid> list2 = new List<Solid>(this.m_polyPolys);
            Solid gpvb = list2[0];
            int num = 0;
            do
            {
                List<Solid> list3 = this.getLeftParents(gpvb).Distinct().ToList();
                if (list3.Count == this.m_polyPolys.Count)
                {
                    return new List<PolygonParting>();
                }
                if (list3.Count > 3 && list3.Count < this.m_polyPolys.Count)
                {
                    PolygonParting plvb = new PolygonParting(this.m_macroMesh, true);
                    foreach (Solid plvc in list3)
                    {
                        plvb.add(this, plvc);
                    }
                    plvb.find_four_points();
                    if (!plvb.isInvalid())
                    {
                        list.Add(plvb);
                    }
                }
                // Removing the whole group from the pool ensures no polygon is examined as a start
                // twice.
                foreach (Solid plvc2 in list3)
                {
                    list2.Remove(plvc2);
                }
                // Once 3 or fewer polygons remain the loop ends, so such small leftovers are never
                // examined.
                if (list2.Count > 3)
                {
                    gpvb = list2[0];
                }
                else
                {
                    gpvb = null;
                }
                num++;
            }
            while (gpvb != null && num < this.m_polyPolys.Count);
            return list;
        }
    } 
} 
