/*
 * Models a tetrahedral macro element whose four node slots hold indices into the coordinate list
 * of the macro mesh reached through parent.ParentDetail.DataMacroMesh. It derives six edges and
 * four consistently wound triangular faces from those slots, and most other members read geometry
 * through them: volume, edge and face intersection tests, splitting along an edge, drawing, and
 * clipping by a plane. Boundary handling runs in order: SetBoundaryFaceInfos fills
 * boundaryFaceInds and boundarySuperPolyInds, SetBoundaryFaceFlags then sets bits in
 * boundaryFaceFlags, and IsOnBoundary, GetBoundaryFacePolys and GetBoundarySuperElementPolyIndex
 * read the result. Neighbour searches walk the parent's MeshMacroEleList and report a shared rim
 * edge as a CS record.
 */
using System;
using System.Collections.Generic;

using System.Runtime.Serialization;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// Face numbers 0..3 used throughout this class are positions in the array returned by
    /// GetFaces, so boundaryFaceInds entries and the four face flags written by GetFileStringTyp1
    /// all follow that numbering.
    /// </summary>
    [Serializable]
    public class MacroTetraeder : MacroFemEle, ISerializable
    {

        /// <summary>
        /// Parallel to boundaryFaceInds: entry i is the index in the super element face list of the
        /// polygon that contains boundary face boundaryFaceInds[i]. It stays null until
        /// SetBoundaryFaceInfos finds a matching polygon.
        /// </summary>
        private int[] boundarySuperPolyInds = null;
        /// <summary>
        /// Allocates the four node slots; the other constructors chain here so nodes is never null
        /// when they fill it.
        /// </summary>
        public MacroTetraeder(ISuperElement3D parent)
            : base(parent)
        {
            nodes = new int[4];
        }

        /// <summary>
        /// With checkDirection set, the order of n2 and n3 decides the orientation, and the
        /// constructor swaps them when needed so n4 always ends up on the same side of the plane
        /// through the first three nodes.
        /// </summary>
        public MacroTetraeder(ISuperElement3D parent, int n1, int n2, int n3, int n4, bool checkDirection) : this(parent)
        {
            MacroMesh mesh = this.parent.ParentDetail.DataMacroMesh;
            if (checkDirection)
            {
                Plane p = new Plane(mesh.coords[n1].coord,
                    mesh.coords[n2].coord, mesh.coords[n3].coord);
                // Order is kept only when n4 lies clearly on the negative side (distance below
                // -1e-10). A positive distance, or an n4 nearly in the plane, takes the swap
                // branch, so a flat tetrahedron is stored as n1, n3, n2, n4.
                if (p.GetDistance(mesh.coords[n4].coord) < -1e-10)
                {
                    this.nodes[0] = n1; this.nodes[1] = n2; this.nodes[2] = n3; this.nodes[3] = n4;
                }
                else
                {
                    this.nodes[0] = n1; this.nodes[1] = n3; this.nodes[2] = n2; this.nodes[3] = n4;
                }
            }
            else
            {
                this.nodes[0] = n1; this.nodes[1] = n2; this.nodes[2] = n3; this.nodes[3] = n4;
            }
        }

        /// <summary>
        /// Restores only what the base class reads; boundarySuperPolyInds is not part of the
        /// serialized data.
        /// </summary>
        protected MacroTetraeder(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {

        }

        public int[] BoundarySuperPolyInds
        {
            get { return this.boundarySuperPolyInds; }
        }

        /// <summary>
        /// Writes only the base class data, so after deserialization boundarySuperPolyInds is null
        /// until SetBoundaryFaceInfos runs again.
        /// </summary>
        public override void GetObjectData(SerializationInfo info,
            StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Six edges as slot pairs (0,1), (1,2), (2,0), (0,3), (1,3), (2,3); ClipByPlane relies on
        /// this order when it matches intersection points with their edges.
        /// </summary>
        public override MacroSolidEdge[] GetEdges()
        {
            return new MacroSolidEdge[]{
                new MacroSolidEdge(nodes[0],nodes[1]),
                new MacroSolidEdge(nodes[1],nodes[2]),
                new MacroSolidEdge(nodes[2],nodes[0]),
                new MacroSolidEdge(nodes[0],nodes[3]),
                new MacroSolidEdge(nodes[1],nodes[3]),
                new MacroSolidEdge(nodes[2],nodes[3])};
        }
        /// <summary>
        /// Builds the four triangles (0,1,2), (0,2,3), (2,1,3) and (1,0,3) from the slots. Every
        /// edge appears in two faces running in opposite directions, e.g. 0→1 in face 0 and 1→0 in
        /// face 3, which is the property the reverse-edge searches in GetColorLines and
        /// FindAdjacentTransitions match on.
        /// </summary>
        public override MacroSolidSurface[] GetFaces()
        {
            MacroSolidSurface[] result = new MacroSolidSurface[]{
                    new MacroSolidSurface(new int[3]),
                    new MacroSolidSurface(new int[3]),
                    new MacroSolidSurface(new int[3]),
                    new MacroSolidSurface(new int[3])};
            // Every new face starts as NotSelected, so callers never see a type carried over from
            // elsewhere.
            for (int i = 0; i < 4; i++)
            {
                result[i].type = MacroSolidSurface.MacroSurfaceType.NotSelected;
            }
            result[0].indexList[0] = nodes[0];
            result[0].indexList[1] = nodes[1];
            result[0].indexList[2] = nodes[2];

            result[1].indexList[0] = nodes[0];
            result[1].indexList[1] = nodes[2];
            result[1].indexList[2] = nodes[3];

            result[2].indexList[0] = nodes[2];
            result[2].indexList[1] = nodes[1];
            result[2].indexList[2] = nodes[3];

            result[3].indexList[0] = nodes[1];
            result[3].indexList[1] = nodes[0];
            result[3].indexList[2] = nodes[3];
            return result;
        }

        /// <summary>
        /// Returns true at the first node flagged as lying on an edge or a corner of the mesh;
        /// plane-only nodes do not count here.
        /// </summary>
        public override bool HasNodeOnBorderEdge(MacroMesh mesh)
        {
            foreach (int i in nodes)
            {
                if (mesh.coords[i].IsOnEdge || mesh.coords[i].IsOnCorner)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Same as HasNodeOnBorderEdge but also accepts nodes flagged as lying on a border plane.
        /// </summary>
        public override bool HasNodeOnBorderPlane(MacroMesh mesh)
        {
            foreach (int i in nodes)
            {
                if (mesh.coords[i].IsOnPlane || mesh.coords[i].IsOnEdge || mesh.coords[i].IsOnCorner)
                    return true;
            }
            return false;
        }


        /// <summary>
        /// Signed volume: the triple product of the three edge vectors from node 0, divided by 6.
        /// For nodes (0,0,0), (1,0,0), (0,1,0), (0,0,1) the product is 1 and the volume 1/6;
        /// swapping two nodes flips the sign.
        /// </summary>
        public override double CalcVolume(MacroMesh mesh)
        {
            Vector3 v1 = mesh.coords[nodes[1]].coord - mesh.coords[nodes[0]].coord;
            Vector3 v2 = mesh.coords[nodes[2]].coord - mesh.coords[nodes[0]].coord;
            Vector3 v3 = mesh.coords[nodes[3]].coord - mesh.coords[nodes[0]].coord;
            double vol = Vector3.ScalarTripleProduct(v1, v2, v3) / 6.0;
            return vol;
        }

        /// <summary>
        /// Reports whether tetra edge n1–n2 (slot numbers) lies in plane and crosses the given edge
        /// segment in its interior.
        /// </summary>
        private bool CutsPlaneAtEdge(Plane plane, RayXYZ edge,
            int n1, int n2, MacroMesh mesh)
        {
            Vector3 iP1 = mesh.coords[nodes[n1]].coord;
            Vector3 iP2 = mesh.coords[nodes[n2]].coord;

            // Both endpoints must lie within 1e-05 of the plane; otherwise the tetra edge is not
            // in the plane and the test ends.
            if (Math.Abs(plane.GetDistance(iP1)) > 1e-05) return false;
            if (Math.Abs(plane.GetDistance(iP2)) > 1e-05) return false;
            // A tetra edge that shares an endpoint with the given edge touches it and does not
            // count as a crossing, so each of the four endpoint pairings is rejected.
            if (MeshGenerator3D.isSameCoord(iP1, edge.P1)) return false;
            if (MeshGenerator3D.isSameCoord(iP2, edge.P1)) return false;
            if (MeshGenerator3D.isSameCoord(iP1, edge.P2)) return false;
            if (MeshGenerator3D.isSameCoord(iP2, edge.P2)) return false;

            RayXYZ rayXYZ = new RayXYZ(true, iP1, iP2);
            if (RayXYZ.InterSectionTwoLinesNormalized(edge, rayXYZ,
                    1e-07, -0.0001) != null)
                return true;
            return false;
        }
        /// <summary>
        /// Tests only whether the segment between slots n1 and n2 intersects the given segment,
        /// with the same tolerances as CutsPlaneAtEdge but without the plane or shared-endpoint
        /// checks.
        /// </summary>
        private bool CutsPlaneAtEdge2(RayXYZ plane, int n1, int n2, MacroMesh mesh)
        {
            RayXYZ rayXYZ = new RayXYZ(true, mesh.coords[nodes[n1]].coord, mesh.coords[nodes[n2]].coord);

            if (RayXYZ.InterSectionTwoLinesNormalized(plane, rayXYZ,
                  1e-07, -0.0001) != null)
                return true;
            return false;
        }

        /// <summary>
        /// Intersects the line through orig along dir with triangle vert0, vert1, vert2 by solving
        /// for barycentric u, v and line parameter t. Returns true only for a hit strictly inside
        /// the triangle, and then writes the hit point into isp. t is not bounded, so points on the
        /// whole line count, not just between orig and orig + dir.
        /// </summary>
        static internal bool intersect_triangle1(Vector3 vert0, Vector3 vert1, Vector3 vert2,
            Vector3 orig, Vector3 dir, Vector3 isp)
        {
            double t = 0, u = 0, v = 0;

            /* find vectors for two edges sharing vert0 */
            Vector3 edge1 = Vector3.Subtract(vert1, vert0);
            Vector3 edge2 = Vector3.Subtract(vert2, vert0);

            /* begin calculating determinant - also used to calculate U parameter */
            Vector3 pvec = Vector3.CrossProduct(dir, edge2);

            /* if determinant is near zero, ray lies in plane of triangle */
            double det = Vector3.DotProduct(edge1, pvec);

            Vector3 tvec;
            // A negative determinant is made positive by flipping tvec, which flips the signs of
            // u, v and t consistently. The bound checks below can then compare the unscaled u and
            // v against det without dividing, whatever the triangle's winding.
            if (det > 0)
            {
                tvec = Vector3.Subtract(orig, vert0);
            }
            else
            {
                tvec = Vector3.Subtract(vert0, orig);
                det = -det;
            }

            // A determinant below 1e-10 means the line is parallel to the triangle or lies in its
            // plane, and no single hit point exists.
            if (det < 1e-10)
                return false;

            /* calculate U parameter and test bound */
            u = Vector3.DotProduct(pvec, tvec);
            // u must lie strictly between 0 and det, with a 1e-08 margin, so a hit on the
            // triangle's edges is rejected.
            if ((u < 1e-08) || (u > det - 1e-08))
                return false;

            /* prepare to test V parameter */
            Vector3 qvec = Vector3.CrossProduct(tvec, edge1);

            /* calculate V parameter and test bound */
            v = Vector3.DotProduct(dir, qvec);
            // v must be positive and u + v must stay below det, again with a 1e-08 margin;
            // together with the u test this keeps the hit inside the triangle.
            if (v < 1e-08 || u + v > det - 1e-08)
                return false;

            /* calculate t, scale parameters, ray intersects triangle */
            t = Vector3.DotProduct(edge2, qvec);
            double inv_det = 1.0 / det;

            /* intersection found! */
            t *= inv_det;
            u *= inv_det;
            v *= inv_det;
            // isp is filled in place, so the caller's vector receives the hit point.
            isp.x = orig.x + dir.x * t;
            isp.y = orig.y + dir.y * t;
            isp.z = orig.z + dir.z * t;

            // A hit that coincides with a triangle corner is treated as touching, not cutting.
            if (MeshGenerator3D.isSameCoord(isp, vert0)) return false;
            if (MeshGenerator3D.isSameCoord(isp, vert1)) return false;
            if (MeshGenerator3D.isSameCoord(isp, vert2)) return false;

            return true;
        }

        /// <summary>
        /// Checks whether segment p1–p2 (node indices) crosses a rim edge of any face of this tetra
        /// whose plane equals the given plane.
        /// </summary>
        internal bool CutsPlaneAtFaceRim(Plane plane, int p1, int p2, MacroMesh mesh)
        {
            MacroSolidSurface[] faces = GetFaces();
            RayXYZ edge = new RayXYZ(true, mesh.coords[p1].coord, mesh.coords[p2].coord);

            foreach (MacroSolidSurface face in faces)
            {
                Plane p = face.GetPlane(mesh);
                // Planes are matched coefficient by coefficient within 1e-05, so a face whose
                // plane has the same position but reversed coefficients is skipped.
                if (Math.Abs(p.A - plane.A) > 1e-05) continue;
                if (Math.Abs(p.B - plane.B) > 1e-05) continue;
                if (Math.Abs(p.C - plane.C) > 1e-05) continue;
                if (Math.Abs(p.D - plane.D) > 1e-05) continue;
                for (int i = 0; i < face.indexList.Length; i++)
                {
                    int j = (i + 1) % face.indexList.Length;
                    RayXYZ rayXYZ = new RayXYZ(true,
                        mesh.coords[face.indexList[i]].coord,
                        mesh.coords[face.indexList[j]].coord);
                    if (RayXYZ.InterSectionTwoLinesNormalized(edge, rayXYZ,
                          1e-07, -0.0001) != null)
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Tests each of the six tetra edges against triangle P0, P1, P2 and stops at the first
        /// edge that pierces its interior.
        /// </summary>
        internal bool CutsPlaneAtFaceRim(Vector3 P0, Vector3 P1, Vector3 P2, MacroMesh mesh)
        {
            if (EdgeCutsTriangle(0, 1, P0, P1, P2, mesh))
                return true;

            if (EdgeCutsTriangle(1, 2, P0, P1, P2, mesh))
                return true;

            if (EdgeCutsTriangle(2, 0, P0, P1, P2, mesh))
                return true;

            if (EdgeCutsTriangle(0, 3, P0, P1, P2, mesh))
                return true;

            if (EdgeCutsTriangle(1, 3, P0, P1, P2, mesh))
                return true;

            if (EdgeCutsTriangle(2, 3, P0, P1, P2, mesh))
                return true;

            return false;
        }


        /// <summary>
        /// P1 and P2 are slot numbers of this tetra's nodes, while P0, P3 and P4 are the triangle's
        /// corner points; the hit point in crPt is discarded.
        /// </summary>
        private bool EdgeCutsTriangle(int P1, int P2, Vector3 P0, Vector3 P3, Vector3 P4, MacroMesh mesh)
        {
            RayXYZ rayXYZ = new RayXYZ(true, mesh.coords[nodes[P1]].coord, mesh.coords[nodes[P2]].coord);
            Vector3 crPt = new Vector3();
            if (intersect_triangle1(P0, P3, P4,
                rayXYZ.Org, rayXYZ.Dir, crPt)) return true;
            return false;
        }

        /// <summary>
        /// Checks whether segment p1–p2 (node indices) meets this tetra: first against each of the
        /// six edges, then as a line through the four faces.
        /// </summary>
        internal bool CutsPlaneAtFaceRim(int p1, int p2, MacroMesh mesh)
        {
            RayXYZ edge = new RayXYZ(true, mesh.coords[p1].coord,
                mesh.coords[p2].coord);
            if (CutsPlaneAtEdge2(edge, 0, 1, mesh)) return true;
            if (CutsPlaneAtEdge2(edge, 1, 2, mesh)) return true;
            if (CutsPlaneAtEdge2(edge, 2, 0, mesh)) return true;
            if (CutsPlaneAtEdge2(edge, 0, 3, mesh)) return true;
            if (CutsPlaneAtEdge2(edge, 1, 3, mesh)) return true;
            if (CutsPlaneAtEdge2(edge, 2, 3, mesh)) return true;

            Vector3 crPt = new Vector3();
            Vector3 P0 = mesh.coords[p1].coord;
            // dir is the full segment vector, but intersect_triangle1 does not limit t, so a face
            // hit on the line beyond either endpoint also returns true.
            Vector3 dir = mesh.coords[p2].coord - mesh.coords[p1].coord;

            // These four triangles are wound differently from GetFaces, which does not matter
            // because intersect_triangle1 normalises the determinant's sign.
            if (intersect_triangle1(
                mesh.coords[nodes[0]].coord,
                mesh.coords[nodes[1]].coord, mesh.coords[nodes[2]].coord,
                P0, dir, crPt)) return true;
            if (intersect_triangle1(mesh.coords[nodes[0]].coord,
                mesh.coords[nodes[1]].coord, mesh.coords[nodes[3]].coord,
                P0, dir, crPt)) return true;
            if (intersect_triangle1(mesh.coords[nodes[1]].coord,
                mesh.coords[nodes[2]].coord, mesh.coords[nodes[3]].coord,
                P0, dir, crPt)) return true;
            if (intersect_triangle1(mesh.coords[nodes[2]].coord,
                mesh.coords[nodes[0]].coord, mesh.coords[nodes[3]].coord,
                P0, dir, crPt)) return true;
            return false;
        }

        /// <summary>
        /// Splits this tetra along its edge edgeN1–edgeN2 at the nodes in nodeList. This tetra
        /// keeps the piece at the first edge end, and one new tetra per listed node is returned.
        /// Returns null for an empty list, an edge not in this tetra, or any exception.
        /// </summary>
        public override List<MacroFemEle> Refine(int edgeN1, int edgeN2, List<int> nodeList)
        {
            try
            {
                if (nodeList.Count < 1) return null;
                List<MacroFemEle> result = new List<MacroFemEle>();

                int ie1 = -1, ie2 = -1;
                //find index of edgeN1 and edgeN2
                for (int i = 0; i < 4; i++)
                {
                    if (nodes[i] == edgeN1) ie1 = i;
                    if (nodes[i] == edgeN2) ie2 = i;
                }
                // ie1 and ie2 are the slot positions of the edge's end nodes; either one missing
                // means the edge does not belong to this tetra.
                if ((ie1 < 0) || (ie2 < 0)) return null; //edgeN1 OR edgeN2 not in tetraeder

                if (ie1 == ie2) return null; //edgeN1 == edgeN2

                // Ordering the slots as ie1 < ie2 leaves six cases for the table below.
                if (ie2 < ie1)
                {
                    int isw = ie1; ie1 = ie2; ie2 = isw;
                }

                // keKanten permutes the slots: entries 0 and 1 are the split edge's slots and
                // entries 2 and 3 are the other two. Each row is chosen so the later constructors
                // see a consistent node set; for slots (2,3) the edge runs from slot 3 to slot 2.
                int[] keKanten = null;
                if ((ie1 == 0) && (ie2 == 1))
                    keKanten = new int[] { 0, 1, 2, 3 };
                if ((ie1 == 1) && (ie2 == 2))
                    keKanten = new int[] { 1, 2, 0, 3 };
                if ((ie1 == 0) && (ie2 == 2))
                    keKanten = new int[] { 2, 0, 1, 3 };
                if ((ie1 == 0) && (ie2 == 3))
                    keKanten = new int[] { 0, 3, 2, 1 };
                if ((ie1 == 1) && (ie2 == 3))
                    keKanten = new int[] { 1, 3, 0, 2 };
                if ((ie1 == 2) && (ie2 == 3))
                    keKanten = new int[] { 3, 2, 1, 0 };

                if (keKanten == null) return null;

                // With two or more nodes, they are put in order along the edge from keKanten[0] to
                // keKanten[1] so consecutive nodes bound consecutive sub-tetrahedra. The caller's
                // nodeList is reordered in place.
                if (nodeList.Count > 1)
                {
                    MacroMesh mesh = this.parent.ParentDetail.DataMacroMesh;
                    Vector3 org = mesh.coords[nodes[keKanten[0]]].coord;
                    Vector3 dir = mesh.coords[nodes[keKanten[1]]].coord - org;
                    double[] lambda = new double[nodeList.Count];
                    int i;
                    for (i = 0; i < lambda.Length; i++)
                    {
                        Vector3 p1 = mesh.coords[nodeList[i]].coord;
                        // Projecting p1 instead of p1 - org only shifts every lambda by the same
                        // constant, so the sort order is unchanged. The order follows the edge
                        // only when the nodes lie on it.
                        lambda[i] = Vector3.DotProduct(dir, p1);
                    }

                    { //Shell sort                    
                        int count = lambda.Length;
                        for (int gap = count / 2; gap > 0; gap /= 2)
                        {
                            for (int base1 = gap; base1 < count; base1++)
                            {
                                // Gap insertion sort on lambda; each swap is mirrored in nodeList
                                // so the two stay aligned.
                                for (int j = base1 - gap; j >= 0 && lambda[j] > lambda[j + gap]; j -= gap)
                                {
                                    int k = j + gap;
                                    double d = lambda[j];
                                    lambda[j] = lambda[k];
                                    lambda[k] = d;
                                    int i1 = nodeList[j];
                                    nodeList[j] = nodeList[k];
                                    nodeList[k] = i1;
                                }
                            }
                        }
                    } //end of Shell Sort
                }

                // Built first but held back: its nodes (first edge end, first listed node, then
                // the two other slots) replace this tetra's nodes only after all pieces exist.
                MacroTetraeder tetra =
                    new MacroTetraeder(this.parent,
                    nodes[keKanten[0]], nodeList[0],
                    nodes[keKanten[2]], nodes[keKanten[3]], true);

                int count1 = 0;
                // Each listed node pairs with the next one, and the last pairs with the far edge
                // end. With nodes m1, m2 on edge a→b and other nodes c, d, this tetra becomes
                // (a,m1,c,d) and the result is [(m1,m2,c,d), (m2,b,c,d)], one piece per listed
                // node.
                while (count1 < nodeList.Count)
                {
                    int ie = count1 + 1;
                    int nde = -1;
                    if (ie >= nodeList.Count)
                        nde = nodes[keKanten[1]];
                    else
                        nde = nodeList[ie];

                    MacroTetraeder t =
                        new MacroTetraeder(this.parent,
                        nodeList[count1], nde,
                        nodes[keKanten[2]], nodes[keKanten[3]], true);
                    result.Add(t);

                    count1++;
                }

                // Committed last, so an exception while building the pieces returns null with this
                // tetra unchanged.
                this.nodes = tetra.nodes;
                return result;
            }
            catch
            {
                return null;
            }
        }


        /// <summary>
        /// Draws the rim edges of all four faces through CreateColoredLine.
        /// </summary>
        public override void GetColorLines(ISceneNode childVisuObject,
            Color4 color)
        {
            MacroMesh mesh = this.parent.ParentDetail.DataMacroMesh;
            List<ColoredLine3> lines = new List<ColoredLine3>();
            MacroSolidSurface[] surfaces = GetFaces();
            foreach (MacroSolidSurface face in surfaces)
            {
                for (int i = 0; i < face.indexList.Length; i++)
                {
                    int j = (i + 1) % face.indexList.Length;
                    Vector3 p1 = mesh.coords[face.indexList[i]].coord;
                    Vector3 p2 = mesh.coords[face.indexList[j]].coord;
                    ColoredLine3 foundLine = null;
                    // The search looks for a stored line running p2→p1, the direction in which a
                    // shared edge appears in the neighbouring face given GetFaces' winding; a new
                    // line is created only when none is found.
                    foreach (ColoredLine3 l in lines)
                    {
                        if (MeshGenerator3D.isSameCoord(l.Line.p1, p2))
                            if (MeshGenerator3D.isSameCoord(l.Line.p2, p1))
                            {
                                foundLine = l;
                                break;
                            }
                    }
                    if (foundLine == null)
                        CreateColoredLine(p1, p2, childVisuObject, color);
                }
            }
        }

        /// <summary>
        /// Draws the rim edges only of faces the mesh reports as border surfaces.
        /// </summary>
        public override void GetColorLinesOfBoundFaces(bool local, ISceneNode childVisuObject, Color4 color)
        {
            MacroMesh mesh = this.parent.ParentDetail.DataMacroMesh;
            MacroSolidSurface[] surfaces = GetFaces();
            foreach (MacroSolidSurface face in surfaces)
            {
                if (!mesh.IsBorderSurface(face)) continue;
                for (int i = 0; i < face.indexList.Length; i++)
                {
                    int j = (i + 1) % face.indexList.Length;

                    MacroBaseEle.CreateColoredLine(
                        mesh.coords[face.indexList[i]].coord,
                        mesh.coords[face.indexList[j]].coord,
                        childVisuObject, color);
                }
            }
        }


        /// <summary>
        /// Finds which faces lie on the border of the mesh and inside a polygon of superEleFaces,
        /// and records them. Returns how many were recorded, or 0.
        /// </summary>
        public override int SetBoundaryFaceInfos(Poly3ExList superEleFaces)
        {
            MacroMesh mesh = this.parent.ParentDetail.DataMacroMesh;
            bool isOnBoundary = false;

            // Both arrays are cleared first, so an element that is no longer on the border ends
            // with null arrays instead of stale ones.
            this.boundaryFaceInds = null;
            this.boundarySuperPolyInds = null;

            MacroSolidSurface[] faces = GetFaces();

            foreach (MacroSolidSurface face in faces)
            {
                if (mesh.IsBorderSurface(face))
                {
                    isOnBoundary = true;
                    break;
                }
            }

            if (isOnBoundary == true) //so liegt dieses Element auf dem Rand des Multi-FE Elements
            {
                List<int> boundaryFaceIndsTmp = new List<int>();
                List<int> boundarySuperPolyIndsTmp = new List<int>();
                int iTmp = 0;
                foreach (MacroSolidSurface face in faces)
                {
                    if (mesh.IsBorderSurface(face))
                    {
                        // The probe point ((a+b)/2 + c)/2 = a/4 + b/4 + c/2 lies inside the face,
                        // away from its rim. For a=(0,0,0), b=(4,0,0), c=(0,4,0) it is (1,2,0);
                        // the polygon is searched with a tolerance of about 9e-05.
                        Poly3 poly = IsPointOnPolyEx(
                                ((mesh.coords[face.indexList[0]].coord +
                                mesh.coords[face.indexList[1]].coord) * 0.5 +
                                mesh.coords[face.indexList[2]].coord) * 0.5,
                                superEleFaces, 8.999999999999999E-05);
                        if (poly != null)
                        {
                            MarkBoundaryNodes(mesh, face, poly);
                            boundaryFaceIndsTmp.Add(iTmp);
                            // Both lists grow together, so index i in boundaryFaceInds and in
                            // boundarySuperPolyInds describe the same face. IndexOf returns -1
                            // when the polygon's Tag is not in superEleFaces.
                            boundarySuperPolyIndsTmp.Add(superEleFaces.IndexOf((Poly3Ex)poly.Tag));
                        }
                    }
                    // iTmp advances for every face, border or not, so the stored values are
                    // GetFaces positions 0..3.
                    iTmp++;
                }
                if (boundaryFaceIndsTmp.Count > 0)
                {
                    boundaryFaceInds = new int[boundaryFaceIndsTmp.Count];
                    int index = 0;
                    while (index < boundaryFaceIndsTmp.Count)
                    {
                        boundaryFaceInds[index] = boundaryFaceIndsTmp[index];
                        index++;
                    }
                    // One flag byte per recorded face, all cleared; SetBoundaryFaceFlags sets the
                    // bits later.
                    boundaryFaceFlags = new byte[boundaryFaceIndsTmp.Count];
                    for (int i = 0; i < boundaryFaceIndsTmp.Count; i++)
                        boundaryFaceFlags[i] = 0;
                }
                if (boundarySuperPolyIndsTmp.Count > 0)
                {
                    boundarySuperPolyInds = new int[boundarySuperPolyIndsTmp.Count];
                    for (int i = 0; i < boundarySuperPolyIndsTmp.Count; i++)
                        boundarySuperPolyInds[i] =
                            boundarySuperPolyIndsTmp[i];
                }
            }
            if (boundaryFaceInds != null)
            {
                return boundaryFaceInds.Length;
            }
            return 0;
        }

        public override void RemoveShortEdges(int typ, MeshSuperElement meshEle)
        {
            this.RemoveShortEdgesBase(typ, this.GetFaces(),
                meshEle);
        }

        /// <summary>
        /// True only after SetBoundaryFaceInfos has recorded at least one boundary face.
        /// </summary>
        public override bool IsOnBoundary
        {
            get
            {
                if (this.boundaryFaceInds != null)
                    if (this.boundaryFaceInds.Length > 0) return true;
                return false;
            }
        }

        /// <summary>
        /// Sets flag bits for each recorded boundary face and needs SetBoundaryFaceInfos to have
        /// sized boundaryFaceFlags first. Bit 2 marks a boundary face; bit 1 marks a face still
        /// open to neighbouring super elements. Any exception ends the pass silently, keeping the
        /// bits set so far.
        /// </summary>
        public override void SetBoundaryFaceFlags()
        {

            try
            {
                if (this.boundaryFaceInds != null)
                {
                    if (this.boundaryFaceInds.Length > 0)
                    {
                        MacroMesh mesh = this.parent.ParentDetail.DataMacroMesh;
                        MacroSolidSurface[] faces = this.GetFaces();
                        for (int i = 0; i < this.boundaryFaceInds.Length; i++)
                        {
                            // Bit 2 is set for every recorded face, whatever the outcome below.
                            this.boundaryFaceFlags[i] |= 2;
                            MacroSolidSurface face = faces[this.boundaryFaceInds[i]];
                            bool isLiableToCracking = true;
                            int counterForNeighbourToSuperEle = 0;
                            int counterEdges = 0;
                            int counterCorner = 0;
                            // A node counts as corner or as edge, never both, so counterCorner +
                            // counterEdges is at most the number of face nodes.
                            foreach (int iNode in face.indexList)
                            {
                                MeshNode mn = mesh.coords[iNode];
                                if (mn.IsNeigbourToSuperEle)
                                    counterForNeighbourToSuperEle++;
                                if (mn.IsOnCorner)
                                    counterCorner++;
                                else if (mn.IsOnEdge)
                                    counterEdges++;
                            }
                            // With three or more nodes adjacent to another super element, the face
                            // is first cleared of bit 1.
                            if (counterForNeighbourToSuperEle >= 3)
                            {
                                isLiableToCracking = false;
                                // If every face node also lies on a mesh edge or corner, bit 1 is
                                // restored unless another super element has a face containing the
                                // probe point.
                                if (counterCorner + counterEdges >= face.indexList.Length)
                                {
                                    //we are on a rim (maybe completely) so we have to check
                                    //if other detail elements exist on the other side 
                                    //of the face
                                    isLiableToCracking = true;
                                    Vector3 pointInFace =
                                        ((mesh.coords[face.indexList[0]].coord +
                                                                mesh.coords[face.indexList[1]].coord) * 0.5 +
                                                                mesh.coords[face.indexList[2]].coord) * 0.5;

                                    // The probe point is the same interior point used in
                                    // SetBoundaryFaceInfos; this element's own super element is
                                    // skipped.
                                    foreach (MeshSuperElement meshEle in
                                        this.parent.ParentDetail.mesh3D._meshRefList)
                                    {
                                        if (meshEle.SuperEleRef.Equals(this.parent))
                                            continue;
                                        if (IsPointOnPolyEx(pointInFace, meshEle.tmpFaces) != null)
                                        {
                                            isLiableToCracking = false;
                                            break;
                                        }
                                    }
                                }
                            }
                            if (isLiableToCracking == true)
                                this.boundaryFaceFlags[i] |= 1;
                        }
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Collects the mesh polygons of recorded boundary faces that carry bit 1. Returns an empty
        /// list when nothing is recorded or an exception occurs.
        /// </summary>
        public override List<Poly3> GetBoundaryFacePolys()
        {
            try
            {
                List<Poly3> result = new List<Poly3>();
                if (this.boundaryFaceInds != null)
                {
                    if (this.boundaryFaceInds.Length > 0)
                    {
                        MacroMesh mesh = this.parent.ParentDetail.DataMacroMesh;
                        MacroSolidSurface[] faces = this.GetFaces();
                        foreach (int iFace in this.boundaryFaceInds)
                        {
                            MacroSolidSurface face = faces[iFace];
                            // GetFaceFlag is asked by face number iFace, not by position in
                            // boundaryFaceInds.
                            if (!(FlagSet.AnyFlagsSet(this.GetFaceFlag(iFace),
                                (byte)1)))
                                continue;
                            result.Add(mesh.GetPolyFromMacroFace(face));
                        }
                    }
                }
                return result;
            }
            catch
            {
                return new List<Poly3>();
            }
        }

        /// <summary>
        /// Finds the first boundary surface of another element in the parent that lies in the same
        /// plane as face and shares a rim edge with it, in either direction. The CS record holds
        /// rim positions i, j in face and k, l in the other face; returns null when none is found
        /// or face has no plane.
        /// </summary>
        CS FindTransition(MacroMesh mesh, MacroSolidSurface face)
        {
            Plane plane = face.GetPlane(mesh);
            if (plane == null) return null;
            foreach (MacroBaseEle ele in this.parent.MeshMacroEleList)
            {
                if (ele.Equals(this)) continue;
                foreach (MacroSolidSurface otherFace
                    in ele.GetBoundarySurfaces())
                {
                    Plane facePlane = otherFace.GetPlane(mesh);
                    if (facePlane == null) continue;
                    if (!IsSamePlane(plane, facePlane))
                        continue;
                    for (int i = 0; i < face.indexList.Length; i++)
                    {
                        int j = (i + 1) % face.indexList.Length;
                        for (int k = 0; k < otherFace.indexList.Length; k++)
                        {
                            int l = (k + 1) % otherFace.indexList.Length;
                            // The first alternative matches the edge run in reverse (i↔l, j↔k),
                            // the second the same direction.
                            if ((face.indexList[i] ==
                                    otherFace.indexList[l]) &&
                                    (face.indexList[j] ==
                                    otherFace.indexList[k])
                                ||
                                (face.indexList[i] ==
                                    otherFace.indexList[k]) &&
                                    (face.indexList[j] ==
                                    otherFace.indexList[l]))
                            {
                                //function for transition
                                return new CS(otherFace, i, j, k, l);
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Like FindTransition, but looks for the given node pair P1–P2 on a rim edge of a coplanar
        /// boundary surface of another element.
        /// </summary>
        CS FindTransitionAtEdge(MacroMesh mesh, MacroSolidSurface face, int P1, int P2)
        {
            Plane plane = face.GetPlane(mesh);
            if (plane == null) return null;
            foreach (MacroBaseEle ele in this.parent.MeshMacroEleList)
            {
                if (ele.Equals(this)) continue;
                foreach (MacroSolidSurface otherFace
                    in ele.GetBoundarySurfaces())
                {
                    Plane facePlane = otherFace.GetPlane(mesh);
                    if (facePlane == null) continue;
                    if (!IsSamePlane(plane, facePlane))
                        continue;
                    for (int k = 0; k < otherFace.indexList.Length; k++)
                    {
                        int i = (k + 1) % otherFace.indexList.Length;
                        if ((P1 == otherFace.indexList[i]) &&
                                (P2 == otherFace.indexList[k])
                            ||
                            (P1 == otherFace.indexList[k]) &&
                                (P2 == otherFace.indexList[i]))
                        {
                            // A surface with the same node list in the same positions is face
                            // itself and is skipped; lists of different length never match here.
                            int countSameNodes = 0;
                            if (face.indexList.Length ==
                                otherFace.indexList.Length)
                            {
                                for (int j = 0; j < face.indexList.Length; j++)
                                {
                                    if (face.indexList[j] == otherFace.indexList[j])
                                        countSameNodes++;
                                }
                            }
                            // Unlike FindTransition, Index1 and Index2 of this record hold the
                            // node indices P1 and P2, not rim positions.
                            if (countSameNodes != face.indexList.Length)
                                //function for transition
                                return new CS(otherFace, P1, P2, k, i);
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Same as FindTransitionAtEdge but searches all faces of the other elements, not only
        /// their boundary surfaces, and checks coplanarity only after an edge match.
        /// </summary>
        CS FindTransitionAtFaceEdge(MacroMesh mesh, MacroSolidSurface face, int P1, int P2)
        {
            Plane plane = face.GetPlane(mesh);
            if (plane == null) return null;
            foreach (MacroBaseEle ele in this.parent.MeshMacroEleList)
            {
                if (ele.Equals(this)) continue;
                foreach (MacroSolidSurface otherFace
                    in ele.GetFaces())
                {
                    Plane facePlane = otherFace.GetPlane(mesh);
                    if (facePlane == null) continue;
                    for (int k = 0; k < otherFace.indexList.Length; k++)
                    {
                        int i = (k + 1) % otherFace.indexList.Length;
                        if ((P1 == otherFace.indexList[i]) &&
                                (P2 == otherFace.indexList[k])
                            ||
                            (P1 == otherFace.indexList[k]) &&
                                (P2 == otherFace.indexList[i]))
                        {
                            int countSameNodes = 0;
                            if (face.indexList.Length ==
                                otherFace.indexList.Length)
                            {
                                for (int j = 0; j < face.indexList.Length; j++)
                                {
                                    if (face.indexList[j] == otherFace.indexList[j])
                                        countSameNodes++;
                                }
                            }
                            if (countSameNodes != face.indexList.Length)
                                if (IsSamePlane(plane, facePlane))
                                    //function for transition
                                    return new CS(otherFace, P1, P2, k, i);
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Gathers every coplanar boundary surface of another element that shares a rim edge with
        /// face run in the opposite direction, the way consistently wound neighbours meet. Returns
        /// an empty list when there are none.
        /// </summary>
        List<CS>
        FindAdjacentTransitions(MacroMesh mesh, MacroSolidSurface face)
        {
            List<CS> liste = new List<CS>();
            Plane plane = face.GetPlane(mesh);
            foreach (MacroBaseEle ele in this.parent.MeshMacroEleList)
            {
                if (ele.Equals(this)) continue;
                foreach (MacroSolidSurface otherFace
                    in ele.GetBoundarySurfaces())
                {
                    if (face.Equals(otherFace)) continue;
                    Plane facePlane = otherFace.GetPlane(mesh);
                    if (IsSamePlane(plane, facePlane))
                    {
                        for (int i = 0; i < face.indexList.Length; i++)
                        {
                            int j = (i + 1) % face.indexList.Length;
                            for (int k = 0; k < otherFace.indexList.Length; k++)
                            {
                                int l = (k + 1) % otherFace.indexList.Length;
                                // Only the reversed match i↔l, j↔k is taken; an edge shared in the
                                // same direction is not collected.
                                if ((face.indexList[i] ==
                                    otherFace.indexList[l])
                                    && (face.indexList[j] ==
                                    otherFace.indexList[k]))
                                {
                                    //function for transition
                                    liste.Add(new CS(otherFace, i, j, k, l));
                                }
                            }
                        }
                    }
                }
            }
            return liste;
        }

        /// <summary>
        /// boundFaceIndex is a position in boundaryFaceInds, not a face number. Returns -1 when no
        /// polygon indices were recorded or the position is out of range.
        /// </summary>
        public override int GetBoundarySuperElementPolyIndex(int boundFaceIndex)
        {
            if (this.boundarySuperPolyInds == null) return -1;
            if ((boundFaceIndex >= 0) && (boundFaceIndex <
                this.boundarySuperPolyInds.Length))
                return this.boundarySuperPolyInds[boundFaceIndex];
            return -1;
        }



        /// <summary>
        /// Returns an empty Solid, leaving center untouched, when any two node slots repeat and the
        /// tetra has collapsed.
        /// </summary>
        public override Solid GetVisuSolid(ref Vector3 center)
        {
            MacroSolidSurface[] faces = GetFaces();
            MacroMesh mesh = this.parent.ParentDetail.DataMacroMesh;
            if (nodes[0] == nodes[1] || nodes[1] == nodes[2] || nodes[2] == nodes[0])
                return new Solid();
            if (nodes[0] == nodes[3] || nodes[1] == nodes[3] || nodes[2] == nodes[3])
                return new Solid();
            Solid s = CreateVisuSolid(mesh, faces, ref center);
            // center is set from the face geometry after CreateVisuSolid, replacing any value that
            // call wrote through its ref parameter.
            center = MacroBaseEle.CalcCenter(mesh, faces);
            return s;
        }

        /// <summary>
        /// Node indices are written one-based (+1), followed by the flags of faces 0..3 in GetFaces
        /// order.
        /// </summary>
        public override string GetFileStringTyp1(long iEle, long iMaterial)
        {
            return string.Format(A.CLL.L(26883), iEle, iMaterial,
                nodes[0] + 1, nodes[1] + 1,
                nodes[2] + 1, nodes[3] + 1,
                GetFaceFlag(0), GetFaceFlag(1), GetFaceFlag(2), GetFaceFlag(3));

        }

        /// <summary>
        /// Cuts the tetra with plane and returns the section as one or two triangles, each given by
        /// three cut edges and the positions of the cut along them. Returns an empty list when the
        /// plane yields a count other than three or four points, and null on an exception.
        /// </summary>
        internal List<MacroSolidClippedSurface> ClipByPlane
            (MacroMesh mesh, Plane plane)
        {
            try
            {
                List<MacroSolidClippedSurface> result =
                    new List<MacroSolidClippedSurface>();
                MacroSolidEdge[] edges = GetEdges();
                List<Vector3> positions = new List<Vector3>();
                List<MacroSolidEdge> foundEdges = new List<MacroSolidEdge>();
                List<double> dists = new List<double>();
                // The plane is turned into point-normal form, using the point Normal * D.
                PlanePN pPN = new PlanePN(plane.Normal * plane.D, plane.Normal);
                foreach (MacroSolidEdge edge in edges)
                {
                    RayXYZ check = new RayXYZ(true, mesh.coords[edge.n1].coord, mesh.coords[edge.n2].coord);
                    Vector3 intSec = check.InterSection(pPN);
                    if (intSec != null)
                    {
                        int index = -1;
                        // An intersection within 1e-08 per axis of an earlier one is dropped, so a
                        // plane through a vertex adds that vertex once instead of once per edge
                        // meeting there.
                        foreach (Vector3 v in positions)
                        {
                            if (Math.Abs(v.x - intSec.x) < 0.00000001)
                                if (Math.Abs(v.y - intSec.y) < 0.00000001)
                                    if (Math.Abs(v.z - intSec.z) < 0.00000001)
                                    {
                                        index = positions.IndexOf(v);
                                        break;
                                    }
                        }
                        if (index < 0)
                        {
                            // Only cuts within the edge, allowing 1e-4 beyond either end, are
                            // kept. The edge and its position are stored alongside the point so
                            // the three lists stay aligned.
                            double dist = Vector3.GetLambdaPlumb(check.Org,
                                check.End, intSec);
                            if (dist > -0.0001)
                                if (dist < check.Dir.Length + 0.0001)
                                {
                                    positions.Add(intSec);
                                    foundEdges.Add(edge);
                                    dists.Add(dist);
                                }
                        }
                    }
                }
                // Three points form one triangle directly.
                if (foundEdges.Count == 3)
                {
                    MacroSolidEdge[] mse = foundEdges.ToArray();
                    MacroSolidClippedSurface mssc =
                        new MacroSolidClippedSurface
                        (dists.ToArray(), mse);
                    result.Add(mssc);
                }
                else if (foundEdges.Count == 4)
                {
                    // Four points form a quadrilateral whose order along its rim is unknown, so
                    // the diagonal is found first: if segments 0–3 and 1–2 cross, they are the
                    // diagonals.
                    RayXYZ r1 = new RayXYZ(true, positions[0], positions[3]),
                           r2 = new RayXYZ(true, positions[1], positions[2]);

                    // With 0–3 and 1–2 as diagonals, the rim order is 0,1,3,2, giving triangles
                    // (0,1,2) and (1,3,2).
                    if (RayXYZ.InterSectionTwoLines(r1, r2, 0.00000001, 0.0001) != null)
                    {
                        MacroSolidEdge[] mse = new MacroSolidEdge[] {
                                 foundEdges[0], foundEdges[1], foundEdges[2]};
                        MacroSolidClippedSurface mssc =
                            new MacroSolidClippedSurface(
                            new double[]{dists[0], dists[1], dists[2]}, mse);
                        result.Add(mssc);

                        MacroSolidEdge[] mse2 = new MacroSolidEdge[] {
                                 foundEdges[1], foundEdges[3], foundEdges[2]};
                        MacroSolidClippedSurface mssc2 =
                            new MacroSolidClippedSurface(
                            new double[]{dists[1], dists[3], dists[2]}, mse2);
                        result.Add(mssc2);
                    }
                    else
                    {
                        if (RayXYZ.InterSectionTwoLines(r1, r2,
                                0.00000001, 0.0001) != null)
                        {
                            MacroSolidEdge[] mse = new MacroSolidEdge[] {
                                 foundEdges[0], foundEdges[1], foundEdges[2]};
                            MacroSolidClippedSurface mssc =
                                new MacroSolidClippedSurface(
                                new double[]{dists[0], dists[1], dists[2]}, mse);
                            result.Add(mssc);

                            MacroSolidEdge[] mse2 = new MacroSolidEdge[] {
                                 foundEdges[0], foundEdges[3], foundEdges[1]};
                            MacroSolidClippedSurface mssc2 =
                                new MacroSolidClippedSurface(
                                new double[]{dists[0], dists[3], dists[1]}, mse2);
                            result.Add(mssc2);
                        }
                        else
                        {
                            // Otherwise the points are taken as rim order 0,1,2,3 and fanned from
                            // point 0 into (0,1,2) and (0,2,3).
                            MacroSolidEdge[] mse = new MacroSolidEdge[] {
                                 foundEdges[0], foundEdges[1], foundEdges[2]};
                            MacroSolidClippedSurface mssc =
                                new MacroSolidClippedSurface(
                                new double[]{dists[0], dists[1], dists[2]}, mse);
                            result.Add(mssc);

                            MacroSolidEdge[] mse2 = new MacroSolidEdge[] {
                                 foundEdges[0], foundEdges[2], foundEdges[3]};
                            MacroSolidClippedSurface mssc2 =
                                new MacroSolidClippedSurface(
                                new double[]{dists[0], dists[2], dists[3]}, mse2);
                            result.Add(mssc2);
                        }
                    }
                }
                return result;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Returns null when IsOnPositiveSide rejects this element for plane; otherwise returns
        /// ClipByPlane's result.
        /// </summary>
        internal override List<MacroSolidClippedSurface>
            BeClipped(MacroMesh mesh, Plane plane)
        {
            if (!(IsOnPositiveSide(mesh, plane)))
            {
                return null;
            }
            return ClipByPlane(mesh, plane);
        }

        /// <summary>
        /// Records a shared-edge match: the other element's face plus two index pairs, whose
        /// meaning (rim positions or node indices) depends on which search created it.
        /// </summary>
        internal class CS
        {
            public MacroSolidSurface Face;
            public int Index1;
            public int Index2;
            public int OtherIndex1;
            public int OtherIndex2;

            public CS(MacroSolidSurface face, int index1, int index2, int otherIndex1, int otherIndex2)
            {
                Face = face;
                Index1 = index1;
                Index2 = index2;
                OtherIndex1 = otherIndex1;
                OtherIndex2 = otherIndex2;
            }
        }

    }
}
