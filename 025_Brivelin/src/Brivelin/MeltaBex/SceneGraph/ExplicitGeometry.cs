/*
 * Collects polygon input, turns it into indexed triangles and answers geometry queries for a
 * scene-graph node that also serves as its own display list. Each AddVertex or AddHoleVertex call
 * stages a vertex in m_InputVertices and its position in the contours of m_Poly. AddFace then
 * checks that staged face, triangulates it into m_Vertices and m_Faces with one normal per
 * triangle, and clears the staging. Adding vertices sets m_NeedOptimize; the getters for vertices,
 * faces and edges then merge duplicate vertices and drop the cached edge table first. The edge
 * table is rebuilt lazily, sorted by vertex pair, and serves the edge lookups and the sharp-edge
 * test.
 */
using System;
using System.Collections.Generic;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Geometry;
using Brivelin.MeltaBex.Public;
using A;

namespace Brivelin.MeltaBex.SceneGraph
{
    internal class ExplicitGeometry : global::A.SceneNode, IGeometryNode, IDisplayList
    {
        // local bounds
        private IBounds m_Bounds;

        /// <summary>
        /// Reference-counted. The count is raised when the node takes the material and lowered when
        /// it lets it go.
        /// </summary>
        private IMaterial m_Material;

        /// <summary>
        /// Set by each stored triangle vertex. While it is true, m_Vertices still holds one entry
        /// per triangle corner, with no duplicates merged yet.
        /// </summary>
        private bool m_NeedOptimize;
        
        /// <summary>
        /// Final per-corner vertices that m_Faces indexes into. Once OptimizeGeometry has run,
        /// equal vertices are stored only once.
        /// </summary>
        private VertexArray m_Vertices;

        /// <summary>
        /// Staging for the face being built. Its order matches the points appended across all
        /// contours of m_Poly, and AddFace empties it.
        /// </summary>
        private VertexArray m_InputVertices;
        /// <summary>
        /// Contours of the pending face. Contour 0 is the outer boundary and contour k+1 is hole k.
        /// It is created on the first staged vertex.
        /// </summary>
        private Poly3Ex m_Poly;

        /// <summary>
        /// Number of triangles stored. It can be smaller than m_Faces.Length / 3, because that
        /// array keeps spare capacity.
        /// </summary>
        private int m_FaceCount;
        /// <summary>
        /// Three vertex indices per triangle, stored back to back. Triangle i uses entries 3i, 3i+1
        /// and 3i+2.
        /// </summary>
        private int[] m_Faces;
        private int m_EdgeCount;
        /// <summary>
        /// Sorted by (v1, v2) through EdgeComparer, so it can be binary-searched. Null means it
        /// must be rebuilt by UpdateNeighbors.
        /// </summary>
        private VertexEdge[] m_Edges;
        /// <summary>
        /// One normal per stored triangle. All triangles produced by one AddFace call share the
        /// same face normal.
        /// </summary>
        private Vector3[] m_FaceNormals;

        /// <summary>
        /// The bounds start reset, so Drawable stays false until the first triangle vertex is
        /// stored.
        /// </summary>
        public ExplicitGeometry(ISceneNodeFactory factory)
            : base(factory)
        {
            m_Material = SceneManager.DefaultMaterial;

            m_Bounds = new BoundingBox();
            m_Bounds.Reset();

            m_Vertices = new VertexArray();
            m_InputVertices = new VertexArray();
        }

        #region IGeometryNode Members

        public override IBounds LocalBounds
        {
            get { return m_Bounds; }
        }

        public override bool Drawable
        {
            get { return !m_Bounds.Empty; }
        }

        /// <summary>
        /// The node returns itself, so the renderer reads its triangles straight from this object's
        /// IDisplayList members.
        /// </summary>
        public override IDisplayList DisplayList
        {
            get { return this; }
        }

        /// <summary>
        /// Replaces this node's geometry with a copy of another ExplicitGeometry. Vertices, faces,
        /// face normals and edges are copied; the material is either shared or cloned.
        /// </summary>
        public override void CopyFrom(ISceneNode sourceNode, bool cloneMaterials, bool cloneTextures)
        {
            // Only another ExplicitGeometry exposes the private arrays that the copy below reads.
            if (!(sourceNode is ExplicitGeometry))
            {
                throw new BaseInvalidOperationException(LN.L(241289));
            }

            base.CopyFrom(sourceNode, cloneMaterials, cloneTextures);

            // UnRefer resources
            if (m_Material != null)
            {
                // Releases this node's hold on its current material before the source's material
                // is taken at the end.
                m_Material.ReferenceCount--;
            }
            m_Vertices.Clear();
            m_InputVertices.Reset();
            m_Poly = null;
            m_Edges = null;
            m_EdgeCount = 0;
            m_FaceNormals = null;

            // Copy all values
            ExplicitGeometry src = sourceNode as ExplicitGeometry;
            m_Bounds.CopyValuesFrom(src.m_Bounds);
            m_Vertices = src.m_Vertices.Clone();
            m_FaceCount = src.m_FaceCount;
            // The face and normal arrays are sized exactly to the source count. The next private
            // AddFace call therefore grows them before writing.
            if (m_FaceCount > 0)
            {
                m_Faces = new int[m_FaceCount * 3];
                Array.Copy(src.m_Faces, 0, m_Faces, 0, m_FaceCount * 3);

                m_FaceNormals = new Vector3[m_FaceCount];
                for (int i = 0; i < m_FaceCount; ++i)
                {
                    // Each normal is cloned so that later edits to one node's normals cannot reach
                    // the other node.
                    m_FaceNormals[i] = (Vector3)src.m_FaceNormals[i].Clone();
                }
            }
            m_EdgeCount = src.m_EdgeCount;
            if (m_EdgeCount != 0)
            {
                m_Edges = new VertexEdge[m_EdgeCount];
                Array.Copy(src.m_Edges, 0, m_Edges, 0, m_EdgeCount);
            }
            // Copying the flag keeps the lazy merge pending when the source had not been optimized
            // yet.
            m_NeedOptimize = src.m_NeedOptimize;

            if (cloneMaterials)
            {
                m_Material = sourceNode.Material.Clone(cloneTextures);
            }
            else
            {
                m_Material = sourceNode.Material;
            }
            // The count is raised whether the material was cloned or shared, which balances the
            // decrement done at the start.
            m_Material.ReferenceCount++;
        }

        /// <summary>
        /// Tells, for each of a triangle's three edges, whether it is a hard crease. aSharp covers
        /// corners 0–1, bSharp covers 1–2 and cSharp covers 2–0. An edge is smooth only when a
        /// neighbouring face exists and the two normals are parallel or antiparallel.
        /// </summary>
        public override void GetFaceBorderInfo(int face, out bool aSharp, out bool bSharp, out bool cSharp)
        {
            // Every edge starts as sharp. Open borders, edges that are not found and a missing
            // edge table all stay sharp.
            aSharp = bSharp = cSharp = true;

            // Optimize and update neighbor information
            if (m_NeedOptimize) OptimizeGeometry();
            // Optimizing first matters because it nulls m_Edges. The edge table is then rebuilt
            // against the merged vertex indices.
            if (m_Edges == null) UpdateNeighbors();

            //
            // Check for sharp edges
            //

            if ((m_Edges == null) || (m_EdgeCount == 0))
            {
                // With no edge table, all three edges are reported as sharp.
                return;
            }

            try
            {
                // Extract indices of face
                int offset = (face * 3);
                // Extract positions of vertices in face
                VertexEdge edge = new VertexEdge();
                EdgeComparer comparer = new EdgeComparer();

                // 0: CA
                // 1: AB
                // 2: BC
                for (int i = 0; i < 3; ++i)
                {
                    // Corner i and the next corner (wrapping 2→0) form edge i. For example, face
                    // (4, 9, 2) checks (4,9), (9,2) and then (2,4).
                    int a = m_Faces[offset + i];
                    int b = m_Faces[offset + (i + 1) % 3];
                    // The key is stored with the smaller index first, to match how UpdateNeighbors
                    // stores edges. This lets the binary search find either winding.
                    edge.v1 = Math.Min(a, b);
                    edge.v2 = Math.Max(a, b);
                    int foundEdge = Array.BinarySearch(m_Edges, edge, comparer);
                    if (foundEdge >= 0)
                    {
                        // f2 stays -1 for a border edge that only one triangle uses. Such an edge
                        // is left sharp.
                        if (m_Edges[foundEdge].f1 >= 0 && m_Edges[foundEdge].f2 >= 0)
                        {
                            // edge shared between two faces
                            double prod = Math.Abs(m_Edges[foundEdge].dot);
                            // The edge counts as smooth when |dot| ≥ 0.9999. Coplanar neighbours
                            // (dot 1) are smooth; neighbours at 90° (dot 0) give 1 − 0 > 0.0001,
                            // so that edge stays sharp.
                            if (!((1.0 - prod) > 0.0001))
                            {
                                // Any exception here, for example from an out-of-range face index,
                                // is swallowed. The flags already set are returned as they are.
                                switch (i)
                                {
                                    case 0: aSharp = false; break;
                                    case 1: bSharp = false; break;
                                    case 2: cSharp = false; break;
                                }
                            }
                        }
                    }
                }
            }
            catch { }
        }

        #endregion

        #region IDisplayList Members

        /// <summary>
        /// Drops all stored and staged geometry and resets the bounds. It then notifies every
        /// renderer through ObjectRemovedFromSceneGraph, passing null.
        /// </summary>
        public virtual void ClearGeometry()
        {
            m_Bounds.Reset();
            m_Vertices.Clear();
            m_InputVertices.Reset();
            m_Poly = null;
            m_FaceCount = 0;
            m_Faces = null;
            m_EdgeCount = 0;
            m_Edges = null;
            m_FaceNormals = null;
            m_NeedOptimize = false;

            // Inform renderers
            IRendererEnumerator renderers = SceneManager.Renderers.GetEnumerator();
            try
            {
                while (renderers.MoveNext())
                {
                    // The enumerator is disposed in the finally block even if a renderer throws,
                    // but only when it implements IDisposable.
                    renderers.Current.ObjectRemovedFromSceneGraph(null);
                }
            }
            finally
            {
                IDisposable disposable = renderers as IDisposable;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
        }

        /// <summary>
        /// Unpacks the position, normal and texture coordinate of a Vertex3 into the full overload.
        /// </summary>
        public void AddVertex(Vertex3 vtx)
        {
            if (vtx == null)
            {
                throw new BaseArgumentNullException(LN.L(241380));
            }

            AddVertex(vtx.Position.x, vtx.Position.y, vtx.Position.z, vtx.Normal.x, vtx.Normal.y, vtx.Normal.z, vtx.TextureCoordinate.x, vtx.TextureCoordinate.y);
        }

        public virtual void AddVertex(Vector3 vtx, Vector2 tex)
        {
            if (vtx == null)
            {
                throw new BaseArgumentNullException(LN.L(241380));
            }
            if (tex == null)
            {
                throw new BaseArgumentNullException(LN.L(19519));
            }

            // The normal is passed as zero. AddFace later replaces it with the face normal,
            // because its squared length is below 1e-5.
            AddVertex(vtx.x, vtx.y, vtx.z, 0, 0, 0, tex.x, tex.y);
        }

        public virtual void AddVertex(Vector3 vtx, Vector3 nrm, Vector2 tex)
        {
            if (vtx == null)
            {
                throw new BaseArgumentNullException(LN.L(241380));
            }
            if (nrm == null)
            {
                throw new BaseArgumentNullException(LN.L(241387));
            }
            if (tex == null)
            {
                throw new BaseArgumentNullException(LN.L(19519));
            }

            AddVertex(vtx.x, vtx.y, vtx.z, nrm.x, nrm.y, nrm.z, tex.x, tex.y);
        }

        public virtual void AddVertex(double x, double y, double z, double u, double v)
        {
            AddVertex(x, y, z, 0, 0, 0, u, v);
        }


        /// <summary>
        /// The core staging overload that all AddVertex forms reach. It stores the vertex in
        /// m_InputVertices and the position in contour 0 of m_Poly. Nothing reaches m_Vertices
        /// until AddFace is called.
        /// </summary>
        public virtual void AddVertex(double x, double y, double z, double nx, double ny, double nz, double u, double v)
        {
            // Normalize custom normal
            double l = Math.Sqrt(nx * nx + ny * ny + nz * nz);
            // A normal with (near) zero length is divided by 1 and so stays zero. It is left for
            // AddFace to repair.
            if (l < Double.Epsilon)
            {
                l = 1.0;
            }
            // Check texture coordinates for NaNs
            if (Double.IsNaN(u) || Double.IsNegativeInfinity(u) || Double.IsPositiveInfinity(u))
            {
                // Non-finite texture coordinates are set to 0 here, so AddFace later sees only
                // finite u and v from these paths.
                u = 0;
            }
            if (Double.IsNaN(v) || Double.IsNegativeInfinity(v) || Double.IsPositiveInfinity(v))
            {
                v = 0;
            }

            // Add vertex
            Vertex vertex;
            vertex.u = u;
            vertex.v = v;
            vertex.nx = nx / l;
            vertex.ny = ny / l;
            vertex.nz = nz / l;
            vertex.x = x;
            vertex.y = y;
            vertex.z = z;
            // The returned index is not used; only the order of vertices matters to AddFace.
            int vcp4 = m_InputVertices.Add(ref vertex);

            if (m_Poly == null)
            {
                m_Poly = new Poly3Ex();
            }
            // After AddFace clears the contours, m_Poly is kept but empty. This check re-creates
            // the outer contour for the next face.
            if (m_Poly.ContourCount < 1)
            {
                int contour = m_Poly.Contours.Add(new Poly3());
            }

            int pointIdx = m_Poly.Contours[0].Points.Add(new Vector3(x, y, z));
        }

        /// <summary>
        /// A plain alias for the full AddVertex overload.
        /// </summary>
        public virtual void AddVertex2(double x, double y, double z, double nx, double ny, double nz, double u, double v)
        {
            AddVertex(x, y, z, nx, ny, nz, u, v);
        }

        /// <summary>
        /// Stages a hole vertex with a zero normal. AddFace repairs that normal as it does for
        /// outer vertices.
        /// </summary>
        public void AddHoleVertex(int HoleIdx, Vector3 vtx, Vector2 tex)
        {
            if (vtx == null)
            {
                throw new BaseArgumentNullException(LN.L(241380));
            }
            if (tex == null)
            {
                throw new BaseArgumentNullException(LN.L(19519));
            }

            AddHoleVertex(HoleIdx, vtx.x, vtx.y, vtx.z, 0, 0, 0, tex.x, tex.y);
        }

        public virtual void AddHoleVertex(int HoleIdx, Vector3 vtx, Vector3 nrm, Vector2 tex)
        {
            if (vtx == null)
            {
                throw new BaseArgumentNullException(LN.L(241380));
            }
            if (nrm == null)
            {
                throw new BaseArgumentNullException(LN.L(241387));
            }
            if (tex == null)
            {
                throw new BaseArgumentNullException(LN.L(19519));
            }

            AddHoleVertex(HoleIdx, vtx.x, vtx.y, vtx.z, nrm.x, nrm.y, nrm.z, tex.x, tex.y);
        }

        public virtual void AddHoleVertex(int HoleIdx, double x, double y, double z, double u, double v)
        {
            AddHoleVertex(HoleIdx, x, y, z, 0, 0, 0, u, v);
        }

        /// <summary>
        /// Stages a vertex that belongs to hole HoleIdx. Its position goes into contour HoleIdx + 1
        /// of m_Poly, and the vertex itself is appended to the same staging array as outer
        /// vertices.
        /// </summary>
        public virtual void AddHoleVertex(int HoleIdx, double x, double y, double z, double nx, double ny, double nz, double u, double v)
        {
            // The check runs before anything is staged, so a rejected call leaves m_InputVertices
            // unchanged.
            if (HoleIdx < 0)
            {
                throw new BaseArgumentOutOfRangeException(LN.L(241394));
            }

            // Normalize custom normal
            double l = Math.Sqrt((nx * nx) + (ny * ny) + (nz * nz));
            // This overload treats a normal as zero below length 1e-8, while the outer-vertex
            // overload uses Double.Epsilon.
            if (l < 1e-8)
            {
                l = 1.0;
            }
            // Check texture coordinates for NaNs
            if (Double.IsNaN(u) || Double.IsNegativeInfinity(u) || Double.IsPositiveInfinity(u))
            {
                u = 0;
            }
            if (Double.IsNaN(v) || Double.IsNegativeInfinity(v) || Double.IsPositiveInfinity(v))
            {
                v = 0;
            }

            // Add vertex
            Vertex vertex;
            vertex.u = u;
            vertex.v = v;
            vertex.nx = nx / l;
            vertex.ny = ny / l;
            vertex.nz = nz / l;
            vertex.x = x;
            vertex.y = y;
            vertex.z = z;
            int vcp4 = m_InputVertices.Add(ref vertex);

            // Shifts the hole index past the outer contour, so hole 0 is stored in contour 1.
            ++HoleIdx;
            if (m_Poly == null)
            {
                m_Poly = new Poly3Ex();
            }
            if (m_Poly.ContourCount < 1)
            {
                m_Poly.Contours.Add(new Poly3());
            }

            // Any missing contours are created empty. For example, hole 2 with only contour 0
            // present adds contours 1, 2 and 3, and the point goes to contour 3. AddFace later
            // drops the empty ones because they have fewer than 3 points.
            if (m_Poly.ContourCount <= HoleIdx)
            {
                while (m_Poly.ContourCount <= HoleIdx)
                {
                    int template = m_Poly.Contours.Add(new Poly3());
                }
            }
            m_Poly.Contours[HoleIdx].Points.Add(new Vector3(x, y, z));
        }

        public virtual void AddHoleVertex2(int HoleIdx, double x, double y, double z, double nx, double ny, double nz, double u, double v)
        {
            AddHoleVertex(HoleIdx, x, y, z, nx, ny, nz, u, v);
        }

        /// <summary>
        /// Turns one simple polygon into a face. Each point is staged with a freshly constructed
        /// Vector2 as its texture coordinate and a zero normal.
        /// </summary>
        public virtual void AddPolygon(Poly3 poly)
        {
            if (poly == null || poly.Points.Count == 0)
            {
                return;
            }

            // Add all points as vertices
            foreach (Vector3 vtx in poly.Points)
            {
                AddVertex(vtx, new Vector2());
            }
            // AddFace also triangulates any vertices already staged before this call, together
            // with this polygon's points.
            AddFace();
        }

        public virtual void AddPolygons(Poly3List polys)
        {
            if (polys == null || polys.Count == 0)
            {
                return;
            }

            // Add all polygons
            foreach (Poly3 poly in polys)
            {
                AddPolygon(poly);
            }
        }

        /// <summary>
        /// Stages the outer contour and then each hole contour of a polygon with holes before
        /// closing one face. Contour k of the input becomes hole k−1.
        /// </summary>
        public virtual void AddPolygon(Poly3Ex poly)
        {
            if (poly == null || poly.ContourCount == 0)
            {
                return;
            }

            // Add all points as vertices
            foreach (Vector3 vtx in poly.Contours[0].Points)
            {
                AddVertex(vtx, new Vector2());
            }
            // add holes
            for (int cursor = 1; cursor < poly.ContourCount; cursor++)
            {
                foreach (Vector3 vtx in poly.Contours[cursor].Points)
                {
                    // cursor − 1 is shifted back by AddHoleVertex, so the hole lands in the same
                    // contour index it had in the input.
                    AddHoleVertex(cursor - 1, vtx, new Vector2());
                }
            }
            AddFace();
        }

        public virtual void AddPolygons(Poly3ExList polys)
        {
            if (polys == null || polys.Count == 0)
            {
                return;
            }

            // Add all polygons
            foreach (Poly3Ex poly in polys)
            {
                AddPolygon(poly);
            }
        }

        /// <summary>
        /// Turns the pending contour vertices into triangles. Its steps are: drop contours with
        /// fewer than 3 points, reject non-finite positions, make inner contours holes, get a face
        /// normal, repair the vertex normals against it, then triangulate. Every early exit resets
        /// m_InputVertices and clears the contours, except the second check, so a broken face
        /// never leaks into the next one.
        /// </summary>
        public virtual void AddFace()
        {
            // When there are fewer than 3 input vertices, the pending contours are discarded
            // together with the vertices.
            if (m_InputVertices.Count < 3)
            {
                // m_Poly is dropped as well as the vertices, so the next staged vertex starts from
                // a fresh contour set.
                m_InputVertices.Reset();
                m_Poly = null;
                return;
            }

            // check contours
            for (int cursor = m_Poly.ContourCount - 1; cursor >= 0; cursor--)
            {
                // Contours are walked from the end so RemoveAt does not shift the ones still to be
                // checked. A hole with 2 points is dropped while its vertices stay staged.
                if (m_Poly.Contours[cursor].PointCount < 3)
                {
                    m_Poly.Contours.RemoveAt(cursor);
                }
            }
            if (m_Poly.ContourCount == 0)
            {
                return;
            }

            // Check for invalid vertices (BT#32157)
            for (int i = 0; i < m_InputVertices.Count; ++i)
            {
                // Only positions are checked here; non-finite normals are repaired further down
                // instead of rejecting the face.
                Vertex vtx = m_InputVertices.GetItem(i);
                if (Double.IsNaN(vtx.x) || Double.IsInfinity(vtx.x) ||
                    Double.IsNaN(vtx.y) || Double.IsInfinity(vtx.y) ||
                    Double.IsNaN(vtx.z) || Double.IsInfinity(vtx.z))
                {
                    m_InputVertices.Reset();
                    m_Poly.Contours.Clear();
                    return;
                }
            }

            // Revert inner contours that are not oriented as holes
            for (int cursor = 0; cursor < m_Poly.ContourCount; cursor++)
            {
                // Inner contours must have the hole orientation that ContourIsHole tests, so that
                // the tesselator cuts them out rather than filling them.
                if (cursor > 0 && !m_Poly.ContourIsHole(cursor))
                {
                    m_Poly.Contours[cursor].Revert();
                }
            }

            // Calculate normal
            Vector3 faceNormal;
            // A single triangle gets its normal from the cross product of its own edges,
            // normalized. Any other face asks m_Poly for a best-fit plane.
            if (m_InputVertices.Count == 3 && m_Poly.ContourCount == 1)
            {
                // Check for degenerated faces (BT#32157)

                bool degenerated = false;

                {
                    Vertex a = m_InputVertices.GetItem(0);
                    Vertex b = m_InputVertices.GetItem(1);
                    Vertex c = m_InputVertices.GetItem(2);

                    // Normalize returns the length before scaling. Any side shorter than 1e-5
                    // marks the triangle as degenerate.
                    Vector3 d = new Vector3(b.x - a.x, b.y - a.y, b.z - a.z);
                    if (d.Normalize() < 1e-5)
                    {
                        degenerated = true;
                    }
                    Vector3 e = new Vector3(c.x - a.x, c.y - a.y, c.z - a.z);
                    if (e.Normalize() < 1e-5)
                    {
                        degenerated = true;
                    }
                    Vector3 f = new Vector3(b.x - c.x, b.y - c.y, b.z - c.z);
                    if (f.Normalize() < 1e-5)
                    {
                        degenerated = true;
                    }

                    // The cross product of the unit edges AB and AC has length sin(angle at A).
                    // Below 1e-5 the three points are nearly collinear.
                    faceNormal = new Vector3();
                    faceNormal.x = d.y * e.z - d.z * e.y;
                    faceNormal.y = d.z * e.x - d.x * e.z;
                    faceNormal.z = d.x * e.y - d.y * e.x;
                    if (faceNormal.Normalize() < 1e-5)
                    {
                        degenerated = true;
                    }
                }

                // A degenerate triangle is dropped entirely, so no zero-area face reaches m_Faces.
                if (degenerated)
                {
                    m_InputVertices.Reset();
                    m_Poly.Contours.Clear();
                    return;
                }
            }
            else
            {
                try
                {
                    // A failure of the plane fit discards the staged face instead of passing the
                    // exception on.
                    faceNormal = m_Poly.GetPolygonPlane().Normal;
                }
                catch
                {
                    m_InputVertices.Reset();
                    m_Poly.Contours.Clear();
                    return;
                }

                // check if we have a valid normal (BT#34540)
                if (faceNormal.Length < Double.Epsilon)
                {
                    // Falls back to the mean of the first three vertex normals. Example: normals
                    // (0,0,1), (0,0,1) and (0,0,0) give (0,0,2/3), which is then normalized to
                    // (0,0,1).
                    Vertex v1 = m_InputVertices.GetItem(0);
                    Vertex v2 = m_InputVertices.GetItem(1);
                    Vertex v3 = m_InputVertices.GetItem(2);
                    faceNormal.x = (v1.nx + v2.nx + v3.nx) / 3.0;
                    faceNormal.y = (v1.ny + v2.ny + v3.ny) / 3.0;
                    faceNormal.z = (v1.nz + v2.nz + v3.nz) / 3.0;
                    // All-zero or cancelling normals leave nothing to orient the face by, so the
                    // face is dropped.
                    if (faceNormal.Normalize() < Double.Epsilon)
                    {
                        // Degenerated face
                        m_InputVertices.Reset();
                        m_Poly.Contours.Clear();
                        return;
                    }
                }
            }

            // Check normals of vertices (BT#32157 also fix of #34930)
            for (int i = 0; i < m_InputVertices.Count; ++i)
            {
                // Each vertex normal is forced to agree with the face normal. Non-finite or
                // near-zero normals are replaced; normals nearly perpendicular to the face are
                // replaced; normals pointing away from the face are flipped.
                Vertex vtx = m_InputVertices.GetItem(i);
                if (Double.IsNaN(vtx.nx) || Double.IsInfinity(vtx.nx) ||
                    Double.IsNaN(vtx.ny) || Double.IsInfinity(vtx.ny) ||
                    Double.IsNaN(vtx.nz) || Double.IsInfinity(vtx.nz))
                {
                    vtx.nx = faceNormal.x;
                    vtx.ny = faceNormal.y;
                    vtx.nz = faceNormal.z;
                }
                else
                {
                    // check length of normal
                    double l = vtx.nx * vtx.nx + vtx.ny * vtx.ny + vtx.nz * vtx.nz;
                    // The value compared is the squared length, so the cutoff of 1e-5 means a
                    // length of about 0.0032.
                    if (l < 1e-5)
                    {
                        vtx.nx = faceNormal.x;
                        vtx.ny = faceNormal.y;
                        vtx.nz = faceNormal.z;
                    }
                    else
                    {
                        // check angle to face normal
                        double prod = vtx.nx * faceNormal.x + vtx.ny * faceNormal.y + vtx.nz * faceNormal.z;
                        // |dot| < 0.25 means the normal is more than about 75.5° from the face
                        // normal, or from its opposite. Example: a vertex normal (0,0,−1) on face
                        // normal (0,0,1) gives dot −1, so it is flipped to (0,0,1) instead of
                        // being replaced.
                        if (Math.Abs(prod) < 0.25)
                        {
                            // ignore vertex normal
                            vtx.nx = faceNormal.x;
                            vtx.ny = faceNormal.y;
                            vtx.nz = faceNormal.z;
                        }
                        else if (prod < 0)
                        {
                            // invert vertex normal
                            vtx.nx = -vtx.nx;
                            vtx.ny = -vtx.ny;
                            vtx.nz = -vtx.nz;
                        }
                    }
                }

                // Infinities are clamped to −1 or 1 and NaN becomes 0, so the vertex stored later
                // has finite texture coordinates.
                if (Double.IsNaN(vtx.u))
                {
                    vtx.u = 0;
                }
                else if (Double.IsNegativeInfinity(vtx.u))
                {
                    vtx.u = -1;
                }
                else if (Double.IsPositiveInfinity(vtx.u))
                {
                    vtx.u = 1;
                }
                if (Double.IsNaN(vtx.v))
                {
                    vtx.v = 0;
                }
                else if (Double.IsNegativeInfinity(vtx.v))
                {
                    vtx.v = -1;
                }
                else if (Double.IsPositiveInfinity(vtx.v))
                {
                    vtx.v = 1;
                }

                // Vertex is written back by value; without PutItem the repaired normal and
                // coordinates would be lost.
                m_InputVertices.PutItem(i, ref vtx);
            }

            // Build faces
            if (m_InputVertices.Count > 4 || m_Poly.ContourCount > 1)
            {
                // Tesselate
                try
                {
                    // Faces with more than four vertices, or with holes, go through the
                    // tesselator. It returns a flat array where every three vertices form one
                    // triangle.
                    VertexArray tris = VertexTesselator.Tesselate(m_Poly, m_InputVertices);

                    // Check result
                    if (tris == null)
                    {
                        m_InputVertices.Reset();
                        m_Poly.Contours.Clear();
                        return;
                    }

                    // Add new triangles
                    for (int i = 0; i < tris.Count; i += 3)
                    {
                        // The tesselator result is read in steps of 3; this relies on tris.Count
                        // being a multiple of 3.
                        Vertex v1 = tris.GetItem(i + 0);
                        Vertex v2 = tris.GetItem(i + 1);
                        Vertex v3 = tris.GetItem(i + 2);

                        // Edge directions of the triangle
                        Vector3 d21 = new Vector3(v2.x - v1.x, v2.y - v1.y, v2.z - v1.z);
                        Vector3 d31 = new Vector3(v3.x - v1.x, v3.y - v1.y, v3.z - v1.z);
                        double l21 = d21.Normalize();
                        double l31 = d31.Normalize();

                        // Check angle of face normal
                        if (Vector3.DotProduct(d21.CrossProduct(d31), faceNormal) < 0)
                        {
                            // Swap two vertices
                            Vertex v = v1;
                            // Swapping the first and third corners reverses the winding, so the
                            // right-handed triangle normal points along faceNormal.
                            v1 = v3;
                            v3 = v;
                        }

                        // Each corner is appended as a new vertex even if it repeats an earlier
                        // one. OptimizeGeometry merges the copies later.
                        int id1 = AddVertex(ref v1);
                        int id2 = AddVertex(ref v2);
                        int id3 = AddVertex(ref v3);
                        AddFace(id1, id2, id3, faceNormal);
                    }
                }
                catch
                {
                    m_InputVertices.Reset();
                    m_Poly.Contours.Clear();
                    return;
                }
            }
            else if (m_InputVertices.Count == 4)
            {
                // Special support for quads
                int id1, id2, id3, id4;
                Vertex v;
                v = m_InputVertices.GetItem(0);
                id1 = AddVertex(ref v);
                v = m_InputVertices.GetItem(1);
                id2 = AddVertex(ref v);
                v = m_InputVertices.GetItem(2);
                id3 = AddVertex(ref v);
                v = m_InputVertices.GetItem(3);
                id4 = AddVertex(ref v);
                // A quad is split along its 0–2 diagonal into the triangles (2,3,0) and (2,0,1),
                // which keeps the input winding.
                AddFace(id3, id4, id1, faceNormal);
                AddFace(id3, id1, id2, faceNormal);
            }
            else
            {
                // Triangle
                int id1, id2, id3;
                Vertex v;
                v = m_InputVertices.GetItem(0);
                id1 = AddVertex(ref v);
                v = m_InputVertices.GetItem(1);
                id2 = AddVertex(ref v);
                v = m_InputVertices.GetItem(2);
                id3 = AddVertex(ref v);
                // The triangle path stores the corners in input order and does not re-check their
                // winding against faceNormal.
                AddFace(id1, id2, id3, faceNormal);
            }

            // Clearing the contours but keeping m_Poly lets the next AddVertex reuse the object
            // and re-add contour 0.
            m_InputVertices.Reset();
            m_Poly.Contours.Clear();
        }

        /// <summary>
        /// Appends another display list's triangles by staging each one and running it through
        /// AddFace. Every copied triangle is therefore checked again and given a fresh face normal.
        /// </summary>
        public virtual void AddDisplayList(IDisplayList list)
        {
            // Adding a list to itself is skipped, since appending triangles while reading
            // FaceCount and the vertices would keep growing the source.
            if (list == null || list == this || list.FaceCount == 0)
            {
                return;
            }

            Vector3 vtx = new Vector3();
            Vector3 nrm = new Vector3();
            Vector2 tex = new Vector2();
            int[] indices = new int[3];

            for (int i = 0; i < list.FaceCount; ++i)
            {
                // Get indices of face
                list.GetFace(i, ref indices[0], ref indices[1], ref indices[2]);
                // Build face
                for (int j = 0; j < 3; ++j)
                {
                    // Reading through GetVertex, GetNormal and GetTexcoord lets any IDisplayList
                    // implementation be the source, not only this class.
                    list.GetVertex(indices[j], vtx);
                    list.GetNormal(indices[j], nrm);
                    list.GetTexcoord(indices[j], tex);
                    AddVertex(vtx, nrm, tex);
                }
                // Close face
                AddFace();
            }
        }

        #endregion

        #region IRenderDataProvider Members

        /// <summary>
        /// Reading the count runs the pending merge first, so the value matches the indices in
        /// Faces.
        /// </summary>
        public virtual int VertexCount
        {
            get
            {
                if (m_Vertices == null)
                {
                    return 0;
                }

                if (m_NeedOptimize) OptimizeGeometry();
                return m_Vertices.Count;
            }
        }

        /// <summary>
        /// Gets the array of vertices.
        /// </summary>
        public virtual VertexArray Vertices
        {
            get
            {
                if (m_NeedOptimize) OptimizeGeometry();
                return m_Vertices;
            }
        }

        /// <summary>
        /// No merge is needed here, because OptimizeGeometry changes vertex indices but never the
        /// number of triangles.
        /// </summary>
        public virtual int FaceCount
        {
            get { return m_FaceCount; }
        }

        public virtual int[] Faces
        {
            get
            {
                if (m_NeedOptimize) OptimizeGeometry();
                return m_Faces;
            }
        }

        /// <summary>
        /// Returns the array as it is, including unused slots past FaceCount. Merging leaves the
        /// normals untouched.
        /// </summary>
        public virtual Vector3[] FaceNormals
        {
            get { return m_FaceNormals; }
        }

        /// <summary>
        /// Both getters first merge vertices and then rebuild the edge table if it is missing.
        /// EdgeCount and Edges therefore describe the same, current table.
        /// </summary>
        public virtual int EdgeCount
        {
            get
            {
                if (m_NeedOptimize) OptimizeGeometry();
                if (m_Edges == null) UpdateNeighbors();
                return m_EdgeCount;
            }
        }

        public virtual VertexEdge[] Edges
        {
            get
            {
                if (m_NeedOptimize) OptimizeGeometry();
                if (m_Edges == null) UpdateNeighbors();
                return m_Edges;
            }
        }

        #endregion

        #region ISceneNode Members

        public override IMaterial Material
        {
            get { return m_Material; }
            // Switches the material and moves one reference count from the old material to the new
            // one. Assigning null selects SceneManager.DefaultMaterial.
            set
            {
                IMaterial material = m_Material;
                if (material == value)
                {
                    return;
                }

                // Change material
                if (value != null)
                {
                    m_Material = value;
                }
                else
                {
                    m_Material = SceneManager.DefaultMaterial;
                }
                // The new material is counted before the old one is released, and the equality
                // check above skips reassigning the same material.
                ++m_Material.ReferenceCount;

                // Remove from old material
                if (material != null)
                {
                    --material.ReferenceCount;
                }
            }
        }
        public virtual ISceneNode SceneNode
        {
            get { return this; }
        }

        #endregion

        #region IDisplayList Members

        /// <summary>
        /// These getters read m_Vertices directly without running the pending merge. Indices must
        /// therefore come from Faces, which does run it.
        /// </summary>
        public virtual void GetVertex(int index, Vector3 vtx)
        {
            Vertex vertex = m_Vertices.GetItem(index);
            vtx.x = vertex.x;
            vtx.y = vertex.y;
            vtx.z = vertex.z;
        }

        public virtual void GetNormal(int index, Vector3 nrm)
        {
            Vertex vertex = m_Vertices.GetItem(index);
            nrm.x = vertex.nx;
            nrm.y = vertex.ny;
            nrm.z = vertex.nz;
        }

        public virtual void GetTexcoord(int index, Vector2 tex)
        {
            Vertex vertex = m_Vertices.GetItem(index);
            tex.x = vertex.u;
            tex.y = vertex.v;
        }

        /// <summary>
        /// Also reads m_Faces directly. An index from FaceCount is only consistent with the vertex
        /// getters after Faces or Vertices has been read.
        /// </summary>
        public virtual void GetFace(int index, ref int vtx0, ref int vtx1, ref int vtx2)
        {
            int offset = (index * 3);
            vtx0 = m_Faces[offset + 0];
            vtx1 = m_Faces[offset + 1];
            vtx2 = m_Faces[offset + 2];
        }

        public virtual void GetEdge(int index, ref VertexEdge edge)
        {
            edge = m_Edges[index];
        }

        /// <summary>
        /// Finds the nearest triangle hit by the ray and fills pos, nrm and tex for it, skipping
        /// any that are null. It returns the hit face index through face. On a hit, ray.length is
        /// shortened to the hit distance, so the caller's ray is changed.
        /// </summary>
        public virtual bool Intersection(Ray ray, Vector3 pos, Vector3 nrm, Vector2 tex, out int face)
        {
            bool result = false;
            // face stays −1 and the outputs stay untouched when nothing is hit.
            face = -1;

            // Should we handle the geometry as two-sided?
            bool twoSided = m_Material != null && m_Material.TwoSided;

            // Every triangle is tested rather than stopping at the first hit. Because each hit
            // shrinks ray.length, later triangles only count if they are closer.
            for (int i = 0; i < m_FaceCount; ++i)
            {
                // Check if we are supposed to test this triangle.
                if (twoSided == false)
                {
                    // We are a one-sided intersector, so we need to see if the triangle
                    // we're testing is facing the same way as the ray.
                    if (Vector3.DotProduct(ray.direction, m_FaceNormals[i]) > 0)
                    {
                        // We don't want to test this triangle, since it is
                        // facing the opposite way as the ray we are testing.
                        continue;
                    }
                }

                // The test uses the Möller–Trumbore method: u and v are barycentric weights of v1
                // and v2, and dis is the distance along ray.direction.
                Vertex v0, v1, v2;
                v0 = m_Vertices.GetItem(m_Faces[(i * 3)]);
                v1 = m_Vertices.GetItem(m_Faces[(i * 3) + 1]);
                v2 = m_Vertices.GetItem(m_Faces[(i * 3) + 2]);
                double edge1X, edge1Y, edge1Z;
                double edge2X, edge2Y, edge2Z;
                double d3X, d3Y, d3Z;
                double ax, ay, az;
                double bx, by, bz;
                double d, ri;

                edge1X = v1.x - v0.x;
                edge1Y = v1.y - v0.y;
                edge1Z = v1.z - v0.z;

                edge2X = v2.x - v0.x;
                edge2Y = v2.y - v0.y;
                edge2Z = v2.z - v0.z;

                // Calculate determinant
                ax = (ray.direction.y * edge2Z) - (ray.direction.z * edge2Y);
                ay = (ray.direction.z * edge2X) - (ray.direction.x * edge2Z);
                az = (ray.direction.x * edge2Y) - (ray.direction.y * edge2X);

                // d is the determinant of the 3×3 system. Its sign depends on which side the ray
                // comes from.
                d = (edge1X * ax) + (edge1Y * ay) + (edge1Z * az);

                // Skip the triangle if the determinant is close to zero (ray parallel to
                // the triangle); both signs are accepted so culling is done above.
                if ((d < 0.00000001) && (d > -0.00000001))
                {
                    // A determinant within ±1e-8 means the ray is nearly parallel to the
                    // triangle's plane, so that triangle is skipped.
                    continue;
                }

                // ri is the inverse of the determinant
                ri = 1.0 / d;

                d3X = ray.origin.x - v0.x;
                d3Y = ray.origin.y - v0.y;
                d3Z = ray.origin.z - v0.z;

                // u is the weight of v1. A value outside [0, 1] puts the hit outside the triangle.
                double u = ((d3X * ax) + (d3Y * ay) + (d3Z * az)) * ri;

                if (u < 0.0 || u > 1.0)
                {
                    continue;
                }

                bx = (d3Y * edge1Z) - (d3Z * edge1Y);
                by = (d3Z * edge1X) - (d3X * edge1Z);
                bz = (d3X * edge1Y) - (d3Y * edge1X);

                // and v parameter
                double v = ((ray.direction.x * bx) + (ray.direction.y * by) + (ray.direction.z * bz)) * ri;

                // Check v parameter
                if (v < 0.0 || (u + v > 1.0))
                {
                    // Requiring v ≥ 0 and u + v ≤ 1 keeps the point inside the triangle. For
                    // example, u = 0.3 and v = 0.8 give 1.1, so the hit is rejected.
                    continue;
                }

                // distance of intersection point
                double dis = ((edge2X * bx) + (edge2Y * by) + (edge2Z * bz)) * ri;

                // Hits at or behind the origin, or beyond the current ray.length, are ignored. dis
                // is measured in units of ray.direction.
                if (dis <= 0.0 || dis > ray.length)
                {
                    continue;
                }

                // The hit position is origin + direction × dis.
                if (pos != null)
                {
                    pos.x = ray.origin.x + ray.direction.x * dis;
                    pos.y = ray.origin.y + ray.direction.y * dis;
                    pos.z = ray.origin.z + ray.direction.z * dis;
                }
                if (nrm != null)
                {
                    // get normal interpolated
                    double duX = v1.nx - v0.nx;
                    // The normal is interpolated as v0 + u(v1 − v0) + v(v2 − v0), using the same
                    // weights as the hit point, and then normalized.
                    double duY = v1.ny - v0.ny;
                    double duZ = v1.nz - v0.nz;
                    double dvX = v2.nx - v0.nx;
                    double dvY = v2.ny - v0.ny;
                    double dvZ = v2.nz - v0.nz;
                    nrm.x = v0.nx + duX * u + dvX * v;
                    nrm.y = v0.ny + duY * u + dvY * v;
                    nrm.z = v0.nz + duZ * u + dvZ * v;
                    double nl = nrm.Normalize();
                    // A back-facing hit can only occur with a two-sided material. The normal is
                    // turned toward the ray so it faces the viewer.
                    if (Vector3.DotProduct(ray.direction, m_FaceNormals[i]) > 0)
                    {
                        nrm.Invert();
                    }
                }
                if (tex != null)
                {
                    // get 2d intersection point
                    double duU = v1.u - v0.u;
                    double duV = v1.v - v0.v;
                    double dvU = v2.u - v0.u;
                    double dvV = v2.v - v0.v;
                    tex.x = v0.u + duU * u + dvU * v;
                    tex.y = v0.v + duV * u + dvV * v;
                }

                // set distance to intersection point
                ray.length = dis;
                // Storing the face with each closer hit leaves the nearest triangle in face when
                // the loop ends.
                result = true;
                face = i;
            }

            return result;
        }
        #endregion

        /// <summary>
        /// A yes/no version of Intersection. It does not cull back faces, returns at the first hit
        /// within ray.length, and leaves the ray unchanged.
        /// </summary>
        public virtual bool Intersects(Ray ray)
        {
            // Like the vertex getters, this reads m_Faces and m_Vertices without running the
            // pending merge. Unmerged data gives the same triangles, just with more vertices.
            for (int i = 0; i < m_FaceCount; ++i)
            {
                Vertex v0, v1, v2;
                v0 = m_Vertices.GetItem(m_Faces[(i * 3)]);
                v1 = m_Vertices.GetItem(m_Faces[(i * 3) + 1]);
                v2 = m_Vertices.GetItem(m_Faces[(i * 3) + 2]);

                double edge1X, edge1Y, edge1Z;
                double edge2X, edge2Y, edge2Z;
                double d3X, d3Y, d3Z;
                double ax, ay, az;
                double bx, by, bz;
                double d, ri;

                edge1X = v1.x - v0.x;
                edge1Y = v1.y - v0.y;
                edge1Z = v1.z - v0.z;

                edge2X = v2.x - v0.x;
                edge2Y = v2.y - v0.y;
                edge2Z = v2.z - v0.z;

                ax = (ray.direction.y * edge2Z) - (ray.direction.z * edge2Y);
                ay = (ray.direction.z * edge2X) - (ray.direction.x * edge2Z);
                az = (ray.direction.x * edge2Y) - (ray.direction.y * edge2X);

                d = (edge1X * ax) + (edge1Y * ay) + (edge1Z * az);

                if ((d < 0.00000001) && (d > -0.00000001))
                {
                    continue;
                }

                ri = 1.0 / d;

                d3X = ray.origin.x - v0.x;
                d3Y = ray.origin.y - v0.y;
                d3Z = ray.origin.z - v0.z;

                double u = ((d3X * ax) + (d3Y * ay) + (d3Z * az)) * ri;

                if (u < 0.0 || u > 1.0)
                {
                    continue;
                }

                bx = (d3Y * edge1Z) - (d3Z * edge1Y);
                by = (d3Z * edge1X) - (d3X * edge1Z);
                bz = (d3X * edge1Y) - (d3Y * edge1X);

                double v = ((ray.direction.x * bx) + (ray.direction.y * by) + (ray.direction.z * bz)) * ri;

                if (v < 0.0 || (u + v > 1.0))
                {
                    continue;
                }

                double dis = ((edge2X * bx) + (edge2Y * by) + (edge2Z * bz)) * ri;

                if (dis <= 0.0 || dis > ray.length)
                {
                    continue;
                }

                return true;
            }

            return false;
        }

        /// <summary>
        /// Looks up the edge between two vertex indices in either order. It returns the edge's
        /// position in Edges, or −1 when the edge is not found.
        /// </summary>
        public virtual int FindEdge(int v1, int v2)
        {
            if (m_NeedOptimize) OptimizeGeometry();
            if (m_Edges == null) UpdateNeighbors();
            if (m_Edges == null || m_EdgeCount == 0)
            {
                return -1;
            }

            VertexEdge edge = new VertexEdge();
            edge.v1 = Math.Min(v1, v2);
            edge.v2 = Math.Max(v1, v2);
            // The binary search is valid because UpdateNeighbors sorts m_Edges with the same
            // comparer, and the key is stored with the smaller index first.
            int result = Array.BinarySearch(m_Edges, edge, new EdgeComparer());
            if (result >= 0)
            {
                return result;
            }
            return -1;
        }

        /// <summary>
        /// Adds a new vertex to this display list.
        /// </summary>
        private int AddVertex(ref Vertex vtx)
        {
            // Appends the vertex to the final array without searching for duplicates, so each
            // triangle corner gets its own index.
            int index = m_Vertices.Add(ref vtx);

            // Marks the geometry for merging; the next Vertices, Faces or Edges read will compact
            // it.
            m_NeedOptimize = true;
            // Update explicit bounds
            m_Bounds.AddPoint(vtx.x, vtx.y, vtx.z);
            // The local bounds only grow here, and the node is told to recompute bounds that
            // depend on them.
            InvalidateBounds(true);

            return index;
        }

        /// <summary>
        /// Adds a new face to this display list.
        /// </summary>
        /// <remarks>
        /// The indices must be valid referring to existing vertices previously
        /// added using the AddVertex method.
        /// </remarks>
        private void AddFace(int v1, int v2, int v3, Vector3 fnrm)
        {
            // Grow faces array if needed
            if (m_Faces == null || m_FaceCount + 1 >= (m_Faces.Length / 3))
            {
                // Capacity is counted in triangles. The first allocation holds 64; the array grows
                // while one slot is still free, because the check compares FaceCount + 1 with the
                // capacity.
                if (m_Faces == null)
                {
                    m_Faces = new int[3 * 64];
                }
                else
                {
                    int allocCount = (m_Faces.Length / 3);
                    // The growth steps run 64 → 128 (+64), 128 → 256 (+128), 256 → 384 (+128), and
                    // after that ×1.5, for example 384 → 576.
                    if (allocCount > 256)
                    {
                        allocCount += allocCount >> 1;
                    }
                    else if (allocCount > 64)
                    {
                        allocCount += 128;
                    }
                    else
                    {
                        allocCount += 64;
                    }
                    int[] faces = new int[allocCount * 3];
                    Array.Copy(m_Faces, 0, faces, 0, m_FaceCount * 3);
                    m_Faces = faces;
                }
            }

            // Add vertex indices
            if (v1 >= m_Vertices.Count || v1 < 0) throw null;
            if (v2 >= m_Vertices.Count || v2 < 0) throw null;
            if (v3 >= m_Vertices.Count || v3 < 0) throw null;
            // The three indices go in the next free slot, after the index checks above.
            int offset = (m_FaceCount * 3);
            m_Faces[offset + 0] = v1;
            m_Faces[offset + 1] = v2;
            m_Faces[offset + 2] = v3;

            // Grow face normal array if needed
            if (m_FaceNormals == null || m_FaceCount + 1 >= m_FaceNormals.Length)
            {
                if (m_FaceNormals == null)
                {
                    m_FaceNormals = new Vector3[64];
                }
                else
                {
                    // Uses the same growth steps as the face array, so both capacities stay equal.
                    int allocCount = m_FaceNormals.Length;
                    if (allocCount > 256)
                    {
                        allocCount += allocCount >> 1;
                    }
                    else if (allocCount > 64)
                    {
                        allocCount += 128;
                    }
                    else
                    {
                        allocCount += 64;
                    }
                    Vector3[] fn = new Vector3[allocCount];
                    Array.Copy(m_FaceNormals, 0, fn, 0, m_FaceCount);
                    m_FaceNormals = fn;
                }
            }

            // Initialize face normal
            m_FaceNormals[m_FaceCount] = fnrm;

            // Adjust counter
            ++m_FaceCount;
        }

        /// <summary>
        /// Merges equal vertices and remaps every face corner to the merged array. It clears the
        /// flag first, so the method does the work at most once per batch of added vertices.
        /// </summary>
        private void OptimizeGeometry()
        {
            if (!m_NeedOptimize)
            {
                return;
            }
            m_NeedOptimize = false;

            // Skip empty arrays
            if (m_Vertices == null || m_Vertices.Count <= 1)
            {
                // With zero or one vertex there is nothing to merge. The flag is still cleared and
                // the edge table is left as it is.
                return;
            }

            // Create sorted vertex array
            VertexArray vcp3 = m_Vertices.Clone();
            vcp3.Sort();
            vcp3.UniqueSorted();

            // Move faces
            int[] Faces = new int[m_FaceCount * 3];
            for (int i = 0; i < m_FaceCount * 3; ++i)
            {
                // Each corner's vertex is looked up by its old index, then found again in the
                // merged array.
                Vertex vtx = m_Vertices.GetItem(m_Faces[i]);
                Faces[i] = vcp3.IndexOfSorted(ref vtx);
                if (Faces[i] < 0)
                {
                    // If no exact match is found, a search within a tolerance of 0.00001 is tried.
                    // Only if that also fails is the vertex appended, so every corner ends up with
                    // a valid index.
                    Faces[i] = vcp3.IndexOf(ref vtx, 0.00001);
                    if (Faces[i] < 0)
                    {
                        // Insert new vertex
                        Faces[i] = vcp3.Add(ref vtx);
                    }
                }
            }

            // Lots of vertices are now unused, replace array
            m_Vertices.Clear();
            // From here on, old vertex indices from before the merge are no longer valid.
            m_Vertices = vcp3;
            // The new face array is sized exactly to FaceCount × 3. The next private AddFace call
            // grows it again.
            m_Faces = Faces;

            // Reset edge information
            m_EdgeCount = 0;
            m_Edges = null;
        }

        /// <summary>
        /// Builds the sorted edge table by listing each triangle's three edges with the smaller
        /// vertex index first, sorting them and merging equal pairs. Example: faces (0,1,2) and
        /// (2,1,3) produce (0,1), (0,2), (1,2) twice, (1,3) and (2,3). These become five edges,
        /// with (1,2) holding f1 and f2 as faces 0 and 1.
        /// </summary>
        private void UpdateNeighbors()
        {
            VertexEdge newEG = new VertexEdge();
            m_EdgeCount = 0;
            m_Edges = null;

            // Build edges
            List<VertexEdge> edges = new List<VertexEdge>(m_FaceCount * 3);
            // Corners whose index is outside the vertex array are skipped, so they add no edge.
            int vertexCount = m_Vertices.Count;
            for (int i = 0; i < m_FaceCount; i++)
            {
                int offset = (i * 3);
                for (int j = 0; j < 3; j++)
                {
                    int v1 = m_Faces[offset + j];
                    int v2 = m_Faces[offset + (j + 1) % 3];
                    // Putting the smaller index first lets the edge from both windings produce the
                    // same key, so shared edges end up next to each other after sorting.
                    if (v1 > v2)
                    {
                        int tmp = v1;
                        v1 = v2;
                        v2 = tmp;
                    }
                    // Need valid indices to add edge (BT#34499)
                    if (v1 >= 0 && v1 < vertexCount && v2 >= 0 && v2 < vertexCount)
                    {
                        // Every edge starts as a border edge, owned only by face i, with f2 = −1
                        // and dot 0.
                        VertexEdge edge;
                        edge.v1 = v1;
                        edge.v2 = v2;
                        edge.f1 = i;
                        edge.f2 = -1;
                        edge.dot = 0.0;
                        edges.Add(edge);
                    }
                }
            }

            // Sort edges - vertex2 is least significant
            edges.Sort(new EdgeComparer());
            // Merge doubled edges
            List<VertexEdge> faceOut = new List<VertexEdge>();
            // Walks the sorted list, pairing each edge with the next one when both have the same
            // vertices.
            int vv1 = 0;
            int count = edges.Count;
            while (vv1 < count)
            {
                // The last entry has no successor to pair with, so it is added as it is.
                if (vv1 == count - 1)
                {
                    faceOut.Add(edges[vv1]);
                    break;
                }
                // An edge that differs from the next one belongs to a single triangle and keeps f2
                // = −1.
                if ((edges[vv1].v1 != edges[vv1 + 1].v1) || (edges[vv1].v2 != edges[vv1 + 1].v2))
                {
                    // no adjunct stuff at all
                    faceOut.Add(edges[vv1]);
                    vv1++;
                    continue;
                }
                // we've got an edge + ajunct
                newEG.v1 = edges[vv1].v1;
                // Merges exactly two entries. If a third triangle shares the same edge, it gets
                // its own single-face entry with the same key. List.Sort is not stable, so which
                // face becomes f1 is not fixed.
                newEG.v2 = edges[vv1].v2;
                newEG.f1 = edges[vv1].f1;
                newEG.f2 = edges[vv1 + 1].f1;
                // The dot product of the two face normals drives the sharp-edge test in
                // GetFaceBorderInfo.
                newEG.dot = m_FaceNormals[newEG.f1].DotProduct(m_FaceNormals[newEG.f2]);

                faceOut.Add(newEG);
                // Steps past both merged entries.
                vv1 += 2;
            }
            // The count equals the array length, unlike m_FaceCount, which can be smaller than its
            // array.
            m_EdgeCount = faceOut.Count;
            m_Edges = faceOut.ToArray();
        }

        #region Nested type: EdgeComparer

        /// <summary>
        /// Orders edges by v1 and then v2 only; f1, f2 and dot are ignored. This order is shared by
        /// the sort in UpdateNeighbors and by every binary search.
        /// </summary>
        private class EdgeComparer : IComparer<VertexEdge>
        {
            #region IComparer<VertexEdge> Members

            public int Compare(VertexEdge x, VertexEdge y)
            {
                if (x.v1 < y.v1)
                {
                    return -1;
                }
                if (x.v1 > y.v1)
                {
                    return 1;
                }
                if (x.v2 < y.v2)
                {
                    return -1;
                }
                if (x.v2 > y.v2)
                {
                    return 1;
                }
                return 0;
            }

            #endregion
        }

        #endregion
    }
}
