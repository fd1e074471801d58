/*
 * Builds a 2D finite-element mesh for the polygons of one super element. It works in one of three
 * ways: from fixed element coordinates, from a rectangular node grid whose cells are clipped
 * against each polygon, or from shared grid planes for wall elements. Grid meshing creates a node
 * map, snaps interior nodes onto contour corners and edges within TOL, and turns full cells into
 * regular quads while tessellating partial cells. It then pairs neighbouring edges, collapses
 * edges shorter than TOL and collects the unpaired edges as boundary edges. The nodes list is a
 * shared pool that the GetNode overloads, FindNode and GetEdge search, so cell corners and clipped
 * points are reused between elements. SortNodeEdges rebuilds the per-node edge lists and the
 * boundary flags that SmoothStep reads, so it runs before Smooth.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.MeltaBex;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm.Elements.SuperElements
{
   /// <summary>
   /// Most meshing state (nodes, nodeMap, TOL) lives on the instance. The element builders clear or
   /// rebuild it for each polygon, so one instance meshes its polygons one after another, never in
   /// parallel.
   /// </summary>
   internal class RectMesh
   {
      public SuperElementMesh parentMesh;
      public SuperElementBaseProperties baseProperties;
      /// <summary>
      /// Polygons to mesh. Grid meshing snaps nodes to the segments of every polygon in this list,
      /// not only to the polygon whose cells are being clipped.
      /// </summary>
      public Poly2ExList geo2DList;
      /// <summary>
      /// Optional outer boundary. When it is set, IsOnBoundary and IsContourPoint test against it
      /// instead of geo2DList.
      /// </summary>
      public Poly2Ex geo2DBB;
      public BaseObject geometryBaseObj;
      /// <summary>
      /// Elements read by ConnectElements, SortNodeEdges and SmoothStep. BuildElements and
      /// CreateWallElements add their output to the list passed in, not to this field.
      /// </summary>
      public List<MeshElement> elements;
      /// <summary>
      /// Grid of nodes indexed [u, v], sized (uCount + 1) by (vCount + 1). The node at [u, v] is
      /// the lower-left corner of cell (u, v) and holds that cell's RectNodesData in arrayMesh.
      /// </summary>
      RectNode[,] nodeMap;
      /// <summary>
      /// Counter per grid node, parallel to nodeMap and reset to zero each time a node grid is
      /// built.
      /// </summary>
      int[,] elementNodeMap;
      public MeshGrid meshGrid;
      public List<GridCell> gridCells;
      /// <summary>
      /// Edges without a neighbour, collected by BuildElements and GetWallPoly. BuildElements
      /// clears the list first, GetWallPoly only appends.
      /// </summary>
      public List<MeshEdge> edges   = new List<MeshEdge>();
      /// <summary>
      /// Node pool searched by the lookup methods. CreateModuleElements, CreateGridElements and
      /// SortNodeEdges clear it before refilling it.
      /// </summary>
      public List<RectNode> nodes   = new List<RectNode>();
      /// <summary>
      /// Cell size of the uniform grid built by CreateNodeGrid. Its smaller component also sets the
      /// refinement step and the TOL cap.
      /// </summary>
      internal Vector2 elementSize  = new Vector2(0.1, 0.1);
      /// <summary>
      /// Snap and collapse tolerance. CreateNodeGrid lowers it to a quarter of the smaller cell
      /// size and GetWallPoly sets it to 0.0005. Nothing restores it, so its value depends on which
      /// builders ran before.
      /// </summary>
      public double TOL             = 0.0333;

      /// <summary>
      /// Constructor without a bounding polygon. geo2DBB stays null, so boundary tests fall back to
      /// all contours in geo2DList.
      /// </summary>
      public RectMesh(SuperElementBaseProperties prop, Poly2ExList poly2List, 
         BaseObject  baseObj, SuperElementMesh parent)
      {
         baseProperties = prop;
         geo2DList = poly2List;
         geometryBaseObj = baseObj;
         parentMesh = parent;
         elements = new List<MeshElement>();
      }

      /// <summary>
      /// Same as the first constructor, but also stores a bounding polygon that boundary and
      /// contour-point tests use instead of geo2DList.
      /// </summary>
      public RectMesh(SuperElementBaseProperties prop, Poly2ExList poly2List, 
                      Poly2Ex bb2, BaseObject baseObj, SuperElementMesh parent)
      {
         baseProperties = prop;
         geo2DList = poly2List;
         geo2DBB = bb2;
         geometryBaseObj = baseObj;
         parentMesh = parent;
         elements = new List<MeshElement>();
      }

      /// <summary>
      /// True when fixed element coordinates exist, that is when baseProperties is set and either
      /// the geometry is a PsiModuleElement or FixElements holds at least one entry. A null
      /// baseProperties always gives false.
      /// </summary>
      public bool HasElementCoords
      {
         get
         {
            if (baseProperties != null)
            {
               if (geometryBaseObj is PsiModuleElement)
               {
                  return true;
               }
               if (baseProperties.FixElements != null)
               {
                  if (baseProperties.FixElements.Count > 0)
                  {
                     return true;
                  }
               }
            }
            return false;
         }
      }

      /// <summary>
      /// Returns area divided by half the perimeter of the first contour. For a 2 by 1 rectangle
      /// that is 2 / 3 = 0.667. A half perimeter of 0.00001 or less gives 1e+99. Holes and other
      /// contours are ignored.
      /// </summary>
      public double GetElementArea(Poly2Ex poly2Ex)
      {
         double result = 1e+99;
         double area   = poly2Ex.Contours[0].Area;
         double length = poly2Ex.Contours[0].Length;
         length       /= 2.0;
         if (length > 0.00001)
         {
            result = area / length;
         }

         return result;
      }

      /// <summary>
      /// Same ratio as GetElementArea, but summed over the first contour of every polygon in
      /// geo2DList. For two 1 by 1 squares it gives 2 / 4 = 0.5. An empty list leaves the length at
      /// zero and returns 1e+99.
      /// </summary>
      public double GetPoly2ExListElementArea()
      {
         double result = 1e+99;
         double area   = 0;
         double length = 0;
         foreach (Poly2Ex poly2ex in geo2DList)
         {
            area    += poly2ex.Contours[0].Area;
            length  += poly2ex.Contours[0].Length;
         }
         length       /= 2.0;
         if (length > 0.00001)
         {
            result = area / length;
         }
         return result;
      }

      /// <summary>
      /// Returns a rectangle with the polygon's area and the aspect ratio of its bounding box. For
      /// a 4 by 1 box around an area of 2: newX = sqrt(2 * 4) = 2.83 and newY = sqrt(2 / 4) = 0.71,
      /// whose product is 2 and whose ratio is 4. A box of near-zero width or height is returned as
      /// it is.
      /// </summary>
      public static Vector2 GetBoxDef(Poly2 poly)
      {
         BBox2 bbox = poly.GetBBox();
         double x = bbox.Width;
         double y = bbox.Height;
         if (Math.Abs(x) > 0.000001 && Math.Abs(y) > 0.000001)
         {
            double area   = Math.Abs(poly.Area);
            double newX   = Math.Sqrt(area * (x / y));
            double newY   = Math.Sqrt(area * (y / x));
            return new Vector2(newX, newY);
         }
         else
         {
            return new Vector2(x, y); 
         }
      }

      /// <summary>
      /// Chooses the grid cell size for this mesh. It starts from the base element size times f and
      /// applies 0.75 when fixed element coordinates exist. Modules are then limited to a 10 by 10
      /// target and, if set, to MaxElementSize times f. Other geometry is limited to half the
      /// smaller box side and to 40 by 40 cells, or 12 by 12 for coarse density.
      /// </summary>
      public double CalcElementSize(double f)
      {
         double result = 0.1;
         // Bounding box of all polygons. It starts at ±1e+99 so the first box replaces it. With an
         // empty list dx and dy stay huge and negative.
         Vector2 bbMin = new Vector2(1e+99, 1e+99);
         Vector2 bbMax = new Vector2(-1e+99, -1e+99);
         foreach (Poly2Ex poly2ex in geo2DList)
         {
            BBox2 bb   = poly2ex.GetBBox();
            bbMin.x    = Math.Min(bbMin.x, bb.min.x);
            bbMin.y    = Math.Min(bbMin.y, bb.min.y);
            bbMax.x    = Math.Max(bbMax.x, bb.max.x);
            bbMax.y    = Math.Max(bbMax.y, bb.max.y);
         }
         result        = baseProperties.GetElemSize() * f;
         if(HasElementCoords)
         {
            result = result * 0.75; //25% kleiner wegen der festen Elementkoordinaten
         }
         // Half of the chosen size, kept as the lower limit when the size is reduced to fit a
         // narrow box.
         double half   = result/2.0;
         double dx     = bbMax.x - bbMin.x;
         double dy     = bbMax.y - bbMin.y;
         if(baseProperties.IsModule) // Sonderbehandlung fuer Module
         {
            int maxElem    = 10;
            double L       = dx;
            double H       = dy;
            // newX and newY form a rectangle with the polygon area and the box aspect ratio, as in
            // GetBoxDef. The refinement loop counts cells on that rectangle instead of on the full
            // box.
            double area    = Math.Abs(geo2DList.Area);
            double newX    = Math.Sqrt(area * (L / H));
            double newY    = Math.Sqrt(area * (H / L));
            int nx         = (int)(L / result);
            int ny         = (int)(H / result);
            int elemCount  = nx * ny;
            if (elemCount > maxElem*maxElem)
            {
               // Starting from the longer side divided by maxElem, the size drops in steps of
               // 0.001 until at least maxElem squared cells fit. For example, with dx = 2 and dy =
               // 1: 0.2 gives 10x5 = 50 cells, so the loop shrinks the size until 100 cells fit.
               // The loop only ends once the count is reached. Each step is 0.001, or half the
               // size once the size is 0.001 or less.
               result         = Math.Max(dx, dy)/maxElem;
               int targetVal  = maxElem * maxElem;
               do
               {
                  nx          = (int)(newX / result);
                  ny          = (int)(newY / result);
                  elemCount   = nx * ny;
                  if (elemCount < targetVal)
                  {
                     result   = result > 0.001 ? result - 0.001 : result / 2.0;
                  }
               }
               while (elemCount < targetVal);
            }
            // The MaxElementSize cap is applied only in the module branch. It is checked after the
            // refinement loop, so it can only make the result smaller.
            if ((baseProperties.MaxElementSize > 0.000001) )
            {
               result = Math.Min(result, baseProperties.MaxElementSize * f);
            }
         }
         else
         {
            /**** Degradiere um max / 2 ****/
            if (result > (dx / 2.0) || result > (dy / 2.0))
            {
               double maxVal = Math.Min(dx, dy) / 2.0;
               result        = Math.Max(half, maxVal);
            }
            /**** Checken, ob Anzahl der Elemente in der BBox nicht maximale Anzahl ueberschreitet ****/
            int nX   = Math.Max(2, (int)(dx / result));
            int nY   = Math.Max(2, (int)(dy / result));
            int elementCount = nX * nY;
            int maxElem  = 40;
            if (baseProperties.MeshDensity == eSuperEleMeshDensity.gross)
            {
               maxElem = 12;
            }

            // Too many cells restarts from the longer side divided by maxElem and shrinks in steps
            // of 0.001 until maxElem squared cells fit. With a 10 by 10 box and size 0.1 there are
            // 10000 cells, so the size becomes 0.25 and gives exactly 40 by 40 = 1600 cells. The
            // loop then exits after one pass.
            if (elementCount > (maxElem * maxElem))
            {
               result = Math.Max(dx, dy) / maxElem;
               int targetVal = maxElem * maxElem;
               do
               {
                  nX = (int)(dx/result);
                  nY = (int)(dy/result);
                  elementCount = nX * nY;
                  if (elementCount < targetVal)
                  {
                     result -= 0.001;
                  }
               } while (elementCount < targetVal);
            }
         }
         return result;
      }

      /// <summary>
      /// Always creates a new node and appends it to the pool, without checking for an existing
      /// one. The lookup overloads call this when their search fails.
      /// </summary>
      public RectNode GetNode(double u, double v)
      {
         RectNode node = new RectNode(u,v);
         nodes.Add(node);
         return node;
      }
      /// <summary>
      /// Size of the node map in dimension i. It throws if no node grid has been built yet.
      /// </summary>
      public int GetLength(int i)
      {
         return nodeMap.GetLength(i);
      }
      /// <summary>
      /// Adds one to the counter at [x, y]. An index outside the map, or a map not yet built,
      /// throws inside the try and is silently ignored.
      /// </summary>
      public void IncreaseElementFactor (int x, int y)
      {
         try
         {
            elementNodeMap[x, y] += 1;
         }
         catch { }
      }
      /// <summary>
      /// Returns the counter at [x, y]. A negative index, an index past the end, or a missing map
      /// all return 99999.
      /// </summary>
      public int GetElemFactor(int x, int y)
      {
         try
         {
            if (x < 0)
            {
               return 99999;
            }
            if (y < 0)
            {
               return 99999;
            }
            return elementNodeMap[x, y];
         }
         catch { return 99999; }
      }
      /// <summary>
      /// Linear search of the pool for a node within r of (u, v). The first hit is returned,
      /// otherwise a new node is created. The module path uses this so that element corners closer
      /// than the tolerance share one node.
      /// </summary>
      public RectNode GetNode (double u, double v, double r)
      {
         foreach (RectNode node in nodes)
         {
            if (node.IsRectNode(u, v, r))
            {
               return node;
            }
         }
         return GetNode(u,v);
      }
      /// <summary>
      /// Like the tolerance overload, but matches with IsRectNode's own tolerance on a point.
      /// </summary>
      public RectNode GetNode (Vector2 point3D)
      {
         foreach (RectNode node in nodes)
         {
            if (node.IsRectNode(point3D))
            {
               return node;
            }
         }
         return GetNode(point3D.x, point3D.y);
      }
      /// <summary>
      /// Returns the pool node equal to other by IsSameNode, or adds a new node at the coordinates
      /// of other. Indexes 1 and 2 are read and written as x and y throughout this class.
      /// </summary>
      public RectNode FindNode (RectNode other)
      {
         foreach (RectNode node in nodes)
         {
            if (node.IsSameNode(other))
            {
               return node;
            }
         }
         return GetNode(other[1], other[2]);
      }

      /// <summary>
      /// Tests the point against every segment of every contour, including holes. Each contour is
      /// closed by pairing its last point with the first. A contour with no points is skipped.
      /// </summary>
      public bool IsOnContour(Vector2 point, Poly2Ex poly2Ex)
      {
         foreach (Poly2 poly in poly2Ex.Contours)
         {
            for (int i = 0; i < poly.Points.Count; i++)
            {
               int j = (i + 1) % poly.Points.Count;
               if (point.OnLineSegment(poly.Points[i], poly.Points[j]))
               {
                  return true;
               }
            }
         }
         return false;
      }

      /// <summary>
      /// True if the point lies on any segment of any polygon in geo2DList. It stops at the first
      /// hit.
      /// </summary>
      public bool IsOnAnyContour(Vector2 point)
      {
         foreach (Poly2Ex poly2ex in geo2DList)
         {
            if (IsOnContour(point, poly2ex))
            {
               return true;
            }
         }
         return false;
      }

      /// <summary>
      /// Boundary test that uses geo2DBB when it is present and falls back to all contours
      /// otherwise.
      /// </summary>
      public bool IsOnBoundary(Vector2 point)
      {
         if (geo2DBB == null)
         {
            return IsOnAnyContour(point);
         }
         return IsOnContour(point, geo2DBB);
      }

      /// <summary>
      /// Vertex test with the fixed tolerance 1e-08 against every contour point of geo2DList. A
      /// point on a segment but not at a vertex gives false.
      /// </summary>
      public bool IsAnyContourPoint(Vector2 point)
      {
         foreach (Poly2Ex poly2ex in geo2DList)
         {
            foreach (Poly2 poly in poly2ex.Contours)
            {
               foreach (Vector2 contourPoint in poly.Points)
               {
                  if (contourPoint.NearEqual(point, 1e-08))
                  {
                     return true;
                  }
               }
            }
         }
         return false;
      }

      /// <summary>
      /// Vertex test against geo2DBB only. It returns false when no bounding polygon is set.
      /// </summary>
      public bool IsBoundingContourPoint(Vector2 point)
      {
         if (geo2DBB != null)
         {
            foreach (Poly2 poly in geo2DBB.Contours)
            {
               foreach (Vector2 contourPoint in poly.Points)
               {
                  if (contourPoint.NearEqual(point, 1e-08))
                  {
                     return true;
                  }
               }
            }
         }
         return false;
      }

      /// <summary>
      /// Vertex test that uses the bounding polygon when it is present and geo2DList otherwise,
      /// mirroring IsOnBoundary.
      /// </summary>
      public bool IsContourPoint(Vector2 point)
      {
         if (geo2DBB != null)
         {
            return IsBoundingContourPoint(point);
         }
         return IsAnyContourPoint(point);
      }

      /// <summary>
      /// Applies one matrix to the fixed element coordinates, to every polygon and to the bounding
      /// contours. All three stay in the same frame, which the vertex and segment tests rely on.
      /// baseProperties must be non-null.
      /// </summary>
      internal void Transform(Matrix4 matrix)
      {
         baseProperties.FixElementsTransform(matrix);
         if (geo2DList != null)
         {
            foreach (Poly2Ex poly2ex in geo2DList)
            {
               poly2ex.Transform(matrix);
            }
         }
         if (geo2DBB != null)
         {
            foreach (Poly2 poly in geo2DBB.Contours)
            {
               poly.Transform(matrix);
            }
         }
      }

      /// <summary>
      /// Entry point for element creation. It resets the boundary edge list, returns with nothing
      /// if the geometry is not an ISuperElement, and then chooses fixed-coordinate meshing or grid
      /// meshing. Hole geometry without element coordinates produces no elements.
      /// </summary>
      public void BuildElements(List<MeshElement> meshElements)
      {
         edges.Clear();
         ISuperElement superElement = geometryBaseObj as ISuperElement;
         if (superElement == null)
         {
            return;
         }
         if (HasElementCoords)
         {
            // In the fixed-coordinate case the loop returns after its first iteration, so only the
            // first polygon of geo2DList is passed on.
            foreach (Poly2Ex poly2ex in geo2DList)
            {
               CreateModuleElements(poly2ex, meshElements, edges);
               return;
            }
         }
         else if (!superElement.IsHole())
         {
            foreach (Poly2Ex poly2ex in geo2DList)
            {
               CreateGridElements(poly2ex, meshElements, edges);
            }
         }
      }

      /// <summary>
      /// Returns the first candidate whose start node equals the edge's end node, or null if none
      /// does.
      /// </summary>
      private static MeshEdge FindNext(MeshEdge edge, List<MeshEdge> candidates)
      {
         foreach (MeshEdge candidate in candidates)
         {
            if (edge.endNode.IsSameNode(candidate.startNode))
            {
               return candidate;
            }
         }
         return null;
      }

      /// <summary>
      /// Returns the first candidate whose end node equals the edge's start node, or null if none
      /// does.
      /// </summary>
      private static MeshEdge FindPrevious(MeshEdge edge, List<MeshEdge> candidates)
      {
         foreach (MeshEdge candidate in candidates)
         {
            if (edge.startNode.IsSameNode(candidate.endNode))
            {
               return candidate;
            }
         }
         return null;
      }

      /// <summary>
      /// Chains the collected edges into rings through next and previous. For edges A (p to q), B
      /// (q to r) and C (r to p) it gives A.next = B, B.next = C and C.next = A.
      /// </summary>
      public void LinkBoundaryEdges()
      {
         // Copy of the edge list used as the candidate pool. An edge leaves the pool once both of
         // its links are set, so later searches no longer match it.
         List<MeshEdge> openEdges = new List<MeshEdge>(edges);
         foreach (MeshEdge edge in edges)
         {
            // All links are cleared first so that links from an earlier run cannot block the null
            // checks below.
            edge.next = edge.previous = null;
         }
         foreach (MeshEdge edge in edges)
         {
            if (edge.next == null)
            {
               MeshEdge next = FindNext(edge, openEdges);
               if (next != null)
               {
                  edge.next = next;
                  next.previous = edge;
               }
            }
            if (edge.previous == null)
            {
               MeshEdge previous = FindPrevious(edge, openEdges);
               if (previous != null)
               {
                  edge.previous = previous;
                  previous.next = edge;
               }
            }
            if (edge.next != null && edge.previous != null)
            {
               if (openEdges.Contains(edge))
               {
                  openEdges.Remove(edge);
               }
            }
         }
      }

      /// <summary>
      /// Builds an edge between two clipped points. Its ends reuse the cell corner nodes where they
      /// match and otherwise come from the node pool, so neighbouring elements in a cell share
      /// nodes.
      /// </summary>
      private MeshEdge GetEdge(RectNode node1, RectNode node2, RectNode node3, RectNode node4,
                               Vector2 startPoint, Vector2 endPoint)
      {
         RectNode start = GetNextNode(node1, node2, node3, node4, startPoint);
         RectNode end   = GetNextNode(node1, node2, node3, node4, endPoint);
         return new MeshEdge(start, end, start.GetDistanceTo(end));
      }

      /// <summary>
      /// Checks the four cell corners in order and falls back to GetNode(point), which searches the
      /// whole pool and creates a node only if none matches.
      /// </summary>
      private RectNode GetNextNode(RectNode node1, RectNode node2,
                                   RectNode node3, RectNode node4,
                                   Vector2 point)
      {
         RectNode newNode;
         if (node1.IsRectNode(point))
         {
            newNode = node1;
         }
         else if (node2.IsRectNode(point))
         {
            newNode = node2;
         }
         else if (node3.IsRectNode(point))
         {
            newNode = node3;
         }
         else if (node4.IsRectNode(point))
         {
            newNode = node4;
         }
         else
         {
            newNode = GetNode(point);
         }
         return newNode;
      }
      private bool LineValid(Line2 line2, Vector2 point2D, double alpha)
      {
         return true;
      }

      /// <summary>
      /// Builds one fixed element per coordinate set: a triangle for 3 points, a quad for 4, and
      /// nothing for any other count. It pairs shared edges and reports the edges without a pair
      /// whose two ends lie on the contour. It returns false without touching anything when the
      /// polygon's tag is not a PsiModuleElement.
      /// </summary>
      private bool CreateModuleElements(Poly2Ex poly2Ex, List<MeshElement> meshElements,
                                        List<MeshEdge> boundaryEdges)
      {
         if (!(poly2Ex.Tag is PsiModuleElement))
         {
            return false;
         }
         nodes.Clear();
         List<MeshElement> newElements = new List<MeshElement>();
         // Node merge tolerance, scaled by the global length factor, so that corners of adjacent
         // fixed elements resolve to the same pool node.
         double tol = 1e-06 * SuperElementMesh.LengthFactor;
         foreach (FemEleCoords fixElement in baseProperties.FixElements)
         {
            if (fixElement.Coords.Length == 3)
            {
               RectNode node1 = GetNode(fixElement.Coords[0].x, fixElement.Coords[0].y, tol);
               RectNode node2 = GetNode(fixElement.Coords[1].x, fixElement.Coords[1].y, tol);
               RectNode node3 = GetNode(fixElement.Coords[2].x, fixElement.Coords[2].y, tol);
               double length1 = fixElement.Coords[0].GetDistanceTo(fixElement.Coords[1]);
               double length2 = fixElement.Coords[1].GetDistanceTo(fixElement.Coords[2]);
               double length3 = fixElement.Coords[2].GetDistanceTo(fixElement.Coords[0]);
               MeshEdge edge1 = new MeshEdge(node1, node2, length1);
               MeshEdge edge2 = new MeshEdge(node2, node3, length2);
               MeshEdge edge3 = new MeshEdge(node3, node1, length3);
               MeshElement newElement = new MeshElement(this, edge1, edge2, edge3);
               newElement.isRegular = true;
               newElement.isFixed = true;
               // Triangles whose area is not above tol² / 2 are dropped as degenerate. The quad
               // check below uses tol².
               if (Math.Abs(newElement.GetArea()) > tol * tol * 0.5)
               {
                  newElements.Add(newElement);
               }
            }
            else if (fixElement.Coords.Length == 4)
            {
               RectNode node1 = GetNode(fixElement.Coords[0].x, fixElement.Coords[0].y, tol);
               RectNode node2 = GetNode(fixElement.Coords[1].x, fixElement.Coords[1].y, tol);
               RectNode node3 = GetNode(fixElement.Coords[2].x, fixElement.Coords[2].y, tol);
               RectNode node4 = GetNode(fixElement.Coords[3].x, fixElement.Coords[3].y, tol);
               double length1 = fixElement.Coords[0].GetDistanceTo(fixElement.Coords[1]);
               double length2 = fixElement.Coords[1].GetDistanceTo(fixElement.Coords[2]);
               double length3 = fixElement.Coords[2].GetDistanceTo(fixElement.Coords[3]);
               double length4 = fixElement.Coords[3].GetDistanceTo(fixElement.Coords[0]);
               MeshEdge edge1 = new MeshEdge(node1, node2, length1);
               MeshEdge edge2 = new MeshEdge(node2, node3, length2);
               MeshEdge edge3 = new MeshEdge(node3, node4, length3);
               MeshEdge edge4 = new MeshEdge(node4, node1, length4);
               MeshElement newElement = new MeshElement(this, edge1, edge2, edge3, edge4);
               newElement.isRegular = true;
               newElement.isFixed = true;
               if (Math.Abs(newElement.GetArea()) > tol * tol)
               {
                  newElements.Add(newElement);
               }
            }
         }
         // Pairs every edge that has no neighbour yet with the first matching edge among all new
         // elements. Both sides are linked, so later iterations see the pair as already linked.
         foreach (MeshElement element in newElements)
         {
            foreach (MeshEdge edge in element.edges)
            {
               if (edge.neighbour == null)
               {
                  SetRemoveNodes(newElements, edge);
               }
            }
         }
         // Only edges still unpaired are classified against the polygon.
         foreach (MeshElement element in newElements)
         {
            foreach (MeshEdge edge in element.edges)
            {
               if (edge.neighbour == null)
               {
                  SetWrongNeighbours(poly2Ex, edge);
                  // Only edges with both end nodes on the contour are reported as boundary edges.
                  // SetWrongNeighbours clears hitObject on corners, so corners are tested by
                  // isCorner.
                  if ((edge.startNode.hitObject != null || edge.startNode.isCorner) &&
                      (edge.endNode.hitObject != null || edge.endNode.isCorner))
                  {
                     boundaryEdges.Add(edge);
                  }
               }
            }
         }
         meshElements.AddRange(newElements);
         return true;
      }

      /// <summary>
      /// Meshes one polygon on a uniform or rastered grid. The steps run in order: build the node
      /// grid, snap interior nodes to contour corners and then to contour edges, clip every cell,
      /// and link neighbours. Then collapse short edges, clean up the changed elements, relink, and
      /// finally report the unpaired edges as boundary edges.
      /// </summary>
      private void CreateGridElements(Poly2Ex poly2Ex, List<MeshElement> meshElements,
                                      List<MeshEdge> boundaryEdges)
      {
         nodes.Clear();
         List<MeshElement> newElements = new List<MeshElement>();
         double refX;
         double refY;
         int uCount;
         int vCount;
         CreateNodeGrid(poly2Ex, out refX, out refY, out uCount, out vCount);

         // Segments of all contours of all polygons, each contour closed by wrapping the last
         // index to zero. They are the snap targets for the interior nodes.
         List<Line2> allPoly2ExLines = new List<Line2>();
         foreach (Poly2Ex poly2ex in geo2DList)
         {
            foreach (Poly2 poly in poly2ex.Contours)
            {
               for (int z = 0; z < poly.Points.Count; ++z)
               {
                  int nextIndex  = (z + 1) % poly.Points.Count;
                  Line2 val1     = new Line2(poly.Points[z], poly.Points[nextIndex]);
                  allPoly2ExLines.Add(val1);
               }
            }
         }

         Vector2 nodePoint = new Vector2();
         /**** Knoten auf Eckpunkte der Kontur ziehen ****/
         for (int vIndex = 1; vIndex < vCount - 1; vIndex++)
         {
            for (int uIndex = 1; uIndex < uCount - 1; uIndex++)
            {
               RectNode node = nodeMap[uIndex, vIndex];
               foreach (Line2 line in allPoly2ExLines)
               {
                  // Cheap box test around the node on the segment's start point. Only segments
                  // whose start lies within TOL on both axes go on to the distance test.
                  if (line.p1.x < node[1] - TOL) { continue; }
                  if (line.p1.y < node[2] - TOL) { continue; }
                  if (line.p1.x > node[1] + TOL) { continue; }
                  if (line.p1.y > node[2] + TOL) { continue; }
                  double distX = line.p1.x - node.X;
                  double distY = line.p1.y - node.Y;
                  // A node within TOL of a contour vertex is moved onto it and marked as a corner.
                  // The loop stops at the first segment that passes the box test, whether or not
                  // that segment's point was close enough to snap.
                  if (Math.Sqrt(distX * distX + distY * distY) < TOL)
                  {
                     node[1]         = line.p1.x;
                     node[2]         = line.p1.y;
                     node.hitObject  = line;
                     node.isCorner   = true;
                  }
                  break;
               }
            }
         }
         /**** Knoten auf Kanten der Kontur ziehen ****/
         for (int vIndex = 1; vIndex < vCount - 1; vIndex++)
         {
            for (int uIndex = 1; uIndex < uCount - 1; uIndex++)
            {
               RectNode node = nodeMap[uIndex, vIndex];
               // Nodes already snapped to a corner are left out of edge snapping.
               if (!node.isCorner && node.hitObject == null)
               {
                  foreach (Line2 line in allPoly2ExLines)
                  {
                     // Skips segments whose bounding box, widened by TOL, does not contain the
                     // node.
                     if (Math.Max(line.p1.x, line.p2.x) < node[1] - TOL) { continue; }
                     if (Math.Max(line.p1.y, line.p2.y) < node[2] - TOL) { continue; }
                     if (Math.Min(line.p1.x, line.p2.x) > node[1] + TOL) { continue; }
                     if (Math.Min(line.p1.y, line.p2.y) > node[2] + TOL) { continue; }
                     node.CopyTo(nodePoint);
                     Vector2 perpendicularPoint = line.PerpendicularPoint(nodePoint);
                     if (perpendicularPoint == null) { continue; }
                     // The perpendicular foot must lie on the segment itself, not on its
                     // extension.
                     if (!line.OnLineSegment(perpendicularPoint)) { continue; }
                     if (Math.Max(line.p1.x, line.p2.x) < perpendicularPoint.x - TOL) { continue; }
                     if (Math.Max(line.p1.y, line.p2.y) < perpendicularPoint.y - TOL) { continue; }
                     if (Math.Min(line.p1.x, line.p2.x) > perpendicularPoint.x + TOL) { continue; }
                     if (Math.Min(line.p1.y, line.p2.y) > perpendicularPoint.y + TOL) { continue; }
                     double distance = nodePoint.GetDistanceTo(perpendicularPoint);
                     // The node is moved to the foot only when it lies strictly between 1e-08 and
                     // TOL away. A node already on the line is left unmarked here, and the first
                     // qualifying segment wins.
                     if (distance > 1e-08 && distance < TOL)
                     {
                        node[1]        = perpendicularPoint.x;
                        node[2]        = perpendicularPoint.y;
                        node.hitObject = line;
                        break;
                     }
                  }
               }
            }
         }

         // A reusable 4-point polygon. Its points are overwritten with each cell's corner
         // coordinates before the cell is clipped against the polygon.
         Poly2 elementPlane = new Poly2();
         elementPlane.AddPoint(new Vector2(refX, refY));
         elementPlane.AddPoint(new Vector2(refX + elementSize.x, refY));
         elementPlane.AddPoint(new Vector2(refX + elementSize.x, refY + elementSize.y));
         elementPlane.AddPoint(new Vector2(refX, refY + elementSize.y));
         Poly2Ex elementPlaneGeo = new Poly2Ex(elementPlane);
         // Full cell area, compared with the clipped area to tell an intact cell from a partial
         // one.
         double planeArea     = elementSize.x * elementSize.y;
         List<MeshElement> layerNodes = new List<MeshElement>();
         // Cell (u, v) uses nodes [u, v] to [u + 1, v + 1]. The node map has one more entry per
         // direction than there are cells, so these indexes stay in range.
         for (int vIndex = 0; vIndex < vCount; ++vIndex)				// loop through all rows
         {
            for (int uIndex = 0; uIndex < uCount; ++uIndex)			// loop for all Cols
            {
               RectNode node1 = nodeMap[uIndex, vIndex];
               RectNode node2 = nodeMap[uIndex + 1, vIndex];
               RectNode node3 = nodeMap[uIndex + 1, vIndex + 1];
               RectNode node4 = nodeMap[uIndex, vIndex + 1];

               node1.CopyTo(elementPlane.Points[0]);
               node2.CopyTo(elementPlane.Points[1]);
               node3.CopyTo(elementPlane.Points[2]);
               node4.CopyTo(elementPlane.Points[3]);
               // Intersects the cell with the polygon, holes included. A null or empty result
               // means the cell is outside, and no element is created for it.
               List<Poly2Ex> dif = 
                  Poly2Ex.ClipPoly2Ex(Poly2Clipper.OperationType.ctIntersection, 
                                      elementPlaneGeo, poly2Ex);
               if (dif != null)
               {
                  if (dif.Count > 0)
                  {
                     double difArea = Math.Abs(dif[0].Area);
                     /***** the Element have the normal element size and is no hole *****/
                     if (Math.Abs(planeArea - difArea) < 1.0e-9)
                     {
                        MeshEdge edge1 = new MeshEdge(node1, node2, elementSize.x);
                        MeshEdge edge2 = new MeshEdge(node2, node3, elementSize.y);
                        MeshEdge edge3 = new MeshEdge(node3, node4, elementSize.x);
                        MeshEdge edge4 = new MeshEdge(node4, node1, elementSize.y);

                        MeshElement newElement = new MeshElement(this, edge1, edge2, edge3, edge4);
                        newElement.isRegular = true;
                        // Regular quads are recorded by their grid position and stored as the
                        // cell's data on the lower-left node, where ShiftMisoriented and
                        // GetNodesAround look them up.
                        newElement.SetRowColIndex(uIndex, vIndex, false);
                        newElements.Add(newElement);
                        nodeMap[uIndex, vIndex].arrayMesh = new RectNodesData(newElement);
                     }
                     else // or tesselate
                     {
                        // Partial cells may clip into several pieces. Every piece is meshed and
                        // all of them are gathered into one RectNodesData stored on the cell.
                        RectNodesData cornerNodes = new RectNodesData();
                        foreach (Poly2Ex tesselateHole in dif)
                        {
                           AddSurfaceElement(newElements, node1, node2, node3, node4, layerNodes,
                                             vIndex, uIndex, cornerNodes, tesselateHole.Contours[0]);
                        }
                        nodeMap[uIndex, vIndex].arrayMesh = cornerNodes;
                     }
                  }
               }
            }
         }
         // First pass of neighbour linking: ShiftMisoriented links cells to the cells beside them,
         // then RemoveIdentical links the elements of tessellated cells to those around them or in
         // the same cell.
         ShiftMisoriented(0, 1, 2, 3, uCount, vCount, nodeMap);
         RemoveIdentical(uCount, vCount, nodeMap, layerNodes, null);

         // Marks the ends of still unpaired edges as corner or contour nodes. The collapse step
         // below uses these flags to decide which node survives.
         foreach (MeshElement element in newElements)
         {
            foreach (MeshEdge edge in element.edges)
            {
               if (edge.neighbour == null)
               {
                  SetWrongNeighbours(poly2Ex, edge);
               }
            }
         }
         // Short edges without a neighbour are collapsed first, then short interior edges. At
         // least one list must be non-empty for the collapse to run.
         List<MeshEdge> lastNodesOfLines    = new List<MeshEdge>();
         List<MeshEdge> lessTolerance       = new List<MeshEdge>();
         // Only elements from tessellated cells are searched for short edges. Regular quads have
         // edges of full cell size.
         foreach (MeshElement element in layerNodes)
         {
            foreach (MeshEdge edge in element.edges)
            {
               if (edge.segmentLength < TOL)
               {
                  if (edge.neighbour == null)
                  {
                     lastNodesOfLines.Add(edge);
                  }
                  else
                  {
                     lessTolerance.Add(edge);
                  }
               }
            }
         }
         if (lastNodesOfLines.Count > 0 || lessTolerance.Count > 0)
         {
            if (lessTolerance.Count > 0 || lastNodesOfLines.Count > 0)
            {
               List<MeshEdge> removed                 = new List<MeshEdge>();
               List<MeshElement> changedElements      = new List<MeshElement>();

               // Pass 1 handles unpaired short edges and pass 2 paired short edges. An edge added
               // to removed in pass 1 is skipped in pass 2.
               for (int i = 1; i < 3; ++i)
               {
                  List<MeshEdge> source = null;
                  if ( i == 1)
                  {
                     source = lastNodesOfLines;
                  }
                  if ( i == 2)
                  {
                     source = lessTolerance;
                  }

                  foreach (MeshEdge edge in source)
                  {
                     if (!removed.Contains(edge))
                     {
                        // nodeStart is the node that is merged away and nodeEnd the one that
                        // remains. A node on the contour is kept over a free one. Otherwise the
                        // node with more edges becomes nodeStart.
                        RectNode nodeStart   = edge.startNode;
                        RectNode nodeEnd     = edge.endNode;
                        if ((nodeStart.hitObject != null) && (nodeEnd.hitObject == null))
                        {
                           nodeStart    = edge.endNode;
                           nodeEnd      = edge.startNode;
                        }
                        else if ((nodeStart.hitObject == null) && (nodeEnd.hitObject != null))
                        {
                           nodeStart    = edge.startNode;
                           nodeEnd      = edge.endNode;
                        }
                        else if (nodeStart.edges.Count < nodeEnd.edges.Count)
                        {
                           RectNode changeTemp = nodeStart;
                           nodeStart    = nodeEnd;
                           nodeEnd      = changeTemp;
                        }
                        // An edge whose two ends are both corners is never collapsed. In pass 2 an
                        // edge whose two ends both lie on the contour is skipped too.
                        if (!nodeStart.isCorner || !nodeEnd.isCorner)
                        {
                           if ((i != 2) || (nodeStart.hitObject == null) || (nodeEnd.hitObject == null))
                           {
                              // Swaps so that a corner node always survives.
                              if (nodeStart.isCorner)
                              {
                                 RectNode changeTemp  = nodeStart;
                                 nodeStart            = nodeEnd;
                                 nodeEnd              = changeTemp;
                              }
                              bool found = false;

                              // Every edge of the merged node that starts or ends at it is moved
                              // onto the surviving node, and the surviving node takes over the
                              // merged node's edge list. For example, a node with three edges
                              // merged into a node with two leaves the survivor with all five.
                              foreach (MeshEdge edge3 in nodeStart.edges)
                              {
                                 if (edge3.startNode.IsSameNode(nodeStart))
                                 {
                                    edge3.startNode = nodeEnd;
                                    foreach (MeshEdge edge2 in nodeStart.edges)
                                    {
                                       if (!edge3.startNode.edges.Contains(edge2))
                                       {
                                          edge3.startNode.edges.Add(edge2);
                                       }
                                    }
                                    found = true;
                                 }
                                 if (edge3.endNode.IsSameNode(nodeStart))
                                 {
                                    edge3.endNode = nodeEnd;
                                    foreach (MeshEdge edge2 in nodeStart.edges)
                                    {
                                       if (!edge3.endNode.edges.Contains(edge2))
                                       {
                                          edge3.endNode.edges.Add(edge2);
                                       }
                                    }
                                    found = true;
                                 }
                              }
                              if (found)
                              {
                                 List<MeshEdge> shortEdges = new List<MeshEdge>();
                                 // Recomputes the length of each edge at the surviving node. Edges
                                 // shorter than 1e-8 have collapsed to a point, while the ends of
                                 // the other edges are reclassified against the contours. Every
                                 // element touched is queued for cleanup.
                                 foreach (MeshEdge edge3 in nodeEnd.edges)
                                 {
                                    edge3.segmentLength = edge3.startNode.GetDistanceTo(edge3.endNode);
                                    if (edge3.segmentLength < 1e-8)
                                    {
                                       shortEdges.Add(edge3);
                                    }
                                    else
                                    {
                                       ClassifyNode(edge3.startNode, 1e-05);
                                       ClassifyNode(edge3.endNode, 1e-05);
                                    }
                                    if (!changedElements.Contains(edge3.parent))
                                    {
                                       changedElements.Add(edge3.parent);
                                    }
                                 }

                                 // Collapsed edges are detached from the surviving node and
                                 // recorded, so the passes and the cleanup skip them.
                                 foreach (MeshEdge edge3 in shortEdges)
                                 {
                                    removed.Add(edge3);
                                    nodeEnd.edges.Remove(edge3);
                                 }
                              }
                           }
                        }
                     }
                  }
               }
               List<MeshElement> nodesOfSegments = new List<MeshElement>();
               // Rebuilds each changed element from its edges that still have length. A quad that
               // lost one edge becomes a 3-edge element. Elements left with 2 or fewer edges, or
               // with an area below 1e-8, are dropped.
               foreach (MeshElement element in changedElements)
               {
                  List<MeshEdge> change = new List<MeshEdge>();
                  foreach (MeshEdge outEdge in element.edges)
                  {
                     if (outEdge.segmentLength > 1.0e-8)
                     {
                        change.Add(outEdge);
                        continue;
                     }
                     // Before a zero-length edge is discarded, its partner's link is cleared and
                     // its node references are released.
                     if (outEdge.neighbour != null)
                     {
                        outEdge.neighbour.neighbour = null;
                     }
                     outEdge.startNode          = null;
                     outEdge.endNode            = null;
                  }

                  if (change.Count > 2)
                  {
                     if (change.Count != element.edges.Length)
                     {
                        element.edges = new MeshEdge[change.Count];
                        int index = 0;
                        while (index < change.Count)
                        {
                           element.edges[index] = change[index];
                           ++index;
                        }
                     }
                     if (Math.Abs(element.GetRectangle().Area) < 1e-8)
                     {
                        nodesOfSegments.Add(element);
                     }
                  }
                  else
                  {
                     nodesOfSegments.Add(element);
                  }
               }

               foreach (MeshElement element in nodesOfSegments)
               {
                  newElements.Remove(element);
                  layerNodes.Remove(element);
               }
               // All neighbour links are reset so that the relinking below works from the edited
               // topology.
               foreach (MeshElement element in newElements)
               {
                  foreach (MeshEdge edge in element.edges)
                  {
                     edge.neighbour = null;
                  }
               }
               // Interior cell elements whose edge count is no longer 4 are marked irregular.
               // ConnectElements considers irregular elements for neighbour matching.
               for (int j = 1; j < vCount - 1; ++j)
               {
                  for (int i = 1; i < uCount - 1; i++)
                  {
                     RectNodesData cellData = nodeMap[i, j].arrayMesh as RectNodesData;
                     if (cellData != null)
                     {
                        foreach (MeshElement element in cellData.elements)
                        {
                           if (element.edges.Length != 4)
                           {
                              element.isRegular = false;
                           }
                        }
                     }
                  }
               }
               ShiftMisoriented(0, 1, 2, 3, uCount, vCount, nodeMap);
               RemoveIdentical(uCount, vCount, nodeMap, layerNodes, nodesOfSegments);
            }
         }
         // The edges still unpaired after relinking form the polygon's boundary. They are
         // classified and appended to the caller's list.
         foreach (MeshElement element in newElements)
         {
            foreach (MeshEdge outEdge in element.edges)
            {
               if (outEdge.neighbour == null)
               {
                  SetWrongNeighbours(poly2Ex, outEdge);
                  boundaryEdges.Add(outEdge);
               }
            }
         }
         meshElements.AddRange(newElements);
      }

      /// <summary>
      /// Builds nodeMap and resets elementNodeMap. Non-module geometry gets a uniform grid from the
      /// bounding box minimum. Modules get a raster through their contour vertex coordinates,
      /// refined to the smaller element size.
      /// </summary>
      private void CreateNodeGrid(Poly2Ex poly2Ex, out double refX, out double refY,
                                  out int uCount, out int vCount)
      {
         if (!baseProperties.IsModule)
         {
            BBox2 bbox  = poly2Ex.GetBBox();
            refX        = bbox.min.x;
            refY        = bbox.min.y;
            // Two extra cells make the grid cover the whole box. A width of 1.05 with cell size
            // 0.1 gives int(10.5) + 2 = 12 cells and 13 node columns spanning 1.2.
            uCount      = (int)(bbox.Width / elementSize.x) + 2;
            vCount      = (int)(bbox.Height / elementSize.y) + 2;
            // Caps TOL at a quarter of the smaller cell size so that snapping cannot move a node
            // past the middle of a cell. With size 0.1 it drops from 0.0333 to 0.025.
            double maxTol = Math.Min(elementSize.x, elementSize.y) / 4.0;
            if (TOL > maxTol)
            {
               TOL = maxTol;
            }
            nodeMap        = new RectNode[uCount + 1, vCount + 1];
            elementNodeMap = new int[uCount + 1, vCount + 1];
            for (int v = 0; v <= vCount; v++)
            {
               for (int u = 0; u <= uCount; u++)
               {
                  nodeMap[u, v] = new RectNode(refX + u * elementSize.x, refY + v * elementSize.y);
                  elementNodeMap[u, v] = 0;
               }
            }
            return;
         }
         // Module grids use lines through every vertex coordinate, so contour corners fall on grid
         // nodes. Refine adds lines where the gaps exceed the minimum size.
         AxisRaster raster = new AxisRaster();
         foreach (Poly2 poly in poly2Ex.Contours)
         {
            foreach (Vector2 point in poly.Points)
            {
               raster.AddX(point.x);
               raster.AddY(point.y);
            }
         }
         raster.Sort();
         double minSize = Math.Min(elementSize.x, elementSize.y);
         raster.Refine(minSize, minSize);
         // N raster values bound N - 1 cells per axis, and the node map holds one node per value.
         uCount         = raster.XValues.Length - 1;
         vCount         = raster.YValues.Length - 1;
         refX           = raster.XValues[0];
         refY           = raster.YValues[0];
         nodeMap        = new RectNode[uCount + 1, vCount + 1];
         elementNodeMap = new int[uCount + 1, vCount + 1];
         for (int v = 0; v <= vCount; v++)
         {
            for (int u = 0; u <= uCount; u++)
            {
               nodeMap[u, v] = new RectNode(raster.XValues[u], raster.YValues[v]);
               elementNodeMap[u, v] = 0;
            }
         }
      }

      /// <summary>
      /// Turns one clipped piece into elements. Convex pieces with at most 4 points become one
      /// polygon element. Concave quads and pieces with more than 4 points are triangulated. Every
      /// element is recorded in the caller's list, in the layer list used for the collapse step,
      /// and in the cell data.
      /// </summary>
      private void AddSurfaceElement(List<MeshElement> meshElements,
                                     RectNode node1, RectNode node2, RectNode node3, RectNode node4,
                                     List<MeshElement> layerNodes, int rowNr, int colNr,
                                     RectNodesData nodesOfCorners, Poly2 currentPoly)
      {
         if (currentPoly.Points.Count <= 4)
         {
            if (currentPoly.Points.Count == 4 && currentPoly.Concave)
            {
               TesselateConcave(meshElements, node1, node2, node3, node4,
                                layerNodes, rowNr, colNr, nodesOfCorners, currentPoly);
            }
            else
            {
               // Edge i runs from point i to point i + 1, with the last edge closing back to point
               // 0.
               MeshElement newElement = new MeshElement(this, currentPoly.Points.Count);
               newElement.isRegular = false;
               newElement.SetRowColIndex(colNr, rowNr);
               for (int i = 0; i < currentPoly.Points.Count; i++)
               {
                  int j = (i + 1) % currentPoly.Points.Count;
                  newElement[i] =
                     GetEdge(node1, node2, node3, node4,
                             currentPoly.Points[i],
                             currentPoly.Points[j]);
               }
               meshElements.Add(newElement);
               layerNodes.Add(newElement);
               nodesOfCorners.SetNode(newElement);
            }
         }
         else
         {
            TesselateConcave(meshElements, node1, node2, node3, node4,
                             layerNodes, rowNr, colNr, nodesOfCorners, currentPoly);
         }
      }
      /// <summary>
      /// Triangulates the piece and makes each triangle an irregular element with the cell's grid
      /// position. Its corners are resolved through GetEdge so that they share nodes with the cell
      /// corners and with the pool.
      /// </summary>
      private void TesselateConcave(List<MeshElement> meshElements,
                                    RectNode node1, RectNode node2, RectNode node3, RectNode node4,
                                    List<MeshElement> layerNodes, int rowNr, int colNr,
                                    RectNodesData nodesOfCorners, Poly2 currentPoly)
      {
         foreach (Triangle2 subTriangle2 in Tesselator.Tesselate(currentPoly))
         {
            MeshEdge triEdge1 =
               GetEdge(node1, node2, node3, node4,
                       subTriangle2.p1,
                       subTriangle2.p2);
            MeshEdge triEdge2 =
               GetEdge(node1, node2, node3, node4,
                       subTriangle2.p2,
                       subTriangle2.p3);
            MeshEdge triEdge3 =
               GetEdge(node1, node2, node3, node4,
                       subTriangle2.p3,
                       subTriangle2.p1);
            MeshElement newElement = new MeshElement(this, triEdge1, triEdge2, triEdge3);
            newElement.isRegular = false;
            newElement.SetRowColIndex(colNr, rowNr);
            meshElements.Add(newElement);
            layerNodes.Add(newElement);
            nodesOfCorners.SetNode(newElement);
         }
      }

      /// <summary>
      /// Classifies both ends of an edge against one polygon. hitObject is cleared first. An end at
      /// a contour vertex (within 1e-08) is marked as a corner, and an end that is not a corner but
      /// lies on a segment gets the polygon as hitObject. isCorner is only ever set here, never
      /// cleared.
      /// </summary>
      private void SetWrongNeighbours (Poly2Ex poly2, MeshEdge edge)
      {
         edge.startNode.hitObject = edge.endNode.hitObject = null;
         foreach (Poly2 poly1 in poly2.Contours)
         {
            if (poly1.IsPointOfPoly(edge.startNode.ToVector2(), 1e-08))
            {
               edge.startNode.isCorner = true;
            }
            if (poly1.IsPointOfPoly(edge.endNode.ToVector2(), 1e-08))
            {
               edge.endNode.isCorner = true;
            }
         }
         if(!edge.startNode.isCorner)
         {
            if (IsOnContour(edge.startNode.ToVector2(), poly2))
            {
               edge.startNode.hitObject = poly2;
            }
         }
         if(!edge.endNode.isCorner)
         {
            if (IsOnContour(edge.endNode.ToVector2(), poly2))
            {
               edge.endNode.hitObject = poly2;
            }
         }
      }

      private void SetWrongNeighbours (MeshEdge edge)
      {
         foreach (Poly2Ex poly2ex in geo2DList)
         {
            SetWrongNeighbours(poly2ex, edge);
         }
      }

      /// <summary>
      /// Pairs each layer element's unpaired edges with elements in the four neighbouring cells, or
      /// with the other elements of its own cell. The shared list is cleared inside every call.
      /// </summary>
      private static void RemoveIdentical (int rowL, int colL,
                                           RectNode[,] nodeMap, 
                                           List<MeshElement> nodesOfLayer,
                                           List<MeshElement> exceptNodes)
      {
         List<MeshElement> cleanUpNodeList = new List<MeshElement>();
         foreach (MeshElement node1 in nodesOfLayer)
         {
            GetNodesAround(rowL, colL, nodeMap,
                           cleanUpNodeList,node1,
                           exceptNodes);
         }
      }

      /// <summary>
      /// Resets the node's flags and re-derives them from geo2DList. A vertex within tol makes the
      /// node a corner and sets hitObject to that polygon. Otherwise a segment hit sets only
      /// hitObject. The first polygon that matches wins.
      /// </summary>
      private void ClassifyNode(RectNode node, double tol)
      {
         node.hitObject = null;
         node.isCorner  = false;
         Vector2 point  = node.ToVector2();
         foreach (Poly2Ex poly2ex in geo2DList)
         {
            foreach (Poly2 poly in poly2ex.Contours)
            {
               if (poly.IsPointOfPoly(node.ToVector2(), tol))
               {
                  node.isCorner  = true;
                  node.hitObject = poly2ex;
                  return;
               }
            }
            if (IsOnContour(point, poly2ex))
            {
               node.hitObject = poly2ex;
               return;
            }
         }
      }

      /// <summary>
      /// Links the edges of neighbouring cells whose data is flagged convex: corner edge x1 with
      /// the cell below's x3, x3 with the cell above's x1, and so on around the cell. Out-of-range
      /// indexes at the grid border throw inside each try and are ignored.
      /// </summary>
      private static void ShiftMisoriented(int x1, int x2, int x3, int x4,
                                           int rowL, int colL, RectNode[,] nodeMap)
      {
         for (int j = 0; j < colL; j++)
         {
            for (int i = 0; i < rowL; i++)
            {
               RectNodesData RectNodesData = nodeMap[i, j].arrayMesh as RectNodesData;
               if (RectNodesData != null)
               {
                  if (RectNodesData.convex == true)
                  {
                     try
                     {
                        if (j > 0)
                        {
                           if (RectNodesData.corners[x1].neighbour == null)
                           {
                              RectNodesData NodesData
                                 = nodeMap[i, j - 1].arrayMesh as RectNodesData;
                              if (NodesData != null)
                              {
                                 if (NodesData.convex == true)
                                 {
                                    RectNodesData.corners[x1].neighbour = NodesData.corners[x3];
                                    NodesData.corners[x3].neighbour 
                                       = RectNodesData.corners[x1];
                                 }
                              }
                           }
                        }
                     }
                     catch
                     {
                     }
                     try
                     {
                        if (i < rowL)
                        {
                           if (RectNodesData.corners[x1].neighbour == null)
                           {
                              RectNodesData NodesData
                                 = nodeMap[i + 1, j].arrayMesh as RectNodesData;
                              if (NodesData != null)
                              {
                                 if (NodesData.convex == true)
                                 {
                                    RectNodesData.corners[x2].neighbour 
                                       = NodesData.corners[x4];
                                    NodesData.corners[x4].neighbour = RectNodesData.corners[x2];
                                 }
                              }
                           }
                        }
                     }
                     catch
                     {
                     }
                     try
                     {
                        if (j < colL)
                        {
                           if (RectNodesData.corners[x3].neighbour == null)
                           {
                              RectNodesData NodesData 
                                 = nodeMap[i, j + 1].arrayMesh as RectNodesData;
                              if (NodesData != null)
                              {
                                 if (NodesData.convex == true)
                                 {
                                    RectNodesData.corners[x3].neighbour 
                                       = NodesData.corners[x1];
                                    NodesData.corners[x1].neighbour = RectNodesData.corners[x3];
                                 }
                              }
                           }
                        }
                     }
                     catch
                     {
                     }
                     try
                     {
                        if (i > 0)
                        {
                           if (RectNodesData.corners[x4].neighbour == null)
                           {
                              RectNodesData NodesData
                                 = nodeMap[i - 1, j].arrayMesh as RectNodesData;
                              if (NodesData != null)
                              {
                                 if (NodesData.convex == true)
                                 {
                                    RectNodesData.corners[x4].neighbour 
                                       = NodesData.corners[x2];
                                    NodesData.corners[x2].neighbour = RectNodesData.corners[x4];
                                 }
                              }
                           }
                        }
                     }
                     catch
                     {
                     }
                  }
               }
            }
         }
      }
      /// <summary>
      /// Fills targetNodes with the elements of the four cells next to node1's cell, minus the
      /// excluded ones, and pairs node1's unlinked edges with them. If node1's own cell holds more
      /// than one element, the pairing is repeated against its siblings in that cell.
      /// </summary>
      private static void GetNodesAround(int rowL, int colL,
                                           RectNode[,] nodeMap,
                                           List<MeshElement> targetNodes, MeshElement node1,
                                           List<MeshElement> exceptNodes)
      {
         // The list is shared between calls from RemoveIdentical, so it is emptied first.
         targetNodes.Clear();
         if (node1.rowIndex > 0)
         {
            RectNodesData otherData = nodeMap[node1.columnIndex, node1.rowIndex - 1].arrayMesh as RectNodesData;
            if (otherData != null)
            {
               targetNodes.AddRange(otherData.elements);
            }
         }
         if (node1.columnIndex < rowL)
         {
            RectNodesData otherData = nodeMap[node1.columnIndex + 1, node1.rowIndex].arrayMesh as RectNodesData;
            if (otherData != null)
            {
               targetNodes.AddRange(otherData.elements);
            }
         }
         if (node1.rowIndex < colL)
         {
            RectNodesData otherData = nodeMap[node1.columnIndex, node1.rowIndex + 1].arrayMesh as RectNodesData;
            if (otherData != null)
            {
               targetNodes.AddRange(otherData.elements);
            }
         }
         if (node1.columnIndex > 0)
         {
            RectNodesData otherData = nodeMap[node1.columnIndex - 1, node1.rowIndex].arrayMesh as RectNodesData;
            if (otherData != null)
            {
               targetNodes.AddRange(otherData.elements);
            }
         }
         if (exceptNodes != null)
         {
            foreach (MeshElement node in exceptNodes)
            {
               targetNodes.Remove(node);
            }
         }
         foreach (MeshEdge outEdge in node1.edges)
         {
            if (outEdge.neighbour == null)
            {
               SetRemoveNodes(targetNodes, outEdge);
            }
         }
         RectNodesData node2 = nodeMap[node1.columnIndex, node1.rowIndex].arrayMesh as RectNodesData;
         if (node2 != null)
         {
            if (node2.Count > 1)
            {
               // In a multi-element cell the siblings replace the neighbour candidates. Excluded
               // elements are also removed from the cell's own element list, not just from the
               // candidates.
               targetNodes.Clear();
               if (exceptNodes != null)
               {
                  foreach (MeshElement node in exceptNodes)
                  {
                     node2.elements.Remove(node);
                  }
               }
               foreach (MeshElement other in node2.elements)
               {
                  if (!node1.Equals(other))
                  {
                     targetNodes.Add(other);
                  }
               }
               foreach (MeshEdge outEdge in node1.edges)
               {
                  if (outEdge.neighbour == null)
                  {
                     SetRemoveNodes(targetNodes, outEdge);
                  }
               }
            }
         }
      }
      /// <summary>
      /// Links edge1 with the first edge of any target that Matches it, in both directions, and
      /// stops. If nothing matches, edge1 keeps a null neighbour.
      /// </summary>
      public static void SetRemoveNodes(List<MeshElement> targetNodes, MeshEdge edge1)
      {
         foreach (MeshElement node in targetNodes)
         {
            foreach (MeshEdge edge in node.edges)
            {
               if (edge1.Matches(edge))
               {
                  edge1.neighbour   = edge;
                  edge.neighbour    = edge1;
                  return;
               }
            }
         }
      }

      /// <summary>
      /// Lists the shared-grid cells covered by this geometry. A cell counts when its centre lies
      /// inside some outer contour and inside none of the holes. Planes at D = 0, 0.5 and 1 give
      /// centres 0.25 and 0.75. Hole geometry yields an empty list.
      /// </summary>
      public void CollectGridCells()
      {
         gridCells = new List<GridCell>();
         if (baseProperties.IsHole)
         {
            return;
         }
         MeshGrid grid     = meshGrid;
         Plane[] vref      = grid.GetPlanes('Y', grid.MinY, grid.MaxY);
         Plane[] uref      = grid.GetPlanes('X', grid.MinX, grid.MaxX);
         Vector2 center    = new Vector2();
         foreach (Poly2Ex poly2Ex in geo2DList)
         {
            List<Poly2> poly2 = new List<Poly2>();
            List<Poly2> poly2WithHole = new List<Poly2>();
            int i = 0;
            // Splits each polygon's contours into outer ones and holes so the centre test can
            // subtract the holes.
            while (i < poly2Ex.ContourCount)
            {
               if (poly2Ex.ContourIsHole(i))
               {
                  poly2WithHole.Add(poly2Ex.Contours[i]);
               }
               else
               {
                  poly2.Add(poly2Ex.Contours[i]);
               }
               ++i;
            }
            for (int v = 0; v < vref.Length - 1; v++)
            {
               double dy = vref[v + 1].D - vref[v].D;
               center.y  = vref[v].D + 0.5 * dy;
               for (int u = 0; u < uref.Length - 1; u++)
               {
                  double dx = uref[u + 1].D - uref[u].D;
                  center.x  = uref[u].D + 0.5 * dx;
                  bool inside = false;
                  foreach (Poly2 outer in poly2)
                  {
                     if (outer.IsPointInside(center))
                     {
                        inside = true;
                        foreach (Poly2 hole in poly2WithHole)
                        {
                           if (hole.IsPointInside(center))
                           {
                              inside = false;
                              break;
                           }
                        }
                     }
                     if (inside)
                     {
                        break;
                     }
                  }
                  if (inside)
                  {
                     // The offsets turn local plane indexes into global grid positions.
                     gridCells.Add(new GridCell(grid.columnOffset + u, grid.rowOffset + v));
                  }
               }
            }
         }
      }

      /// <summary>
      /// Node at the crossing of the u and v planes, using each plane's D value as the coordinate.
      /// </summary>
      private RectNode GetNodeSizeSurfaceRef(Plane[] uRef, Plane[] vRef, int uIndex, int vIndex)
      {
         return new RectNode(uRef[uIndex].D, vRef[vIndex].D);
      }

      /// <summary>
      /// Meshes one polygon on the shared grid planes, so wall elements of different polygons line
      /// up cell by cell. It works like CreateGridElements but without node snapping or edge
      /// collapsing. Its unpaired edges go to the edges field.
      /// </summary>
      private void GetWallPoly(Poly2Ex poly2Ex, Plane[] uref, Plane[] vref,
                              List<MeshElement> meshElements)
      {
         List<MeshElement> newElements = new List<MeshElement>();
         int uCount = uref.Length - 1;
         int vCount = vref.Length - 1;
         nodeMap    = new RectNode[uCount + 1, vCount + 1];
         elementNodeMap = new int[uCount + 1, vCount + 1];
         for (int v = 0; v <= vCount; ++v)
         {
            for (int u = 0; u <= uCount; ++u)
            {
               nodeMap[u, v] = GetNodeSizeSurfaceRef(uref, vref, u, v);
               elementNodeMap[u, v] = 0;
            }
         }
         // Placeholder cell size for the first polygon. Each cell replaces it with its own extent,
         // because plane spacing need not be uniform.
         Vector2 boundsHit = new Vector2(0.02, 0.02);
         double refX = 0;
         double refY = 0;

         Poly2 elementPlane = new Poly2();
         elementPlane.AddPoint(new Vector2(refX, refY));
         elementPlane.AddPoint(new Vector2(refX + boundsHit.x, refY));
         elementPlane.AddPoint(new Vector2(refX + boundsHit.x, refY + boundsHit.y));
         elementPlane.AddPoint(new Vector2(refX, refY + boundsHit.y));
         Poly2Ex elementPlaneGeo = new Poly2Ex(elementPlane);
         double planeArea     = boundsHit.x * boundsHit.y;
         List<MeshElement> layerNodes = new List<MeshElement>();
         /***** Set ArryMesh for the Layer *****/
         for (int vIndex = 0; vIndex < vCount; ++vIndex)				// loop through all rows
         {
            for (int uIndex = 0; uIndex < uCount; ++uIndex)			// loop for all Cols
            {
               RectNode node1 = nodeMap[uIndex, vIndex]; // get start pointer of cols
               RectNode node2 = nodeMap[uIndex + 1, vIndex];
               RectNode node3 = nodeMap[uIndex + 1, vIndex + 1];
               RectNode node4 = nodeMap[uIndex, vIndex + 1];

               // Cell extent from the lower-left to the upper-right corner. It serves as both the
               // full area for the intact-cell test and the edge lengths of regular quads.
               boundsHit      = RectNode.DiffVector2(node1, node3);
               planeArea      = boundsHit.x * boundsHit.y;

               node1.CopyTo(elementPlane.Points[0]);
               node2.CopyTo(elementPlane.Points[1]);
               node3.CopyTo(elementPlane.Points[2]);
               node4.CopyTo(elementPlane.Points[3]);
               List<Poly2Ex> dif = 
                  Poly2Ex.ClipPoly2Ex(Poly2Clipper.OperationType.ctIntersection, 
                                      elementPlaneGeo, poly2Ex);
               if (dif != null)
               {
                  if (dif.Count > 0)
                  {
                     double difArea = Math.Abs(dif[0].Area);
                     /***** the Element have the normal element size and is no hole *****/
                     if (Math.Abs(planeArea - difArea) < 1.0e-9)
                     {
                        MeshEdge elementEdge1 = new MeshEdge(node1, node2, boundsHit.x);
                        MeshEdge elementEdge2 = new MeshEdge(node2, node3, boundsHit.y);
                        MeshEdge elementEdge3 = new MeshEdge(node3, node4, boundsHit.x);
                        MeshEdge elementEdge4 = new MeshEdge(node4, node1, boundsHit.y);

                        MeshElement newElement = new MeshElement(this,
                           elementEdge1, elementEdge2, elementEdge3, elementEdge4);
                        newElement.isRegular = true;
                        newElement.SetRowColIndex(uIndex, vIndex, false);
                        newElements.Add(newElement);
                        nodeMap[uIndex, vIndex].arrayMesh = new RectNodesData(newElement);
                     }
                     else // or tesselate
                     {
                        RectNodesData cornerNodes = new RectNodesData();
                        foreach(Poly2Ex tesselateHole in dif)
                        {
                           Poly2 currentPoly          = tesselateHole.Contours[0];
                           AddSurfaceElement(newElements, node1, node2, node3, node4, layerNodes, vIndex, uIndex, cornerNodes, currentPoly);
                        }
                        nodeMap[uIndex, vIndex].arrayMesh = cornerNodes;
                     }
                  }
               }
            }
         }
         ShiftMisoriented(0, 1, 2, 3, uCount, vCount, nodeMap);
         RemoveIdentical(uCount, vCount, nodeMap, layerNodes, null);

         foreach (MeshElement element in newElements)
         {
            foreach (MeshEdge edge in element.edges)
            {
               if (edge.neighbour == null)
               {
                  SetWrongNeighbours(poly2Ex, edge);
               }
            }
         }
         // Sets TOL for this instance. Later calls that do not rebuild the node grid keep this
         // value.
         TOL = 0.0005;
         foreach (MeshElement dataNodes in newElements)
         {
            foreach (MeshEdge outEdge in dataNodes.edges)
            {
               if (outEdge.neighbour == null)
               {
                  SetWrongNeighbours(poly2Ex, outEdge);
                  edges.Add(outEdge);
               }
            }
         }
         meshElements.AddRange(newElements);
      }

      /// <summary>
      /// Creates wall elements for every polygon on the grid's X and Y planes. It resets the
      /// elements field, and a hole produces nothing. All polygons share one set of planes.
      /// </summary>
      public void CreateWallElements(List<MeshElement> meshElements)
      {
         elements = new List<MeshElement>();
         if (baseProperties.IsHole)
         {
            return;
         }
         MeshGrid grid   = meshGrid;
         Plane[] vref    = grid.GetPlanes('Y', grid.MinY, grid.MaxY);
         Plane[] uref    = grid.GetPlanes('X', grid.MinX, grid.MaxX);
         foreach (Poly2Ex poly2Ex in geo2DList)
         {
            GetWallPoly(poly2Ex, uref, vref, meshElements);
         }
      }

      /// <summary>
      /// Gathers the irregular elements and the regular border elements and links their matching
      /// edges. Regular interior quads are left out, since grid linking already connected them. Any
      /// exception is logged and swallowed.
      /// </summary>
      public void ConnectElements()
      {
         try
         {
            List<MeshElement> openElements = new List<MeshElement>();
            foreach (MeshElement element in elements)
            {
               if (element.isRegular)
               {
                  if (!element.isBorder)
                  {
                     continue;
                  }
               }
               openElements.Add(element);
            }
            ConnectNeighbours(openElements);
         }
         catch (Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.Error);
         }
      }

      /// <summary>
      /// Pairwise search over all elements, edge by edge, with tolerance 1e-07. An edge that
      /// matches several other edges keeps the last match, and every match is written back to the
      /// other edge too.
      /// </summary>
      private static void ConnectNeighbours(List<MeshElement> meshElements)
      {
         foreach (MeshElement element in meshElements)
         {
            foreach (MeshEdge edge in element.edges)
            {
               if (edge.neighbour == null)
               {
                  foreach (MeshElement other in meshElements)
                  {
                     if (!element.Equals(other))
                     {
                        foreach (MeshEdge otherEdge in other.edges)
                        {
                           if (edge.Matches(otherEdge, 1e-07))
                           {
                              edge.neighbour = otherEdge;
                              otherEdge.neighbour = edge;
                           }
                        }
                     }
                  }
               }
            }
         }
      }

      /// <summary>
      /// Rebuilds the node pool from the elements, reclassifies every node against the contours,
      /// and makes each element's edges form a closed ring. It then registers each edge on its
      /// start node and caches the element area. Free interior nodes with 3 or more edges get their
      /// edges sorted by direction. Fixed-coordinate meshes are left unchanged.
      /// </summary>
      public void SortNodeEdges()
      {
         if (HasElementCoords)
         {
            return;
         }
         nodes.Clear();
         foreach (MeshElement element in elements)
         {
            foreach (MeshEdge edge in element.edges)
            {
               // Start nodes missing from the pool are replaced by the pooled node at the same
               // spot, through FindNode. Elements that meet at one point therefore end up sharing
               // a single instance.
               if (!nodes.Contains(edge.startNode))
               {
                  edge.startNode = FindNode(edge.startNode);
               }
            }
         }
         foreach (RectNode node in nodes)
         {
            ClassifyNode(node, 1e-05);
         }
         foreach (MeshElement element in elements)
         {
            for (int i = 0; i < element.edges.Length; i++)
            {
               // Edge i ends where edge i + 1 starts, wrapping to edge 0. This closes each
               // element's ring on the shared start nodes set above.
               int j = (i + 1) % element.edges.Length;
               MeshEdge edge = element.edges[i];
               edge.endNode = element.edges[j].startNode;
               edge.startNode.AddEdge(edge);
            }
            element.area = element.GetArea();
         }
         foreach (RectNode node in nodes)
         {
            if (node.edges.Count >= 3 && node.hitObject == null && !node.isCorner)
            {
               double angle = 0.0;
               double[] angles = new double[node.edges.Count];
               int index = 0;
               foreach (MeshEdge edge in node.edges)
               {
                  // The direction of each outgoing edge, measured from +x and mapped to [0, 2π).
                  // An edge pointing down the y axis gives -π/2 and becomes 3π/2.
                  angle = Math.Atan2(edge.endNode[2] - edge.startNode[2], edge.endNode[1] - edge.startNode[1]);
                  if (angle < 0.0)
                  {
                     angle += 2.0 * Math.PI;
                  }
                  angles[index] = angle;
                  index++;
               }
               SortByAngle(node, angles);
            }
         }
      }

      /// <summary>
      /// Shell sort with halving gaps. Edges and their angles are swapped together, so the two
      /// lists stay aligned and the node's edges end up in ascending angle order.
      /// </summary>
      private static void SortByAngle(RectNode node, double[] angles)
      {
         int count = node.edges.Count;
         for (int gap = count / 2; gap > 0; gap /= 2)
         {
            for (int i = gap; i < count; i++)
            {
               for (int j = i - gap; j >= 0 && angles[j] > angles[j + gap]; j -= gap)
               {
                  int k = j + gap;
                  MeshEdge tempEdge = node.edges[j];
                  node.edges[j] = node.edges[k];
                  node.edges[k] = tempEdge;
                  // SortNodeEdges rebuilds each element's ring so that edge i ends where edge j
                  // starts. The node collection is rebuilt first, so that the AddEdge calls
                  // register edges on the shared RectNode instances.
                  double tempAngle = angles[j];
                  angles[j] = angles[k];
                  angles[k] = tempAngle;
               }
            }
         }
      }

      /// <summary>
      /// One smoothing sweep. Each free interior node with 3 or more edges moves to the centroid of
      /// its neighbour ring. The return value is the sum of the distances evaluated, or 0 when
      /// fixed coordinates exist or an exception is logged.
      /// </summary>
      private double SmoothStep()
      {
         if (HasElementCoords)
         {
            return 0.0;
         }
         double totalShift = 0.0;
         try
         {
            foreach (RectNode node in nodes)
            {
               if (node.edges.Count >= 3 && node.hitObject == null && !node.isCorner)
               {
                  List<MeshElement> touchedElements = new List<MeshElement>();
                  foreach (MeshEdge edge in node.edges)
                  {
                     if (!touchedElements.Contains(edge.parent))
                     {
                        touchedElements.Add(edge.parent);
                     }
                  }
                  Vector2 oldPosition = node.ToVector2();
                  Poly2 ring = new Poly2();
                  foreach (MeshEdge edge in node.edges)
                  {
                     // For an edge of a border element near the boundary, the ring point is placed
                     // at 1.5 times the edge length instead of at its end. This moves the
                     // centroid, and so the node, towards that neighbour. An edge of length 1
                     // gives a ring point 1.5 away.
                     if (edge.parent.GetBorderCount() > 0 && TouchesBoundary(edge))
                     {
                        double dx = edge.endNode.X - edge.startNode.X;
                        double dy = edge.endNode.Y - edge.startNode.Y;
                        Vector2 farPoint = new Vector2(edge.startNode.X + 1.5 * dx, edge.startNode.Y + 1.5 * dy);
                        ring.Points.Add(farPoint);
                     }
                     else
                     {
                        ring.Points.Add(edge.endNode.ToVector2());
                     }
                  }
                  Vector2 centroid = ring.GetCentroid();
                  double shift = oldPosition.GetDistanceTo(centroid);
                  // Shifts of 0.0001 or less are counted but not applied. A larger shift is
                  // skipped without being counted if the centroid falls outside the ring, as it
                  // can in a folded star.
                  if (shift > 0.0001)
                  {
                     if (!ring.IsPointInside(centroid))
                     {
                        continue;
                     }
                     node[1] = centroid.x;
                     node[2] = centroid.y;
                     // Each element around the moved node is updated so that its cached geometry
                     // follows the new position.
                     foreach (MeshElement element in touchedElements)
                     {
                        element.Update();
                     }
                  }
                  totalShift += shift;
               }
            }
            return totalShift;
         }
         catch (Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.Error);
            return 0.0;
         }
      }

      /// <summary>
      /// True when either end of the edge, or any end of another edge of the same element, is a
      /// corner or lies on the contour.
      /// </summary>
      private static bool TouchesBoundary(MeshEdge edge)
      {
         if (edge.endNode.hitObject != null || edge.endNode.isCorner)
         {
            return true;
         }
         if (edge.startNode.hitObject != null || edge.startNode.isCorner)
         {
            return true;
         }
         foreach (MeshEdge other in edge.parent.edges)
         {
            if (other.startNode.hitObject != null || other.startNode.isCorner)
            {
               return true;
            }
            if (other.endNode.hitObject != null || other.endNode.isCorner)
            {
               return true;
            }
         }
         return false;
      }

      /// <summary>
      /// Repeats SmoothStep up to maxIterations times. It stops early once the total shift falls
      /// below limit, or once it changes by less than 1e-05 times the length factor between sweeps.
      /// Shifts of 0.5, 0.2 and 0.2000001 stop at the third sweep. The last total is returned.
      /// </summary>
      public double Smooth(int maxIterations, double limit)
      {
         if (HasElementCoords)
         {
            return 0.0;
         }
         double shift     = 0.0;
         double lastShift = 1e+99;
         for (int i = 0; i < maxIterations; i++)
         {
            shift = SmoothStep();
            if (shift < limit)
            {
               break;
            }
            if (Math.Abs(lastShift - shift) < 1e-05 * SuperElementMesh.LengthFactor)
            {
               break;
            }
            lastShift = shift;
         }
         return shift;
      }

      internal class EdgePair
      {
         public MeshEdge First;
         public MeshEdge Second;
      }
   }
}
