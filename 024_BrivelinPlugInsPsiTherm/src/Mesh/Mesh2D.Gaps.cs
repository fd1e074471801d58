using System;
using System.Collections.Generic;
using A;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using DraraLio;
using DraraLio.FemMath;

namespace Brivelin.PlugIns.PsiTherm.Mesh
{
    internal partial class Mesh2D
    {
        /// <summary>
        /// Prepares the zones for meshing: each zone's element size (its MaxElementSize, else a
        /// fortieth of the detail's extent; never below a sixtieth of it, so a size given for the
        /// zoomed detail can't run the mesh into millions of nodes), and its rings: its contours
        /// with the corners of every other zone that lie on them, each piece divided into equal
        /// parts no longer than the smaller element size of the zones on it. Zones that share a
        /// border thus get the same points on it.
        /// </summary>
        protected void PrepareZones()
        {
            BBox2 all = null;
            foreach (MeshZone m in Modules)
            {
                m.OwnerMesh = this;
                BBox2 box = m.Box();
                if (box == null)
                {
                    continue;
                }
                if (all == null)
                {
                    all = new BBox2(box);
                }
                else
                {
                    all.min.x = Math.Min(all.min.x, box.min.x);
                    all.min.y = Math.Min(all.min.y, box.min.y);
                    all.max.x = Math.Max(all.max.x, box.max.x);
                    all.max.y = Math.Max(all.max.y, box.max.y);
                }
            }
            if (all == null)
            {
                return;
            }
            double size = Math.Max(all.max.x - all.min.x, all.max.y - all.min.y) / 40.0;
            List<Vector2> corners = new List<Vector2>();
            foreach (MeshZone m in Modules)
            {
                m.Size = Math.Max(m.ZoneProperties.MaxElementSize > mc_min_eele ? m.ZoneProperties.MaxElementSize : size, size / 1.5);
                foreach (Poly2Ex polygon in m.Polygons)
                {
                    foreach (Poly2 contour in polygon.Contours)
                    {
                        foreach (Vector2 corner in contour.Points)
                        {
                            corners.Add(corner);
                        }
                    }
                }
            }
            foreach (MeshZone m in Modules)
            {
                m.Rings.Clear();
                foreach (Poly2Ex polygon in m.Polygons)
                {
                    foreach (Poly2 contour in polygon.Contours)
                    {
                        List<Vector2> ring = new List<Vector2>();
                        int count = contour.Points.Count;
                        for (int i = 0; i < count; i++)
                        {
                            Vector2 a = contour.Points[i];
                            Vector2 b = contour.Points[(i + 1) % count];
                            double length = a.GetDistanceTo(b);
                            if (length < mc_tol_node)
                            {
                                continue;
                            }
                            List<double> stops = new List<double>();
                            stops.Add(0.0);
                            foreach (Vector2 c in corners)
                            {
                                double t = ((c.x - a.x) * (b.x - a.x) + (c.y - a.y) * (b.y - a.y)) / (length * length);
                                if (t * length > mc_tol_node && (1.0 - t) * length > mc_tol_node && MeshZone.SegmentDistance(c, a, b) < mc_tol_node)
                                {
                                    stops.Add(t);
                                }
                            }
                            stops.Sort();
                            stops.Add(1.0);
                            for (int s = 0; s + 1 < stops.Count; s++)
                            {
                                double piece = (stops[s + 1] - stops[s]) * length;
                                if (piece < mc_tol_node)
                                {
                                    continue;
                                }
                                Vector2 from = new Vector2(a.x + (b.x - a.x) * stops[s], a.y + (b.y - a.y) * stops[s]);
                                Vector2 to = new Vector2(a.x + (b.x - a.x) * stops[s + 1], a.y + (b.y - a.y) * stops[s + 1]);
                                double h = m.Size;
                                Vector2 middle = new Vector2((from.x + to.x) / 2, (from.y + to.y) / 2);
                                foreach (MeshZone other in Modules)
                                {
                                    if (!ReferenceEquals(other, m) && other.IsOnContour(middle))
                                    {
                                        h = Math.Min(h, other.Size);
                                    }
                                }
                                int parts = Math.Max(1, (int)Math.Ceiling(piece / h - 1e-09));
                                for (int k = 0; k < parts; k++)
                                {
                                    ring.Add(new Vector2(from.x + (to.x - from.x) * k / parts, from.y + (to.y - from.y) * k / parts));
                                }
                            }
                        }
                        if (ring.Count > 2)
                        {
                            m.Rings.Add(ring);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The border edges on which border edges of other elements lie, running the other way
        /// without being the same edge (a node of the neighbour inside the edge): each with those
        /// edges, where one end of the first lies inside the edge.
        /// </summary>
        private List<BorderEdgeSplit> FindSplitBorderEdges(List<MeshEdge> bordNodes)
        {
            List<BorderEdgeSplit> lines = new List<BorderEdgeSplit>();
            foreach (MeshEdge edge in bordNodes)
            {
                if (edge.Length < mc_eps_lin)
                {
                    continue;
                }
                List<MeshEdge> onEdge = new List<MeshEdge>();
                foreach (MeshEdge other in bordNodes)
                {
                    if (ReferenceEquals(other, edge) || ReferenceEquals(other.Element, edge.Element))
                    {
                        continue;
                    }
                    if (edge.OverlapsOpposite(other) && !edge.IsReverseOf(other, mc_tol_node))
                    {
                        onEdge.Add(other);
                    }
                }
                if (onEdge.Count == 0)
                {
                    continue;
                }
                onEdge.Sort((x, y) => edge.GetParameter(x.End).CompareTo(edge.GetParameter(y.End)));
                SortBorderLines(lines, new BorderEdgeSplit(edge, onEdge));
            }
            return lines;
        }

        /// <summary>
        /// Counts the elements that are too slender (longest edge over height at least limit, refined
        /// fewer than maxCountEleAtLine times); with withTransform their longest edges are bisected
        /// (with the neighbours across them) and the mesh is linked again.
        /// </summary>
        private int GetInfoTriangles(List<MeshElement> elements, bool withTransform, double limit, int maxCountEleAtLine)
        {
            List<MeshEdge> longest = GetLongestEdges(elements, limit, maxCountEleAtLine);
            if (withTransform && longest.Count > 0)
            {
                List<MeshElement> created = new List<MeshElement>();
                List<MeshElement> touched = new List<MeshElement>();
                foreach (MeshEdge edge in longest)
                {
                    MeshElement.Refine(edge, created, touched);
                }
                elements.AddRange(created);
                AssignElementsToModules();
                LinkNodes(Elements);
            }
            return longest.Count;
        }

        /// <summary>
        /// Hands the mesh on to 015's FEM solver: the nodes, one material a zone (its conductivity,
        /// x and y where it is orthotropic), the elements as triangles and the border edges with the
        /// boundary lines of the calculation (Boundaries for the psi value, SubBoundaries for the f
        /// value; edges on none are adiabatic).
        /// </summary>
        private HeatConduction2D CreateHeatConduction(SolverValue detail, bool lettering, out List<MeshEdge> borderNodes)
        {
            borderNodes = new List<MeshEdge>();
            AssignElementsToModules();
            LinkNodes(Elements);
            int triangles = ReferenceNodes(borderNodes);
            HeatConduction2D heat = new HeatConduction2D(StiffnessMatrixBase.SolverType.solv_default);
            heat.ExternStep001_Init(Knoten.Count, triangles, Modules.Count, borderNodes.Count);
            heat.ExternStep001_InitBoundaryTable();
            foreach (MeshNode node in Knoten)
            {
                heat.ExternStep002_SetNodeCoord(node.Index + 1, node.X, node.Y);
            }
            int index = 1;
            for (int i = 0; i < Modules.Count; i++)
            {
                MeshZone m = Modules[i];
                if (m.ZoneProperties.IsOrthotropic)
                {
                    heat.ExternStep003_SetMaterial(i + 1, m.ZoneProperties.Lambda, m.ZoneProperties.LambdaY);
                }
                else
                {
                    heat.ExternStep003_SetMaterial(i + 1, m.ZoneProperties.LambdaMaterial);
                }
                foreach (MeshElement element in m.Elements)
                {
                    SetElement(heat, i + 1, ref index, element, detail, false);
                }
            }
            SetBoundaries(detail == SolverValue.FValue ? SubBoundaries : Boundaries, heat, borderNodes, lettering);
            return heat;
        }
    }
}
