using System;
using System.Collections.Generic;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.Mesh;

namespace A
{
    /// <summary>
    /// A material zone of the detail in its mesh: the zone's properties ZoneProperties, its polygons Polygons, the
    /// polygon of the module part it was cut from OriginalPolygon (null for a plain zone), the element Element it
    /// comes from, the mesh OwnerMesh it belongs to, its border edges BorderEdges, nodes Nodes and elements Elements, the
    /// distance JoinDistance below which its border nodes are joined with a neighbour's, and its element
    /// size. The mesh sets the zone's contours with the points of its neighbours and its border
    /// division (Rings) before the zone is meshed.
    /// </summary>
    internal class MeshZone
    {
        public SuperElementBaseProperties ZoneProperties;
        public Poly2ExList Polygons;
        public Poly2Ex OriginalPolygon;
        public object Element;
        public Mesh2D OwnerMesh;
        public List<MeshEdge> BorderEdges = new List<MeshEdge>();
        public List<MeshNode> Nodes = new List<MeshNode>();
        public List<MeshElement> Elements = new List<MeshElement>();
        public double JoinDistance = 10.0 * Mesh2D.mc_tol_node;
        internal double Size;
        internal List<List<Vector2>> Rings = new List<List<Vector2>>();
        /// <summary>The zone's material (its super element's), the heat flows the window cavity model of the calculation sets, and its interfaces to neighbouring zones (none in this version).</summary>
        internal object Material { get { return ZoneProperties != null ? ZoneProperties.Material : null; } }
        internal double HeatFlow;
        internal double ConvectionHeatFlow;
        internal List<Brivelin.PlugIns.PsiTherm.Elements.IAreaInterfaceHeatElement> InterfaceHeatElements = new List<Brivelin.PlugIns.PsiTherm.Elements.IAreaInterfaceHeatElement>();
        private HashSet<int> cells = new HashSet<int>();

        public MeshZone(SuperElementBaseProperties props, Poly2ExList polygons, object element, Mesh2D mesh)
        {
            ZoneProperties = props;
            Polygons = polygons;
            Element = element;
            OwnerMesh = mesh;
            Size = props.MaxElementSize;
        }

        public MeshZone(SuperElementBaseProperties props, Poly2ExList polygons, Poly2Ex original, object element, Mesh2D mesh)
            : this(props, polygons, element, mesh)
        {
            OriginalPolygon = original;
        }

        public SuperElementBaseProperties SuperProps
        {
            get { return ZoneProperties; }
        }

        /// <summary>A part cut from a module symbol (it keeps the symbol's polygon OriginalPolygon).</summary>
        public bool IsModulePart
        {
            get { return OriginalPolygon != null; }
        }

        public void Transform(Matrix4 matrix)
        {
            foreach (Poly2Ex polygon in Polygons)
            {
                polygon.Transform(matrix);
            }
            if (OriginalPolygon != null)
            {
                OriginalPolygon.Transform(matrix);
            }
        }

        /// <summary>
        /// Meshes the zone into triangles: the points of its rings (its contours with their border
        /// division) and a grid of inner points of the element size, joined by a Delaunay
        /// triangulation; the triangles whose centre lies in the zone are its elements. Nodes are
        /// the mesh's nodes, so zones that share a border share its nodes.
        /// </summary>
        public void Triangulate(List<MeshElement> elements)
        {
            Elements.Clear();
            Nodes.Clear();
            List<Vector2> points = new List<Vector2>();
            List<bool> onRing = new List<bool>();
            foreach (List<Vector2> ring in Rings)
            {
                foreach (Vector2 p in ring)
                {
                    points.Add(p);
                    onRing.Add(true);
                }
            }
            BBox2 box = Box();
            if (box == null || points.Count < 3)
            {
                return;
            }
            double size = Size > Mesh2D.mc_min_eele ? Size : Math.Max(box.max.x - box.min.x, box.max.y - box.min.y) / 10.0;
            int nx = (int)Math.Ceiling((box.max.x - box.min.x) / size - 1e-09);
            int ny = (int)Math.Ceiling((box.max.y - box.min.y) / size - 1e-09);
            for (int i = 0; i < nx; i++)
            {
                for (int j = 0; j < ny; j++)
                {
                    Vector2 p = new Vector2(box.min.x + (i + 0.5) * (box.max.x - box.min.x) / nx, box.min.y + (j + 0.5) * (box.max.y - box.min.y) / ny);
                    if (Contains(p) && RingDistance(p) > 0.45 * size)
                    {
                        points.Add(p);
                        onRing.Add(false);
                    }
                }
            }

            MeshNode[] nodes = new MeshNode[points.Count];
            foreach (int[] t in Delaunay(points))
            {
                Vector2 a = points[t[0]], b = points[t[1]], c = points[t[2]];
                double area = 0.5 * ((b.x - a.x) * (c.y - a.y) - (b.y - a.y) * (c.x - a.x));
                if (Math.Abs(area) < Mesh2D.mc_eps_lin || !Contains(new Vector2((a.x + b.x + c.x) / 3, (a.y + b.y + c.y) / 3)))
                {
                    continue;
                }
                int[] order = area > 0 ? t : new[] { t[0], t[2], t[1] };
                MeshNode[] corner = new MeshNode[3];
                for (int k = 0; k < 3; k++)
                {
                    int idx = order[k];
                    if (nodes[idx] == null)
                    {
                        nodes[idx] = GetNode(points[idx]);
                        if (onRing[idx])
                        {
                            nodes[idx].Zone = this;
                        }
                    }
                    corner[k] = nodes[idx];
                }
                MeshElement element = new MeshElement(this,
                    new MeshEdge(corner[0], corner[1], corner[0].DistanceTo(corner[1])),
                    new MeshEdge(corner[1], corner[2], corner[1].DistanceTo(corner[2])),
                    new MeshEdge(corner[2], corner[0], corner[2].DistanceTo(corner[0])));
                element.Area = Math.Abs(area);
                Elements.Add(element);
                elements.Add(element);
            }
            RebuildBorder();
        }

        /// <summary>The node of the mesh at point (a new one where there is none), a node of this zone.</summary>
        public MeshNode GetNode(Vector2 point)
        {
            MeshNode node = new MeshNode(point.x, point.y);
            if (OwnerMesh != null)
            {
                node = OwnerMesh.GetOrAddNode(node);
            }
            if (!Nodes.Contains(node))
            {
                Nodes.Add(node);
            }
            return node;
        }

        /// <summary>Marks the cell (u, v) of the zone's grid of element size as taken.</summary>
        public void MarkCell(int indexU, int indexV)
        {
            cells.Add(CellIndex(indexU, indexV));
        }

        /// <summary>The number of cells of element size along the axis (0: x, 1: y) of the zone's box.</summary>
        public int CellCount(int axis)
        {
            BBox2 box = Box();
            if (box == null || Size < Mesh2D.mc_min_eele)
            {
                return 0;
            }
            double extent = axis == 0 ? box.max.x - box.min.x : box.max.y - box.min.y;
            return Math.Max(1, (int)Math.Ceiling(extent / Size - 1e-09));
        }

        public int CellIndex(int indexU, int indexV)
        {
            return indexU * CellCount(1) + indexV;
        }

        /// <summary>
        /// The border edges and nodes of the zone's elements, found again; edges running the other
        /// way between the same nodes inside the zone are linked as twins.
        /// </summary>
        public void RebuildBorder()
        {
            BorderEdges.Clear();
            Nodes.Clear();
            Dictionary<Tuple<MeshNode, MeshNode>, MeshEdge> byNodes = new Dictionary<Tuple<MeshNode, MeshNode>, MeshEdge>();
            foreach (MeshElement element in Elements)
            {
                foreach (MeshEdge edge in element.Edges)
                {
                    byNodes[Tuple.Create(edge.Start, edge.End)] = edge;
                    if (!Nodes.Contains(edge.Start))
                    {
                        Nodes.Add(edge.Start);
                    }
                }
            }
            foreach (MeshElement element in Elements)
            {
                foreach (MeshEdge edge in element.Edges)
                {
                    MeshEdge other;
                    if (byNodes.TryGetValue(Tuple.Create(edge.End, edge.Start), out other))
                    {
                        edge.Twin = other;
                        other.Twin = edge;
                    }
                    else
                    {
                        BorderEdges.Add(edge);
                    }
                }
            }
        }

        /// <summary>
        /// Bisects the elements whose longest edge is more than twice the element size (with their
        /// neighbours across it, so the mesh stays joined), at most five times.
        /// </summary>
        public void BisectLongElements()
        {
            if (Size < Mesh2D.mc_min_eele)
            {
                return;
            }
            for (int pass = 0; pass < 5; pass++)
            {
                List<MeshEdge> longEdges = new List<MeshEdge>();
                foreach (MeshElement element in Elements)
                {
                    MeshEdge longest = element.Edges[0];
                    foreach (MeshEdge edge in element.Edges)
                    {
                        if (edge.Length > longest.Length)
                        {
                            longest = edge;
                        }
                    }
                    if (longest.Length > 2.0 * Size)
                    {
                        longEdges.Add(longest);
                    }
                }
                if (longEdges.Count == 0)
                {
                    break;
                }
                List<MeshElement> created = new List<MeshElement>();
                List<MeshElement> touched = new List<MeshElement>();
                foreach (MeshEdge edge in longEdges)
                {
                    MeshElement.Refine(edge, created, touched);
                }
                foreach (MeshElement element in created)
                {
                    MeshZone owner = element.Owner as MeshZone;
                    if (owner != null)
                    {
                        owner.Elements.Add(element);
                    }
                    if (OwnerMesh != null)
                    {
                        OwnerMesh.Elements.Add(element);
                    }
                }
            }
            RebuildBorder();
        }

        /// <summary>
        /// Smooths the zone's inner nodes (neither on a contour nor fixed): each moves to the mean
        /// of its neighbours where no element of it turns over, up to the given number of passes or
        /// until no node moves more than tolerance times the element size.
        /// </summary>
        public void Smooth(int passes, double tolerance)
        {
            Dictionary<MeshNode, List<MeshElement>> around = new Dictionary<MeshNode, List<MeshElement>>();
            Dictionary<MeshNode, List<MeshNode>> neighbours = new Dictionary<MeshNode, List<MeshNode>>();
            HashSet<MeshNode> border = new HashSet<MeshNode>();
            RebuildBorder();
            foreach (MeshEdge edge in BorderEdges)
            {
                border.Add(edge.Start);
                border.Add(edge.End);
            }
            foreach (MeshElement element in Elements)
            {
                foreach (MeshEdge edge in element.Edges)
                {
                    if (!around.ContainsKey(edge.Start))
                    {
                        around[edge.Start] = new List<MeshElement>();
                        neighbours[edge.Start] = new List<MeshNode>();
                    }
                    around[edge.Start].Add(element);
                    if (!neighbours[edge.Start].Contains(edge.End))
                    {
                        neighbours[edge.Start].Add(edge.End);
                    }
                }
            }
            for (int pass = 0; pass < passes; pass++)
            {
                double moved = 0.0;
                foreach (KeyValuePair<MeshNode, List<MeshNode>> pair in neighbours)
                {
                    MeshNode node = pair.Key;
                    if (node.Zone != null || node.IsFixed || border.Contains(node))
                    {
                        continue;
                    }
                    double x = 0.0, y = 0.0;
                    foreach (MeshNode n in pair.Value)
                    {
                        x += n.X;
                        y += n.Y;
                    }
                    x /= pair.Value.Count;
                    y /= pair.Value.Count;
                    double oldX = node.X, oldY = node.Y;
                    node.X = x;
                    node.Y = y;
                    foreach (MeshElement element in around[node])
                    {
                        if (element.GetSignedArea() < Mesh2D.mc_eps_lin)
                        {
                            node.X = oldX;
                            node.Y = oldY;
                            break;
                        }
                    }
                    moved = Math.Max(moved, Math.Sqrt((node.X - oldX) * (node.X - oldX) + (node.Y - oldY) * (node.Y - oldY)));
                }
                if (moved < tolerance * Math.Max(Size, Mesh2D.mc_min_eele))
                {
                    break;
                }
            }
            foreach (MeshElement element in Elements)
            {
                element.UpdateEdgeLengths();
                element.Area = element.GetSignedArea();
            }
        }

        /// <summary>The point lies on a contour of the zone.</summary>
        public bool IsOnContour(Vector2 point)
        {
            foreach (Poly2Ex polygon in Polygons)
            {
                foreach (Poly2 contour in polygon.Contours)
                {
                    int count = contour.Points.Count;
                    for (int i = 0; i < count; i++)
                    {
                        if (SegmentDistance(point, contour.Points[i], contour.Points[(i + 1) % count]) < Mesh2D.mc_tol_node)
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>The point is a corner of the zone (it keeps its place when borders are joined).</summary>
        public bool IsZoneCorner(Vector2 point)
        {
            return IsCorner(Polygons, point);
        }

        /// <summary>The point is a corner of the module part's symbol polygon (of the zone where it has none).</summary>
        public bool IsSymbolCorner(Vector2 point)
        {
            if (OriginalPolygon == null)
            {
                return IsCorner(Polygons, point);
            }
            Poly2ExList original = new Poly2ExList();
            original.Add(OriginalPolygon);
            return IsCorner(original, point);
        }

        private static bool IsCorner(Poly2ExList polygons, Vector2 point)
        {
            foreach (Poly2Ex polygon in polygons)
            {
                foreach (Poly2 contour in polygon.Contours)
                {
                    foreach (Vector2 corner in contour.Points)
                    {
                        if (corner.NearEqual(point, Mesh2D.mc_tol_node))
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>Inside the zone: inside an odd number of the contours of one of its polygons.</summary>
        internal bool Contains(Vector2 point)
        {
            foreach (Poly2Ex polygon in Polygons)
            {
                int count = 0;
                foreach (Poly2 contour in polygon.Contours)
                {
                    if (contour.IsPointInside(point))
                    {
                        count++;
                    }
                }
                if (count % 2 == 1)
                {
                    return true;
                }
            }
            return false;
        }

        internal BBox2 Box()
        {
            BBox2 result = null;
            foreach (Poly2Ex polygon in Polygons)
            {
                BBox2 box = polygon.GetBBox();
                if (box == null)
                {
                    continue;
                }
                if (result == null)
                {
                    result = new BBox2(new Vector2(box.min.x, box.min.y), new Vector2(box.max.x, box.max.y));
                }
                else
                {
                    result.min.x = Math.Min(result.min.x, box.min.x);
                    result.min.y = Math.Min(result.min.y, box.min.y);
                    result.max.x = Math.Max(result.max.x, box.max.x);
                    result.max.y = Math.Max(result.max.y, box.max.y);
                }
            }
            return result;
        }

        internal static double SegmentDistance(Vector2 p, Vector2 a, Vector2 b)
        {
            double dx = b.x - a.x, dy = b.y - a.y;
            double len2 = dx * dx + dy * dy;
            double t = len2 < 1e-24 ? 0.0 : Math.Max(0.0, Math.Min(1.0, ((p.x - a.x) * dx + (p.y - a.y) * dy) / len2));
            double ex = a.x + t * dx - p.x, ey = a.y + t * dy - p.y;
            return Math.Sqrt(ex * ex + ey * ey);
        }

        private double RingDistance(Vector2 p)
        {
            double min = double.MaxValue;
            foreach (List<Vector2> ring in Rings)
            {
                for (int i = 0; i < ring.Count; i++)
                {
                    min = Math.Min(min, SegmentDistance(p, ring[i], ring[(i + 1) % ring.Count]));
                }
            }
            return min;
        }

        /// <summary>Bowyer-Watson: the Delaunay triangles of the points (index triples).</summary>
        private static List<int[]> Delaunay(List<Vector2> points)
        {
            int n = points.Count;
            double minX = double.MaxValue, minY = double.MaxValue, maxX = double.MinValue, maxY = double.MinValue;
            foreach (Vector2 p in points)
            {
                minX = Math.Min(minX, p.x); minY = Math.Min(minY, p.y);
                maxX = Math.Max(maxX, p.x); maxY = Math.Max(maxY, p.y);
            }
            double d = Math.Max(maxX - minX, maxY - minY) * 20.0 + 1.0;
            double cx = (minX + maxX) / 2, cy = (minY + maxY) / 2;
            List<Vector2> all = new List<Vector2>(points);
            all.Add(new Vector2(cx - d, cy - d));
            all.Add(new Vector2(cx + d, cy - d));
            all.Add(new Vector2(cx, cy + d));
            List<double[]> circles = new List<double[]>();
            List<int[]> triangles = new List<int[]>();
            triangles.Add(new[] { n, n + 1, n + 2 });
            circles.Add(Circle(all, triangles[0]));
            for (int i = 0; i < n; i++)
            {
                Vector2 p = all[i];
                Dictionary<long, int[]> rim = new Dictionary<long, int[]>();
                for (int k = triangles.Count - 1; k >= 0; k--)
                {
                    double[] c = circles[k];
                    double dx = p.x - c[0], dy = p.y - c[1];
                    if (dx * dx + dy * dy < c[2] * (1.0 - 1e-12))
                    {
                        int[] t = triangles[k];
                        for (int e = 0; e < 3; e++)
                        {
                            int a = t[e], b = t[(e + 1) % 3];
                            long key = (long)Math.Min(a, b) * (n + 3) + Math.Max(a, b);
                            if (rim.ContainsKey(key))
                            {
                                rim.Remove(key);
                            }
                            else
                            {
                                rim[key] = new[] { a, b };
                            }
                        }
                        triangles.RemoveAt(k);
                        circles.RemoveAt(k);
                    }
                }
                foreach (int[] edge in rim.Values)
                {
                    int[] t = new[] { edge[0], edge[1], i };
                    triangles.Add(t);
                    circles.Add(Circle(all, t));
                }
            }
            List<int[]> result = new List<int[]>();
            foreach (int[] t in triangles)
            {
                if (t[0] < n && t[1] < n && t[2] < n)
                {
                    result.Add(t);
                }
            }
            return result;
        }

        private static double[] Circle(List<Vector2> points, int[] t)
        {
            Vector2 a = points[t[0]], b = points[t[1]], c = points[t[2]];
            double dd = 2.0 * (a.x * (b.y - c.y) + b.x * (c.y - a.y) + c.x * (a.y - b.y));
            if (Math.Abs(dd) < 1e-300)
            {
                return new[] { a.x, a.y, double.MaxValue };
            }
            double a2 = a.x * a.x + a.y * a.y, b2 = b.x * b.x + b.y * b.y, c2 = c.x * c.x + c.y * c.y;
            double ux = (a2 * (b.y - c.y) + b2 * (c.y - a.y) + c2 * (a.y - b.y)) / dd;
            double uy = (a2 * (c.x - b.x) + b2 * (a.x - c.x) + c2 * (b.x - a.x)) / dd;
            return new[] { ux, uy, (a.x - ux) * (a.x - ux) + (a.y - uy) * (a.y - uy) };
        }
    }
}
