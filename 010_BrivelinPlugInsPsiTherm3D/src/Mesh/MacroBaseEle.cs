/*
 * Holds a macro mesh element's material id and its node indices, which point into the mesh reached
 * through parent.ParentDetail.DataMacroMesh, serializes both, and gives subclasses virtual hooks
 * for faces, bounding box, boundary data, drawing and cutting up. Shared helpers work on those
 * indices: they flag boundary, corner and border nodes, walk face edges in node pairs for
 * short-edge moves, find which face polygon holds a point, sum per-face volume and centre
 * contributions, and fan-triangulate faces into a display solid. The cut-up path copies the
 * element's faces into a list, builds a face graph, and repeatedly replaces a node with three or
 * four neighbours by one or two tetrahedra, closing the hole with new faces, until fewer than
 * three faces remain. When that path fails, each remaining face is fanned into triangles that get
 * a searched fourth node as apex. Plane-side tests on the node list decide whether a plane cuts
 * the element.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Brivelin.PrilaZo;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;

using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;

using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

using Brivelin.CySolid;

using Brivelin.PlugIns.PsiTherm3D.Elements3D;

using System.Runtime.Serialization;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// Base class for all *macro* mesh elements 
    /// </summary>
    [Serializable()]
    public abstract class MacroBaseEle:ISerializable
    {
        /// <summary>
        /// Material id, stored under the serialization key "Mat".
        /// </summary>
        public int matID;
        /// <summary>
        /// Indices into mesh.coords of the element's nodes; the plane-side tests such as
        /// IsCutByPlane loop over exactly these.
        /// </summary>
        public int[] nodes;

        /// <summary>
        /// Owning super element; its ParentDetail.DataMacroMesh is the mesh that every instance
        /// method here resolves node indices against.
        /// </summary>
        public ISuperElement3D parent;

        /// <summary>
        /// Only stores the owner; matID and nodes keep their defaults (0 and null) until a subclass
        /// or caller fills them.
        /// </summary>
        public MacroBaseEle(ISuperElement3D parent)
        {
            this.parent = parent;
        }

        #region Macro-Mesh (Void-Mesh)

        /// <summary>
        /// Move modes passed as typ to RemoveShortEdges; the overload that takes boundary faces
        /// treats the literal 2, equal to MoveTypePlane, as the mode that needs a face plane.
        /// </summary>
        internal const int MoveTypeFree = 0;
        internal const int MoveTypeEdge = 1;
        internal const int MoveTypePlane = 2;

        /// <summary>
        /// Node type flags, each a separate bit, so one node can carry several of them combined
        /// with |; MarkBoundaryNodes tests them with FlagSet.AnyFlagsSet before adding them.
        /// </summary>
        private const int NodeOnBoundary = 2;
        private const int NodeOnCorner = 8;
        private const int NodeOnBorder = 16;

        #endregion Macro-Mesh (Void-Mesh)

        #region Serialize
        /// <summary>
        /// Deserialization constructor.
        /// </summary>
        protected MacroBaseEle(SerializationInfo info, StreamingContext context)
        {
            // Both keys must match the names written in GetObjectData. If a lookup throws, the
            // exception is swallowed: a failure on "Mat" leaves matID at 0 and skips the read of
            // "Nodes", so nodes stays null.
            try
            {
                matID = (int)info.GetValue("Mat", typeof(int));

                nodes = (int[])info.GetValue("Nodes", typeof(int[]));
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Serialization function.
        /// </summary>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // An override that does not call this base method leaves out "Mat" and "Nodes", which
            // the deserialization constructor reads.
            info.AddValue("Mat", matID);

            info.AddValue("Nodes", nodes);
        }

        #endregion Serialize

        /// <summary>
        /// Sets the boundary face infos with an information about superelementfaces where fluid meets solid
        /// </summary>
        public virtual int SetBoundaryFaceInfos(Poly3ExList superEleFaces)
        {
            // The base implementation records nothing and returns 0.
            return 0;
        }

        /// <summary>
        /// Returns whether aPoint is a border point.
        /// </summary>
        protected bool IsPointOnBorder(Vector3 pt, Poly3 poly)
        {
            // Walks every polygon edge, with the modulo closing the loop so the last point pairs
            // with the first (with four points, i = 3 gives j = 0). The point counts as on the
            // border as soon as Vector3.OnLineSegment accepts it within 5e-5 for any edge; a
            // polygon without points gives false.
            for (int i = 0; i < poly.Points.Count; i++)
            {
                int j = (i + 1) % poly.Points.Count;

                Vector3 p1 = poly.Points[i];
                Vector3 p2 = poly.Points[j];

                if (Vector3.OnLineSegment(pt, p1, p2, 5e-5))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Marks the nodes of a boundary face as boundary, corner or border nodes.
        /// </summary>
        internal void MarkBoundaryNodes(MacroMesh mesh, MacroSolidSurface face, Poly3 poly)
        {
            // Every node of the face gets the boundary bit. The corner test compares the node
            // coordinate with each polygon vertex through MeshGenerator3D.isSameCoord and stops at
            // the first match. Bits are only ever added, so flags set by earlier calls for other
            // faces are kept.
            foreach (int i in face.indexList)
            {
                MeshNode node = mesh.coords[i];

                if (!FlagSet.AnyFlagsSet((int)node.type, NodeOnBoundary))
                    node.type |= NodeOnBoundary;

                if (!FlagSet.AnyFlagsSet((int)node.type, NodeOnCorner))
                {
                    foreach (Vector3 cp in poly.Points)
                    {
                        if (MeshGenerator3D.isSameCoord(node.coord, cp))
                        {
                            node.type |= NodeOnCorner;
                            break;
                        }
                    }
                }

                // Rechecked after the corner loop, so a node that has just become a corner is not
                // also tested against the polygon edges; this call therefore never adds the border
                // bit to a corner node.
                if (!FlagSet.AnyFlagsSet((int)node.type, NodeOnCorner))
                {
                    if (IsPointOnBorder(node.coord, poly))
                        node.type |= NodeOnBorder;
                }
            }
        }

        /// <summary>
        /// Returns the index of the - by boundFaceIndex referenced - boundary superelement poly
        /// </summary>
        /// <param name="boundFaceIndex">index of boundary superelementexface in boundFaces</param>
        public virtual int GetBoundarySuperElementPolyIndex(int boundFaceIndex)
        {
            // -1 means no matching super element polygon; RemoveShortEdges then skips the
            // plane-mode move for that face.
            return -1;
        }
        public virtual List<Poly3> GetBoundaryFacePolys()
        {
            return null;
        }
        public virtual List<MacroSolidSurface> GetBoundarySurfaces()
        {
            return null;
        }

        /// <summary>
        /// CalcVolume sums over the array returned here, so its result comes from the subclass
        /// override of this method.
        /// </summary>
        public virtual MacroSolidSurface[] GetFaces()
        {
            return null;
        }

        public virtual bool HasNodeOnBorderEdge(MacroMesh mesh)
        {
            return false;
        }

        public virtual bool HasNodeOnBorderPlane(MacroMesh mesh)
        {
            return false;
        }

        public virtual BBox3 GetBBox(MacroMesh mesh)
        {
            return new BBox3();
        }

        public virtual bool IsOnBoundary
        {
            get { return false; }
        }

        #region Mesh-Gen
        /// <summary>
        /// Removes short edges by moving nodes.
        /// </summary>
        /// <param name="typ">move typ</param>
        /// <param name="meshEle">new FEM element</param>
        public virtual void RemoveShortEdges(int typ, MeshSuperElement meshEle)
        {

        }

        /// <summary>
        /// Removes short edges of the given boundary faces by moving nodes.
        /// </summary>
        /// <param name="typ">move typ</param>
        /// <param name="meshEle"> FEM element</param>
        /// <param name="bounFaces">bound faces</param>
        public void RemoveShortEdges(int typ, MeshSuperElement meshEle, List<MacroSolidSurface> bounFaces)
        {
            // tmpFaces on the mesh element is filled once from SolidRef.FacesPolys and then
            // reused, so later calls and RemoveShortEdgesBase see the same polygon list.
            MacroMesh mesh = parent.ParentDetail.DataMacroMesh;
            if (meshEle.tmpFaces == null)
                meshEle.tmpFaces = meshEle.SolidRef.FacesPolys();

            foreach (MacroSolidSurface face in bounFaces)
            {
                //Remove short edges
                for (int i = 0; i < face.indexList.Length; i++)
                {
                    int i1 = i;
                    // Edge i joins node i to node i+1, and the last node wraps to the first; for a
                    // triangle [a,b,c] the pairs are (a,b), (b,c), (c,a).
                    int i2 = (i + 1) % face.indexList.Length;
                    MeshNode node1 = mesh.coords[face.indexList[i1]];
                    MeshNode node2 = mesh.coords[face.indexList[i2]];

                    // Mode 2 needs the plane of the super element polygon that the face lies on;
                    // every other mode moves nodes with a null plane.
                    if (typ == 2)
                    {
                        // bounFaces.IndexOf returns the first equal entry, so the face's position
                        // in bounFaces is what GetBoundarySuperElementPolyIndex receives; the base
                        // override answers -1, which skips the move.
                        int polyIndex = GetBoundarySuperElementPolyIndex(bounFaces.IndexOf(face));
                        if (polyIndex >= 0)
                        {
                            // Any exception from the plane lookup or the move is swallowed, and
                            // the loop goes on with the next edge.
                            try
                            {
                                Plane plane = meshEle.tmpFaces[polyIndex].GetPolygonPlane();
                                MoveShortEdgeNodes(typ, mesh, meshEle, node1, node2, plane);
                            }
                            catch
                            {
                            }
                        }
                    }
                    else
                    {
                        MoveShortEdgeNodes(typ, mesh, meshEle, node1, node2, null);
                    }
                }
            }
        }

        internal bool MoveShortEdgeNodes(int typ, MacroMesh mesh, MeshSuperElement meshEle, MeshNode node1, MeshNode node2, Plane plane)
        {
            return false;
        }

        /// <summary>
        /// Same edge walk as RemoveShortEdges, but over an array of faces, and every edge is passed
        /// with a null plane whatever typ is; tmpFaces is filled in the same lazy way.
        /// </summary>
        protected void RemoveShortEdgesBase(int typ, MacroSolidSurface[] faces, MeshSuperElement meshEle)
        {
            MacroMesh mesh = parent.ParentDetail.DataMacroMesh;
            if (meshEle.tmpFaces == null)
                meshEle.tmpFaces = meshEle.SolidRef.FacesPolys();

            foreach (MacroSolidSurface face in faces)
            {
                //Remove short edges
                for (int i = 0; i < face.indexList.Length; i++)
                {
                    int i1 = i;
                    int i2 = (i + 1) % face.indexList.Length;

                    MeshNode node1 = mesh.coords[face.indexList[i1]];
                    MeshNode node2 = mesh.coords[face.indexList[i2]];

                    MoveShortEdgeNodes(typ, mesh, meshEle, node1, node2, null);
                }
            }
        }

        /// <summary>
        /// returns the Poly if the point is on the polygon...
        /// </summary>
        public static Poly3 IsPointOnPolyEx(Vector3 pt, Poly3ExList faces)
        {
            // Returns the first matching contour in list order. The plane of each Poly3Ex is
            // cached in its Tag on first use, replacing any non-Plane object that Tag held, so
            // later calls skip GetPolygonPlane.
            foreach (Poly3Ex polyEx in faces)
            {
                Plane plane = (polyEx.Tag as Plane);
                if (plane == null)
                {
                    plane = polyEx.GetPolygonPlane();
                    polyEx.Tag = plane;
                }

                double dist = Math.Abs(plane.GetDistance(pt));
                // Only faces whose plane lies within 1e-7 of the point are searched; the overload
                // below takes this tolerance as dtol.
                if (dist < 1e-7)
                {
                    foreach (Poly3 poly in polyEx.Contours)
                    {
                        if (poly.IsPointInside(pt))
                        {
                            // With several contours, a hit is rejected when the point also lies
                            // inside any contour from index 1 on, and that null ends the whole
                            // search. So only contour 0 can be returned from a multi-contour face.
                            // Example: a point inside contours 0 and 1 of the first near face
                            // gives null, even if a later face would match.
                            if (polyEx.Contours.Count > 1)
                            {
                                for (int i = 1; i < polyEx.Contours.Count; i++)
                                {
                                    if (polyEx.Contours[i].IsPointInside(pt))
                                        return null;
                                }
                            }
                            // The returned contour carries its owning Poly3Ex in Tag, so callers
                            // can reach the face from the result.
                            poly.Tag = polyEx;
                            return poly;
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// returns the Poly if the point is on the polygon...
        /// </summary>
        public static Poly3 IsPointOnPolyEx(Vector3 pt, Poly3ExList faces, double dtol)
        {
            // Same search as the overload above, with the caller's distance tolerance dtol in
            // place of 1e-7; the Tag caching and contour rules are the same.
            foreach (Poly3Ex polyEx in faces)
            {
                Plane plane = (polyEx.Tag as Plane);
                if (plane == null)
                {
                    plane = polyEx.GetPolygonPlane();
                    polyEx.Tag = plane;
                }

                double dist = Math.Abs(plane.GetDistance(pt));
                if (dist < dtol)
                {
                    foreach (Poly3 poly in polyEx.Contours)
                    {
                        if (poly.IsPointInside(pt))
                        {
                            if (polyEx.Contours.Count > 1)
                            {
                                for (int i = 1; i < polyEx.Contours.Count; i++)
                                {
                                    if (polyEx.Contours[i].IsPointInside(pt))
                                        return null;
                                }
                            }
                            poly.Tag = polyEx;
                            return poly;
                        }
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Sums the per-face contributions from face.CalcVolumeContribution; an empty face array gives 0.
        /// </summary>
        private static double CalcFacesVolume(MacroMesh mesh, MacroSolidSurface[] faces)
        {
            double sum = 0;
            foreach (MacroSolidSurface face in faces)
            {
                double spat = face.CalcVolumeContribution(mesh);
                sum += spat;
            }
            return sum;
        }

        /// <summary>
        /// The result is the sum of CalcCenterContribution over all faces divided by the sum of
        /// their CalcVolumeContribution values; the faces array is walked twice, once for each sum.
        /// </summary>
        public static Vector3 CalcCenter(MacroMesh mesh, MacroSolidSurface[] faces)
        {
            Vector3 pos = new Vector3(0, 0, 0);
            double volume = CalcFacesVolume(mesh, faces);

            foreach (MacroSolidSurface face in faces)
            {
                pos += face.CalcCenterContribution(mesh);
            }
            pos /= volume;
            return pos;
        }
        // calculate the volume of the element...
        public virtual double CalcVolume(MacroMesh mesh)
        {
            // Uses the subclass's GetFaces, so the volume is the sum of that element's face
            // contributions.
            return CalcFacesVolume(mesh, GetFaces());
        }

        #region Visualisierung
        /// <summary>
        /// Creates a colored line given by xyz coordinates.
        /// </summary>
        protected static void CreateColoredLine(double x1, double y1, double z1, double x2, double y2, double z2, ISceneNode childVisuObject, Color4 color)
        {
            // Builds one line from raw coordinates, sets ParentNode to the given scene node and
            // appends the line to that same node's Lines3D.
            ColoredLine3 cl = new ColoredLine3();

            cl.Color = color;

            cl.Line.p1.x = x1; cl.Line.p1.y = y1; cl.Line.p1.z = z1;
            cl.Line.p2.x = x2; cl.Line.p2.y = y2; cl.Line.p2.z = z2;
            cl.ParentNode = childVisuObject;

            int id = childVisuObject.Lines3D.Add(cl);
        }

        /// <summary>
        /// Creates a colored line.
        /// </summary>
        protected static void CreateColoredLine(Vector3 p1, Vector3 p2, ISceneNode childVisuObject, Color4 color)
        {
            // Same as the coordinate overload, but the endpoints are filled from p1 and p2 through
            // CopyValuesFrom.
            ColoredLine3 cl = new ColoredLine3();

            cl.Color = color;
            cl.Line.p1.CopyValuesFrom(p1);
            cl.Line.p2.CopyValuesFrom(p2);
            cl.ParentNode = childVisuObject;

            childVisuObject.Lines3D.Add(cl);
        }

        public virtual void GetColorLines(ISceneNode childVisuObject, Color4 color)
        {

        }

        public virtual void GetColorLinesOfBoundFaces(bool local, ISceneNode childVisuObject, Color4 color)
        {

        }

        /// <summary>
        /// The base element has no display solid; subclasses can build one with CreateVisuSolid.
        /// </summary>
        public virtual Solid GetVisuSolid(ref Vector3 center)
        {
            return null;
        }

        #endregion Visualisierung

        /// <summary>
        /// Gathers the bounding box of the used nodes and fan-triangulates each face with more than
        /// two nodes from its first node: a quad [a,b,c,d] gives (a,b,c) and (a,c,d). With more
        /// than three triangles, Solid.Construct builds the result and center becomes the box
        /// midpoint. Otherwise, and on any exception before that, an empty Solid comes back and
        /// center keeps the value passed in.
        /// </summary>
        internal Solid CreateVisuSolid(MacroMesh mesh, MacroSolidSurface[] faces, ref Vector3 center)
        {
            try
            {
                Solid resultSolid = new Solid();

                // Start values of ±1e+99 let the first node coordinate replace them through Min
                // and Max.
                Vector3 pointMin = new Vector3(+1e+99, +1e+99, +1e+99);
                Vector3 pointMax = new Vector3(-1e+99, -1e+99, -1e+99);

                Poly3List poly3s = new Poly3List();
                foreach (MacroSolidSurface face in faces)
                {
                    if (face.indexList.Length > 2)
                    {
                        foreach (int ni in face.indexList)
                        {
                            pointMin.x = Math.Min(pointMin.x, mesh.coords[ni].coord.x);
                            pointMin.y = Math.Min(pointMin.y, mesh.coords[ni].coord.y);
                            pointMin.z = Math.Min(pointMin.z, mesh.coords[ni].coord.z);

                            pointMax.x = Math.Max(pointMax.x, mesh.coords[ni].coord.x);
                            pointMax.y = Math.Max(pointMax.y, mesh.coords[ni].coord.y);
                            pointMax.z = Math.Max(pointMax.z, mesh.coords[ni].coord.z);
                        }

                        // i1 stays on the face's first node and i2 runs one step behind i3, so
                        // each pass yields triangle (0, i3-1, i3).
                        int i1 = 0;
                        int i2 = 1;
                        for (int i3 = 2; i3 < face.indexList.Length; i3++)
                        {
                            Poly3 triangle = new Poly3();

                            // All three sides must be longer than 1e-5, so triangles with
                            // coincident nodes never reach Construct.
                            if (mesh.coords[face.indexList[i1]].coord.GetDistanceTo(mesh.coords[face.indexList[i2]].coord) > 0.00001)
                            {
                                if (mesh.coords[face.indexList[i2]].coord.GetDistanceTo(mesh.coords[face.indexList[i3]].coord) > 0.00001)
                                {
                                    if (mesh.coords[face.indexList[i3]].coord.GetDistanceTo(mesh.coords[face.indexList[i1]].coord) > 0.00001)
                                    {

                                        int ip1 = triangle.Points.Add(mesh.coords[face.indexList[i1]].coord);
                                        int ip2 = triangle.Points.Add(mesh.coords[face.indexList[i2]].coord);
                                        int ip3 = triangle.Points.Add(mesh.coords[face.indexList[i3]].coord);
                                        int ignore = poly3s.Add(triangle);
                                    }
                                }
                            }
                            i2++;
                        }
                    }
                }

                // At least four triangles, as many as a tetrahedron has, are required before a
                // solid is built.
                if (poly3s.Count > 3)
                {
                    resultSolid.Construct(poly3s, 0);
                }
                else
                {
                    return new Solid();
                }
                center = (pointMax + pointMin) * 0.5;
                return resultSolid;
            }
            catch
            {
                return new Solid();
            }
        }

        /// <summary>
        /// Outcome of one cut attempt: Done accepts it, Retry makes CutUpPart ignore that node and
        /// try another, and Failed makes CutUpPart stop with false.
        /// </summary>
        private enum CutUpResult : int
        {
            Done = 0,
            Retry = 1,
            Failed = 2
        }
        /// <summary>
        /// Deletes nodeIndex in place from every face that holds it; only the first occurrence in a
        /// face is removed. Faces left with fewer than three nodes are gathered and removed after
        /// the loop, because the list cannot change while foreach walks it. Example: [5,7,9,11]
        /// minus 9 becomes [5,7,11], while [5,7,9] minus 9 is dropped.
        /// </summary>
        private static CutUpResult RemoveNodeFromFaces(List<MacroSolidSurface> faces, int nodeIndex, MacroMesh mesh, bool checkQuads)
        {
            List<MacroSolidSurface> _remFace = new List<MacroSolidSurface>();
            foreach (MacroSolidSurface face in faces)
            {
                int nodePos = -1;
                for (int i = 0; i < face.indexList.Length; i++)
                {
                    if (face.indexList[i] == nodeIndex)
                    {
                        nodePos = i;
                        break;
                    }
                }
                if (nodePos >= 0)
                {
                    // With checkQuads, a non-planar quad (HasSeveralPlanes) is tested on its node
                    // opposite the removed one, (nodePos + 2) % 4, against the face plane. When
                    // CompareNodePlane succeeds and reports that node on the plane, the method
                    // returns Failed at once. Faces earlier in the list have already been
                    // shortened by then; CutUpPart hands in a copy that it drops on any result
                    // other than Done.
                    if (checkQuads)
                    {
                        if (face.HasSeveralPlanes(mesh))
                        {
                            if (face.indexList.Length == 4)
                            {
                                Plane aPlane = face.GetPolygonPlane(mesh);
                                if (aPlane != null)
                                {
                                    //Den gegenüberliegenden Knotenpunkt suchen
                                    int oppositIndex = (nodePos + 2) % face.indexList.Length;

                                    //Abstand berechnen
                                    bool currentOnline = false;
                                    if (face.CompareNodePlane(mesh, aPlane, oppositIndex, ref currentOnline))
                                    {
                                        if (currentOnline)
                                            return CutUpResult.Failed;
                                    }
                                }
                            }
                        }
                    }

                    if (face.indexList.Length - 1 < 3)
                    {
                        _remFace.Add(face);
                    }
                    else
                    {
                        // Copies the nodes before nodePos unchanged and shifts those after it down
                        // by one, which keeps the face's node order.
                        int[] newIndex = new int[face.indexList.Length - 1];
                        for (int i = 0; i < nodePos; i++)
                        {
                            newIndex[i] = face.indexList[i];
                        }

                        for (int i = nodePos + 1; i < face.indexList.Length; i++)
                        {
                            newIndex[i - 1] = face.indexList[i];
                        }

                        //Set new indexList...
                        face.indexList = newIndex;
                    }
                }
            }

            //Lösche Flächen aus dem Flächenverbund, indem sie aus der Liste entfernt werden...
            foreach (MacroSolidSurface face in _remFace)
            {
                faces.Remove(face);
            }
            return CutUpResult.Done;
        }
        /// <summary>
        /// Builds an edge-checking face graph and asks it to split into parts. When there are
        /// parts, each part's faces leave faceList and the part is cut on its own face list; the
        /// step then reports true whatever the parts did. Without parts (null or empty), the whole
        /// graph is cut in one CutUpPart call and that result is returned.
        /// </summary>
        private bool CutUpStep(MacroMesh mesh, MeshSuperElement meshEle, ref List<MacroSolidSurface> faceList, List<MacroBaseEle> cutUpList)
        {
            A.FaceGraph graph = CreateFaceGraph(mesh, faceList, true);

            List<A.FaceGraph> partTets = graph.SplitParts();
            if (partTets != null)
            {
                if (partTets.Count > 0)
                {
                    foreach (A.FaceGraph csgp in partTets)
                    {
                        //Liste mit allen Flächen...
                        List<MacroSolidSurface> _allFaces = new List<MacroSolidSurface>();
                        foreach (A.FaceGraph.GraphFace face in csgp.Faces)
                        {
                            A.FaceGraph.GraphFace partFace = face;
                            _allFaces.Add(partFace.Face);
                        }

                        //Entferne alle Flächen von den Flächen
                        foreach (MacroSolidSurface csgpface in _allFaces)
                        {
                            faceList.Remove(csgpface);
                        }

                        if (CutUpPart(mesh, meshEle, csgp, ref _allFaces, cutUpList))
                        {
                            //Füge die neu erstellten Flächen hinzu!
                            if (_allFaces.Count > 3)
                            {
                                // A part's remaining faces return to faceList only after a
                                // successful cut that leaves more than three of them; otherwise
                                // they stay out of the list.
                                foreach (MacroSolidSurface csgpface in _allFaces)
                                {
                                    faceList.Add(csgpface);
                                }
                            }
                        }
                    }
                    return true;
                }
            }
            return CutUpPart(mesh, meshEle, graph, ref faceList, cutUpList);
        }

        /// <summary>
        /// Repeatedly picks a node to cut off: nodes with three neighbours first, then nodes with
        /// four; when graph.CheckEdges is set, nodes with a neighbour whose OnEdge is set are preferred.
        /// </summary>
        private bool CutUpPart(MacroMesh mesh, MeshSuperElement meshEle, A.FaceGraph graph, ref List<MacroSolidSurface> faceList, List<MacroBaseEle> cutUpList)
        {
            CutUpResult result = CutUpResult.Done;
            List<int> toIgnore = new List<int>();
            while (true)
            {
                // Each attempt works on a fresh copy of faceList and its own tetra list, so a
                // Retry leaves both the input list and cutUpList untouched. Since every Retry
                // ignores one more node, the loop ends when no candidate is left (false), on Done
                // (true) or on Failed (false).
                List<MacroSolidSurface> newFaces = MacroSolidSurface.CopyList(faceList);

                List<MacroBaseEle> newTetras = new List<MacroBaseEle>();

                A.FaceGraph.GraphNode cutNode = null;

                #region A. Innere
                // First choice: an interior node (OnEdge false) with exactly three neighbours, at
                // least one of which lies on an edge.
                if (graph.CheckEdges)
                {
                    foreach (A.FaceGraph.GraphNode node in graph.Nodes)
                    {
                        if (node.Neighbours.Count == 3)
                        {

                            if (!toIgnore.Contains(node.MeshIndex))
                            {
                                //nur edge-nodes zählen
                                if (!node.OnEdge)
                                {
                                    int cnt = 0;
                                    foreach (int ind in node.Neighbours)
                                    {
                                        if (graph.Nodes[ind].OnEdge == true)
                                            cnt++;
                                    }

                                    if (cnt > 0)
                                    {
                                        cutNode = node;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }

                // Fallback: any interior three-neighbour node that is not yet ignored.
                if (cutNode == null)
                {
                    //1.1.2. Versuche wenigsten ein Tetraeder zu machen !!!!           
                    foreach (A.FaceGraph.GraphNode node in graph.Nodes)
                    {
                        if (node.Neighbours.Count == 3)
                        {

                            if (!toIgnore.Contains(node.MeshIndex))
                            {
                                if (!node.OnEdge)
                                {
                                    cutNode = node;
                                    break;
                                }
                            }
                        }
                    }
                }
                #endregion A

                #region B.Outherheiten

                // Four-neighbour nodes are tried only when no three-neighbour node qualifies,
                // using the same two passes.
                if (cutNode == null)
                {
                    if (graph.CheckEdges)
                    {
                        foreach (A.FaceGraph.GraphNode node in graph.Nodes)
                        {
                            if (node.Neighbours.Count == 4)
                            {

                                if (!toIgnore.Contains(node.MeshIndex))
                                {
                                    //nur edge-nodes zählen
                                    if (!node.OnEdge)
                                    {
                                        int cnt = 0;
                                        foreach (int ind in node.Neighbours)
                                        {
                                            if (graph.Nodes[ind].OnEdge == true)
                                                cnt++;
                                        }

                                        if (cnt > 0)
                                        {
                                            cutNode = node;
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }

                    if (cutNode == null)
                    {
                        //1.1.2. Versuche wenigsten ein Tetraeder zu machen !!!!           
                        foreach (A.FaceGraph.GraphNode node in graph.Nodes)
                        {
                            if (node.Neighbours.Count == 4)
                            {
                                if (!toIgnore.Contains(node.MeshIndex))
                                {
                                    if (!node.OnEdge)
                                    {
                                        cutNode = node;
                                        break;
                                    }
                                }
                            }
                        }
                    }

                    if (cutNode == null)
                    {
                        //Keine Lösung gefunden...
                        return false;
                    }
                    else
                    {
                        result = CutOffNodeWithFourNeighbours(mesh, meshEle, newFaces, newTetras, graph, cutNode);
                    }
                }
                else
                {
                    result = CutOffNodeWithThreeNeighbours(mesh, meshEle, newFaces, newTetras, graph, cutNode);
                }
                #endregion B
                // On Done the copied faces replace faceList through the ref parameter, and the new
                // tetras are appended to cutUpList.
                if (result == CutUpResult.Done)
                {
                    faceList = newFaces;
                    cutUpList.AddRange(newTetras);
                    return true;
                }
                else if (result == CutUpResult.Retry)
                {
                    if (cutNode != null)
                        toIgnore.Add(cutNode.MeshIndex);
                }
                else
                {
                    break;
                }
            }
            return false;
        }

        /// <summary>
        /// LinkNodes runs after every face has been added, so the neighbour lists are built from
        /// the complete face set.
        /// </summary>
        private static A.FaceGraph CreateFaceGraph(MacroMesh mesh, List<MacroSolidSurface> faceList, bool checkEdges)
        {
            A.FaceGraph graph = new A.FaceGraph(mesh, checkEdges);
            foreach (MacroSolidSurface aface in faceList)
            {
                graph.AddFace(aface);
            }
            graph.LinkNodes();
            return graph;
        }
        /// <summary>
        /// Replaces the node by one or two tetrahedra, with its neighbours taken in graph order
        /// n1..n4. The first tetra sits on triangle n1,n2,n3 when that triangle is not degenerate,
        /// otherwise on n1,n2,n4. Faces and tetras are changed in the lists the caller passed in,
        /// and a Retry leaves them half edited for the caller to drop.
        /// </summary>
        private static CutUpResult CutOffNodeWithFourNeighbours(MacroMesh mesh, MeshSuperElement meshEle, List<MacroSolidSurface> faceList, List<MacroBaseEle> tetraList, A.FaceGraph graph, A.FaceGraph.GraphNode node)
        {
            int outherIndex = node.MeshIndex;

            int node1 = graph.Nodes[node.Neighbours[0]].MeshIndex;
            int node2 = graph.Nodes[node.Neighbours[1]].MeshIndex;
            int node3 = graph.Nodes[node.Neighbours[2]].MeshIndex;
            int node4 = graph.Nodes[node.Neighbours[3]].MeshIndex;
            MacroTetraeder tetra = null;
            MacroTetraeder tetra2 = null;

            List<Line2> lines = new List<Line2>();

            Matrix34 mat = null;
            // Normal of triangle n1,n2,n3 from (n2-n1)×(n3-n1). Its length is twice the triangle
            // area, so the 1e-10 test rejects collinear neighbours.
            Vector3 a = mesh.coords[node2].coord - mesh.coords[node1].coord;
            Vector3 b = mesh.coords[node3].coord - mesh.coords[node1].coord;
            Vector3 ab = Vector3.CrossProduct(a, b);

            if (ab.Length > 1e-10)
            {
                double rlen = ab.Normalize();
                Plane ebenenGleichung1 = new Plane(ab, mesh.coords[node1].coord);
                // The base winding depends on the side of the cut node: more than 1e-10 below the
                // plane gives n1,n2,n3, and anything else gives n1,n3,n2, which reverses the base
                // normal.
                if (ebenenGleichung1.GetDistance(mesh.coords[outherIndex].coord) < -0.0000000001)
                {
                    tetra = new MacroTetraeder(meshEle.SuperEleRef, node1, node2, node3, outherIndex, false);
                }
                else
                {
                    tetra = new MacroTetraeder(meshEle.SuperEleRef, node1, node3, node2, outherIndex, false);
                }

                //Fügen Sie die Tetra der Liste hinzu.
                tetraList.Add(tetra);

                #region 7a) Dreieck in die Ebene projizieren

                // The inverse plane matrix maps 3D points into the plane's UV coordinates, and the
                // three base edges are stored in 2D for the crossing test on the fourth neighbour.
                // mat stays null when the base was degenerate, and that selects the branch below.
                mat = ebenenGleichung1.CreateInverseMatrix().GetMatrix34();

                Vector2 a1 = mat.MultPointUV(mesh.coords[tetra.nodes[0]].coord);
                Vector2 a2 = mat.MultPointUV(mesh.coords[tetra.nodes[1]].coord);
                Vector2 a3 = mat.MultPointUV(mesh.coords[tetra.nodes[2]].coord);

                lines.Add(new Line2(a1, a2));
                lines.Add(new Line2(a2, a3));
                lines.Add(new Line2(a3, a1));
                #endregion 7a)
            }

            //das zweite Tetraeder...
            if (mat == null)
            {
                // Degenerate base n1,n2,n3: the tetra is built on n1,n2,n4 instead, with the same
                // side rule. rotvertice records the quad n1..n4 in the same turning direction as
                // that base, and the quad is later added as the face closing the cut. If n1,n2,n4
                // is degenerate too, the result is Retry.
                int[] rotvertice = null;
                a = mesh.coords[node2].coord - mesh.coords[node1].coord;
                b = mesh.coords[node4].coord - mesh.coords[node1].coord;
                ab = Vector3.CrossProduct(a, b);

                if (ab.Length > 1e-10)
                {
                    double rlen = ab.Normalize();

                    Plane tempNeuePlat = new Plane(ab, mesh.coords[node1].coord);

                    if (tempNeuePlat.GetDistance(mesh.coords[outherIndex].coord) < -0.0000000001)
                    {
                        tetra = new MacroTetraeder(meshEle.SuperEleRef, node1, node2, node4, outherIndex, false);
                        rotvertice = new int[] { node1, node2, node3, node4 };
                    }
                    else
                    {
                        tetra = new MacroTetraeder(meshEle.SuperEleRef, node1, node4, node2, outherIndex, false);
                        rotvertice = new int[] { node1, node4, node3, node2 };
                    }

                    tetraList.Add(tetra);
                }
                if (rotvertice == null)
                {
                    return CutUpResult.Retry;
                }
                //Entferne den Knoten aus den Flächen
                if (RemoveNodeFromFaces(faceList, outherIndex, mesh, graph.CheckEdges) != CutUpResult.Done)
                {
                    // Any result other than Done, Failed included, becomes Retry here, so
                    // CutUpPart moves on to another node.
                    return CutUpResult.Retry;
                }
                //wieviel Flächen sind übrig geblieben???
                if (faceList.Count < 3)
                {
                    // Fewer than three faces left means the region is used up, and the cut is
                    // accepted without a closing check.
                    return CutUpResult.Done;
                }

                //Erstelle den Ebenenrest aus der bestehenden Teilungsebene!!!
                MacroSolidSurface meineFlaeche = new MacroSolidSurface(rotvertice);
                // The quad replaces the faces that met at the cut node before the closing check
                // runs.
                faceList.Add(meineFlaeche);

                if (A.FaceGraph.FailsToClose(mesh, faceList, graph.CheckEdges))
                {
                    return CutUpResult.Retry;
                }
            }

            //das weitere Tetraeder!!!
            else
            {
                // Non-degenerate base: n4 is projected, and a 2D segment is drawn from it to each
                // of n1, n2, n3 in turn. The first segment that crosses a base edge strictly
                // inside both segments (parameters between 0.0001 and 0.9999) marks that neighbour
                // as position, and the other two become rt1 and rt2. Example: if n4→n1 crosses
                // edge n2–n3, position is 0 and the second tetra is n4, n2, n3 plus the cut node.
                // With no crossing, position stays -1 and rt1, rt2 are n1, n2.
                int outIndex = graph.Nodes[node.Neighbours[3]].MeshIndex;
                Vector2 p1 = mat.MultPointUV(mesh.coords[outIndex].coord);
                int position = -1;
                for (int i = 0; i < 3 && position < 0; i++)
                {
                    int inIndex = graph.Nodes[node.Neighbours[i]].MeshIndex;
                    Line2 l = new Line2(p1, mat.MultPointUV(mesh.coords[inIndex].coord));
                    foreach (Line2 l2 in lines)
                    {
                        IntersectionResult res = l.Intersection(l2);
                        if (res.IsIntersecting)
                        {
                            if (res.LambdaA > 0.0001)
                            {
                                if (res.LambdaA < 0.9999)
                                {
                                    if (res.LambdaB > 0.0001 && res.LambdaB < 0.9999)
                                    {
                                        position = i;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }

                int rt1 = -1;
                int rt2 = -1;
                for (int i = 0; i < 3; i++)
                {
                    if (i != position)
                    {
                        if (rt1 < 0)
                        {
                            rt1 = graph.Nodes[node.Neighbours[i]].MeshIndex;
                        }
                        else if (rt2 < 0)
                        {
                            rt2 = graph.Nodes[node.Neighbours[i]].MeshIndex;
                        }
                    }
                }

                a = mesh.coords[rt1].coord - mesh.coords[outIndex].coord;
                b = mesh.coords[rt2].coord - mesh.coords[outIndex].coord;
                ab = Vector3.CrossProduct(a, b);

                // The second tetra uses the same side rule, with n4 as the base origin. If n4,
                // rt1, rt2 are collinear, no second tetra is made.
                if (ab.Length > 1e-10)
                {
                    double rlen = ab.Normalize();

                    Plane tempNeuePlat = new Plane(ab, mesh.coords[outIndex].coord);
                    if (tempNeuePlat.GetDistance(mesh.coords[outherIndex].coord) < -0.0000000001)
                    {
                        tetra2 = new MacroTetraeder(meshEle.SuperEleRef, outIndex, rt1, rt2, outherIndex, false);
                    }
                    else
                    {
                        tetra2 = new MacroTetraeder(meshEle.SuperEleRef, outIndex, rt2, rt1, outherIndex, false);
                    }
                    tetraList.Add(tetra2);
                }

                //Entferne den Knoten aus den Flächen
                if (RemoveNodeFromFaces(faceList, outherIndex, mesh, graph.CheckEdges) != CutUpResult.Done)
                {
                    return CutUpResult.Retry;
                }

                //wieviel Flächen sind übrig geblieben???
                if (faceList.Count < 3)
                {
                    return CutUpResult.Done;
                }
                // ab was normalized only when the second tetra was built, so this test holds
                // exactly then. Each closing face repeats a tetra's first three nodes in reverse,
                // so it faces the opposite way from that tetra's base.
                if (ab.Length > 1e-10)
                {
                    MacroSolidSurface fa1 = new MacroSolidSurface(new int[] { tetra.nodes[2], tetra.nodes[1], tetra.nodes[0] });
                    MacroSolidSurface fa2 = new MacroSolidSurface(new int[] { tetra2.nodes[2], tetra2.nodes[1], tetra2.nodes[0] });

                    //Erstelle den Ebenenrest aus der bestehenden Teilungsebene!!!
                    faceList.Add(fa1);
                    faceList.Add(fa2);
                }
            }

            // A true result from A.FaceGraph.FailsToClose turns the cut into Retry so another node is tried.
            if (A.FaceGraph.FailsToClose(mesh, faceList, graph.CheckEdges))
            {
                return CutUpResult.Retry;
            }
            else
            {
                return CutUpResult.Done;
            }
        }
        /// <summary>
        /// Cuts the node off as a single tetrahedron over its three neighbours, removes the node
        /// from the faces and closes the hole with the reversed base triangle.
        /// </summary>
        private static CutUpResult CutOffNodeWithThreeNeighbours(MacroMesh mesh, MeshSuperElement meshEle, List<MacroSolidSurface> faceList, List<MacroBaseEle> tetraList, A.FaceGraph graph, A.FaceGraph.GraphNode node)
        {
            int _1index = graph.Nodes[node.Neighbours[0]].MeshIndex;
            int _2index = graph.Nodes[node.Neighbours[1]].MeshIndex;
            int _3index = graph.Nodes[node.Neighbours[2]].MeshIndex;
            int outherIndex = node.MeshIndex;
            Plane testEbene = new Plane(mesh.coords[_1index].coord, mesh.coords[_2index].coord, mesh.coords[_3index].coord);

            // When the cut node lies more than 1e-10 above the plane through the neighbours, the
            // second and third neighbours swap, which reverses the base winding.
            if (testEbene.GetDistance(mesh.coords[outherIndex].coord) > 0.0000000001)
            {
                _1index = graph.Nodes[node.Neighbours[0]].MeshIndex;
                _2index = graph.Nodes[node.Neighbours[2]].MeshIndex;
                _3index = graph.Nodes[node.Neighbours[1]].MeshIndex;
            }

            MacroTetraeder tetra = new MacroTetraeder(meshEle.SuperEleRef, _1index, _2index, _3index, outherIndex, false);

            // The tetra is listed before the face checks; on Retry CutUpPart discards this list
            // together with the face copy.
            tetraList.Add(tetra);
            if (RemoveNodeFromFaces(faceList, outherIndex, mesh, graph.CheckEdges) != CutUpResult.Done)
            {
                return CutUpResult.Retry;
            }

            //wieviel Flächen sind übrig geblieben???
            if (faceList.Count < 3)
            {
                return CutUpResult.Done;
            }

            //Erstelle die Fläche
            MacroSolidSurface toAdd = new MacroSolidSurface(new int[] { tetra.nodes[2], tetra.nodes[1], tetra.nodes[0] });

            //Fügen Sie die bestehenden Flächen hinzu...
            faceList.Add(toAdd);

            if (A.FaceGraph.FailsToClose(mesh, faceList, graph.CheckEdges))
            {
                return CutUpResult.Retry;
            }
            else
            {
                return CutUpResult.Done;
            }
        }
        /// <summary>
        /// Runs at most 100 CutUpStep rounds on a new list holding the given faces and succeeds
        /// once a round leaves fewer than three faces. Tetras made so far go into cutUpList on
        /// every exit. On a failed step, or when the 100 rounds run out, faceListRest is set to a
        /// new list and false is returned.
        /// </summary>
        protected bool CutUpBaseTetraeder2(MeshSuperElement meshEle, MacroSolidSurface[] faces, ref List<MacroSolidSurface> faceListRest, List<MacroBaseEle> cutUpList)
        {
            MacroMesh mesh = parent.ParentDetail.DataMacroMesh;

            List<MacroSolidSurface> faceList = new List<MacroSolidSurface>();
            foreach (MacroSolidSurface face in faces)
            {
                faceList.Add(face);
            }

            List<MacroBaseEle> cUp = new List<MacroBaseEle>();
            for (int k = 0; k < 100; k++)
            {
                if (!CutUpStep(mesh, meshEle, ref faceList, cUp))
                {
                    cutUpList.AddRange(cUp);
                    faceListRest = new List<MacroSolidSurface>();
                    return false;
                }
                else
                {
                    if (faceList.Count < 3)
                    {
                        cutUpList.AddRange(cUp);
                        return true;
                    }
                }
            }

            //Keine Lösung gefunden...
            cutUpList.AddRange(cUp);
            faceListRest = new List<MacroSolidSurface>();
            return false;
        }
        /// <summary>
        /// Wraps the faces into one MacroSolid of the same super element, copying each index list
        /// into a fresh array. InitiateFaceList, AddFace and TransferListToArray are called in that
        /// order.
        /// </summary>
        private static void AddMacroSolid(MeshSuperElement meshEle, List<MacroSolidSurface> faceList, List<MacroBaseEle> cutUpList)
        {
            MacroSolid solid = new MacroSolid(meshEle.SuperEleRef);
            solid.InitiateFaceList();

            foreach (MacroSolidSurface _naFace in faceList)
            {
                int[] indices = new int[_naFace.indexList.Length];
                for (int i = 0; i < _naFace.indexList.Length; i++)
                {
                    indices[i] = _naFace.indexList[i];
                }
                solid.AddFace(indices);
            }
            solid.TransferListToArray();
            cutUpList.Add(solid);
        }
        /// <summary>
        /// Tries the node cut-off first and returns if it succeeds. Otherwise it builds a graph
        /// without edge checks from faceListRest, drops degenerate faces before linking so
        /// neighbours come only from the faces kept, and fans each graph face into triangles that
        /// take an apex from FindFourthNode. Tetras made for one face join tetraList only after
        /// that face is done, so checks see the tetras of earlier faces but not the face's own.
        /// </summary>
        protected void CutUpBaseTetraeder(MeshSuperElement meshEle, MacroSolidSurface[] _faces, List<MacroBaseEle> cutUpList)
        {
            List<MacroSolidSurface> faceListRest = null;
            if (CutUpBaseTetraeder2(meshEle, _faces, ref faceListRest, cutUpList))
            {
                return;
            }

            MacroMesh mesh = parent.ParentDetail.DataMacroMesh;
            A.FaceGraph graph = new A.FaceGraph(mesh, false);
            foreach (MacroSolidSurface fa in faceListRest)
            {
                graph.AddFace(fa);
            }
            graph.DropDegenerateFaces();
            graph.LinkNodes();

            List<MacroBaseEle> tetraList = new List<MacroBaseEle>();

            A.FaceGraph.GraphNode[] p = new A.FaceGraph.GraphNode[5];
            foreach (A.FaceGraph.GraphFace face in graph.Faces)
            {
                int i1 = 0;
                int i2 = 1;
                int i3 = 2;
                // The first triangle takes i3 modulo the face length, so a two-node face reuses
                // its first node instead of indexing past the end.
                p[1] = graph.Nodes[face.NodePositions[i1]];
                p[2] = graph.Nodes[face.NodePositions[i2]];
                p[3] = graph.Nodes[face.NodePositions[i3 % face.NodePositions.Length]];
                p[4] = null;

                List<MacroBaseEle> newTetras = new List<MacroBaseEle>();

                // plane is the plane of the face's first triangle, and planeFaces are the faces of
                // existing tetras lying in it; both stay fixed for the whole face.
                Plane plane = new Plane(mesh.coords[p[1].MeshIndex].coord, mesh.coords[p[2].MeshIndex].coord, mesh.coords[p[3].MeshIndex].coord);
                List<MacroSolidSurface> planeFaces = GetFacesOnPlane(plane, mesh, tetraList);

                // j is changed inside the loop to restart or stretch the fan. Each pass tests
                // triangle (i1, i2, i3), with the indices of the second and third nodes wrapped by
                // modulo.
                for (int j = face.NodePositions.Length; i3 < j; i3++)
                {
                    p[4] = null;
                    p[1] = graph.Nodes[face.NodePositions[i1]];
                    p[2] = graph.Nodes[face.NodePositions[i2 % face.NodePositions.Length]];
                    p[3] = graph.Nodes[face.NodePositions[i3 % face.NodePositions.Length]];

                    //FALL 1, 2 unsichtbare Flächen vorhanden
                    if (IsNodeOnFaces(planeFaces, mesh, p[1]) && IsNodeOnFaces(planeFaces, mesh, p[2]) && (IsEdgeOnPlaneOfTetra(plane, p[3].MeshIndex, p[1].MeshIndex, mesh, tetraList) || !IsTriangleNotOnFaces(planeFaces, mesh, p)))
                    {
                        // Case 1: the first two corners already lie on faces in this plane, and
                        // the triangle is already taken (edge p3–p1 is on a tetra face rim in the
                        // plane, or all three corners sit on one plane face). The fan restarts at
                        // i2, and j grows to length + 1, which allows one extra wrapped triangle.
                        // Example: from i1=0, i2=1, i3=2 the next pass, after i2++ and i3++, tests
                        // (1, 2, 3).
                        i1 = i2;
                        i3 = i2 + 1;
                        j = face.NodePositions.Length + 1;
                    }
                    //fall 2, eine unsichtbare Fläche vorhanden
                    else if (IsEdgeOnPlaneOfTetra(plane, p[1].MeshIndex, p[2].MeshIndex, mesh, tetraList) || IsEdgeOnPlaneOfTetra(plane, p[2].MeshIndex, p[3].MeshIndex, mesh, tetraList) || IsEdgeOnPlaneOfTetra(plane, p[3].MeshIndex, p[1].MeshIndex, mesh, tetraList))
                    {
                        // Case 2: a side of the triangle is already a face rim of an existing
                        // tetra in this plane. The search goes to the first later position i whose
                        // next node is not on the plane faces, and j = i + 3 leaves room for
                        // exactly one more triangle, (i, i+1, i+2). If no such node exists, the
                        // indices are left as they are.
                        for (int i = i1 + 1; i < face.NodePositions.Length; i++)
                        {
                            A.FaceGraph.GraphNode pm = graph.Nodes[face.NodePositions[(i + 1) % face.NodePositions.Length]];
                            if (!IsNodeOnFaces(planeFaces, mesh, pm))
                            {
                                i1 = i;
                                i2 = i;
                                i3 = i + 1;
                                j = i1 + 3;
                                break;
                            }
                        }
                    }
                    //fall 3
                    else if (!IsTriangleNotOnFaces(planeFaces, mesh, p))
                    {
                        // Case 3: all three corners lie on one existing plane face; the restart is
                        // the same as in case 2.
                        for (int i = i1 + 1; i < face.NodePositions.Length; i++)
                        {
                            A.FaceGraph.GraphNode _3Face = graph.Nodes[face.NodePositions[(i + 1) % face.NodePositions.Length]];
                            if (!IsNodeOnFaces(planeFaces, mesh, _3Face))
                            {
                                i1 = i;
                                i2 = i;
                                i3 = i + 1;
                                j = i1 + 3;
                                break;
                            }
                        }
                    }
                    else
                    {
                        // Otherwise a fourth node is searched; when none is found (p[4] stays
                        // null), the triangle gets no tetra.
                        FindFourthNode(plane, graph, p, mesh, tetraList);
                        if (p[4] != null)
                        {
                            MacroTetraeder tetra = new MacroTetraeder(meshEle.SuperEleRef, p[1].MeshIndex, p[2].MeshIndex, p[3].MeshIndex, p[4].MeshIndex, true);
                            newTetras.Add(tetra);
                        }
                    }
                    i2++;
                }
                tetraList.AddRange(newTetras);
            }
            cutUpList.AddRange(tetraList);
        }
        /// <summary>
        /// Picks the first neighbour of p[1], p[2] or p[3] that lies more than 1e-5 off their plane
        /// and forms no existing tetra edge with any of them. Unlike the instance overload, it has
        /// no triangle test and no whole-graph fallback.
        /// </summary>
        private static void FindFourthNode(A.FaceGraph graph, A.FaceGraph.GraphNode[] p, MacroMesh mesh, List<MacroBaseEle> tetraList)
        {
            if (p[4] == null)
            {
                Plane toSearchPlane = new Plane(mesh.coords[p[1].MeshIndex].coord, mesh.coords[p[2].MeshIndex].coord, mesh.coords[p[3].MeshIndex].coord);
                for (int i = 1; i <= 3; i++)
                {
                    foreach (int l in p[i].Neighbours)
                    {
                        int node = graph.Nodes[l].MeshIndex;
                        if (Math.Abs(toSearchPlane.GetDistance(mesh.coords[node].coord)) > 0.00001)
                            if (!IsEdgeOfTetra(p[1].MeshIndex, node, mesh, tetraList))
                                if (!IsEdgeOfTetra(p[2].MeshIndex, node, mesh, tetraList))
                                    if (!IsEdgeOfTetra(p[3].MeshIndex, node, mesh, tetraList))
                                    {
                                        p[4] = graph.Nodes[l];
                                        return;
                                    }
                    }
                }
            }
        }
        /// <summary>
        /// Two passes: first the neighbours of the three corners, skipping the corners themselves,
        /// then every graph node. A candidate must lie more than 1e-5 off plane, must form no tetra
        /// edge with any corner, and must not form, with any side of the base, a triangle already
        /// in a tetra. The first candidate that passes goes into p[4]; if none does, p[4] stays
        /// null.
        /// </summary>
        private void FindFourthNode(Plane plane, A.FaceGraph graph, A.FaceGraph.GraphNode[] p, MacroMesh mesh, List<MacroBaseEle> tetraList)
        {
            if (p[4] == null)
            {
                //try first to take a innernode if not possible - take an edgenode...
                for (int i = 1; i <= 3; i++)
                {
                    foreach (int l in p[i].Neighbours)
                    {
                        if (l != p[1].Position && l != p[2].Position && l != p[3].Position)
                        {
                            int node = graph.Nodes[l].MeshIndex;
                            if (Math.Abs(plane.GetDistance(mesh.coords[node].coord)) > 0.00001)
                                if (!IsEdgeOfTetra(p[1].MeshIndex, node, mesh, tetraList))
                                    if (!IsEdgeOfTetra(p[2].MeshIndex, node, mesh, tetraList))
                                        if (!IsEdgeOfTetra(p[3].MeshIndex, node, mesh, tetraList))
                                        {
                                            A.FaceGraph.GraphNode onode = graph.Nodes[l];
                                            if (!IsTriangleInTetra(p[1], p[2], onode, mesh, tetraList))
                                                if (!IsTriangleInTetra(p[2], p[3], onode, mesh, tetraList))
                                                    if (!IsTriangleInTetra(p[3], p[1], onode, mesh, tetraList))
                                                    {
                                                        p[4] = graph.Nodes[l];
                                                        return;
                                                    }
                                        }
                        }
                    }
                }
                // Fallback over all graph nodes, which compares nodes by MeshIndex instead of
                // graph position.
                foreach (A.FaceGraph.GraphNode node in graph.Nodes)
                {
                    if (p[1].MeshIndex != node.MeshIndex && p[2].MeshIndex != node.MeshIndex && p[3].MeshIndex != node.MeshIndex)
                    {
                        //teste, ob der Punkt im Wertebereich liegt???
                        int outherIndex = node.MeshIndex;
                        if (Math.Abs(plane.GetDistance(mesh.coords[outherIndex].coord)) > 0.00001)
                        {
                            if (!IsEdgeOfTetra(p[1].MeshIndex, outherIndex, mesh, tetraList))
                            {
                                if (!IsEdgeOfTetra(p[2].MeshIndex, outherIndex, mesh, tetraList))
                                {
                                    if (!IsEdgeOfTetra(p[3].MeshIndex, outherIndex, mesh, tetraList))
                                    {
                                        if (!IsTriangleInTetra(p[1], p[2], node, mesh, tetraList))
                                        {
                                            if (!IsTriangleInTetra(p[2], p[3], node, mesh, tetraList))
                                            {
                                                if (!IsTriangleInTetra(p[3], p[1], node, mesh, tetraList))
                                                {
                                                    p[4] = node;
                                                    return;  //wenn erstes gefunden ist, abbruch
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// True when any tetra reports the node pair through CutsPlaneAtFaceRim. The foreach casts
        /// every list entry to MacroTetraeder, so the list must hold tetrahedra only; the same
        /// holds for the other tetra queries below.
        /// </summary>
        private static bool IsEdgeOfTetra(int node1, int node2, MacroMesh mesh, List<MacroBaseEle> tetraList)
        {
            foreach (MacroTetraeder tet in tetraList)
            {
                if (tet.CutsPlaneAtFaceRim(node1, node2, mesh))
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Plane-restricted variant: the same tetra query, with the given plane passed along.
        /// </summary>
        private static bool IsEdgeOnPlaneOfTetra(Plane plane, int node1, int node2, MacroMesh mesh, List<MacroBaseEle> tetraList)
        {
            foreach (MacroTetraeder tet in tetraList)
            {
                if (tet.CutsPlaneAtFaceRim(plane, node1, node2, mesh))
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Keeps each tetra face whose plane coefficients A, B, C, D all match the given plane
        /// within 1e-5. The match is coefficient by coefficient, so a plane given by negated
        /// coefficients does not count as the same.
        /// </summary>
        private List<MacroSolidSurface> GetFacesOnPlane(Plane plane, MacroMesh mesh, List<MacroBaseEle> tetraList)
        {
            List<MacroSolidSurface> faceList = new List<MacroSolidSurface>();
            foreach (MacroBaseEle bas in tetraList)
            {
                MacroSolidSurface[] tetraFaces = ((MacroTetraeder)bas).GetFaces();
                foreach (MacroSolidSurface face in tetraFaces)
                {
                    Plane m1 = face.GetPlane(mesh);
                    if (Math.Abs(m1.A - plane.A) <= 0.00001)
                    {
                        if (Math.Abs(m1.B - plane.B) <= 0.00001)
                        {
                            if (Math.Abs(m1.C - plane.C) <= 0.00001)
                            {
                                if (Math.Abs(m1.D - plane.D) <= 0.00001)
                                {
                                    faceList.Add(face);
                                }
                            }
                        }
                    }
                }
            }
            return faceList;
        }
        /// <summary>
        /// Same coefficient test as GetFacesOnPlane; it returns false at the first of A, B, C, D
        /// that differs by more than 1e-5.
        /// </summary>
        internal static bool IsSamePlane(Plane plane1, Plane plane2)
        {
            if (Math.Abs(plane2.A - plane1.A) > 0.00001)
                return false;
            if (Math.Abs(plane2.B - plane1.B) > 0.00001)
                return false;
            if (Math.Abs(plane2.C - plane1.C) > 0.00001)
                return false;
            if (Math.Abs(plane2.D - plane1.D) > 0.00001)
                return false;
            return true;
        }
        /// <summary>
        /// True unless some face contains all three corners p[1], p[2], p[3]; an empty face list
        /// gives true.
        /// </summary>
        private bool IsTriangleNotOnFaces(List<MacroSolidSurface> faces, MacroMesh mesh, A.FaceGraph.GraphNode[] p)
        {
            foreach (MacroSolidSurface _Face in faces)
            {
                bool l1 = FaceContainsNode(mesh, _Face, p[1]);
                bool l2 = FaceContainsNode(mesh, _Face, p[2]);
                bool l3 = FaceContainsNode(mesh, _Face, p[3]);
                if (l1 && l2 && l3)
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// True when any tetra's CutsPlaneAtFaceRim accepts the triangle given by the three node
        /// coordinates.
        /// </summary>
        private bool IsTriangleInTetra(A.FaceGraph.GraphNode node1, A.FaceGraph.GraphNode node2, A.FaceGraph.GraphNode node3, MacroMesh mesh, List<MacroBaseEle> tetraList)
        {
            foreach (MacroTetraeder tet in tetraList)
            {

                if (tet.CutsPlaneAtFaceRim(mesh.coords[node1.MeshIndex].coord, mesh.coords[node2.MeshIndex].coord, mesh.coords[node3.MeshIndex].coord, mesh))
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Walks the faces from each tetra's GetFaces and returns false as soon as one contains all
        /// three nodes; otherwise, and for an empty list, it returns true.
        /// </summary>
        private bool IsTriangleNotTetraFace(A.FaceGraph.GraphNode node1, A.FaceGraph.GraphNode node2, A.FaceGraph.GraphNode node3, MacroMesh mesh, List<MacroBaseEle> tetraList)
        {
            foreach (MacroTetraeder tet in tetraList)
            {
                MacroSolidSurface[] tetraFaces = tet.GetFaces();
                foreach (MacroSolidSurface face in tetraFaces)
                {
                    bool l1 = FaceContainsNode(mesh, face, node1);
                    bool l2 = FaceContainsNode(mesh, face, node2);
                    bool l3 = FaceContainsNode(mesh, face, node3);
                    if (l1 && l2 && l3)
                    {
                        return false;
                    }
                }
            }
            return true;
        }
        private bool IsNodeOnFaces(List<MacroSolidSurface> faces, MacroMesh mesh, A.FaceGraph.GraphNode node)
        {
            foreach (MacroSolidSurface _Face in faces)
            {
                if (FaceContainsNode(mesh, _Face, node))
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Matches through mesh.coords[i].Inds.GlobalIndex rather than the raw face index i, so a
        /// face node counts when its coordinate's global index equals node.MeshIndex.
        /// </summary>
        private bool FaceContainsNode(MacroMesh mesh, MacroSolidSurface face, A.FaceGraph.GraphNode node)
        {
            foreach (int i in face.indexList)
            {
                if (mesh.coords[i].Inds.GlobalIndex == node.MeshIndex)
                    return true;
            }
            return false;
        }
        /// <summary>
        /// Cuts up in tetraeders only
        /// </summary>
        public virtual void CutUpToTetraeder(MeshSuperElement meshEle, List<MacroBaseEle> cutUpList)
        {
        }
        /// <summary>
        /// Cuts up in femelements
        /// </summary>
        public virtual void CutUpToFEM(MeshSuperElement meshEle, List<MacroBaseEle> cutUpList, ref int cntTetraeder, ref int cntPrism8)
        {

        }

        /// <summary>
        /// A node counts as below only when its signed distance is under -0.001; HasNodeAbovePlane
        /// mirrors this with over +0.001, so nodes within that margin count for neither side.
        /// </summary>
        private bool HasNodeBelowPlane(MacroMesh mesh, Plane plane)
        {
            foreach (int i in nodes)
            {
                if (plane.GetDistance(mesh.coords[i].coord) < -0.001)
                {
                    return true;
                }
            }
            return false;
        }

        private bool HasNodeAbovePlane(MacroMesh mesh, Plane plane)
        {
            foreach (int i in nodes)
            {
                if (plane.GetDistance(mesh.coords[i].coord) > 0.001)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Every node must have a distance of at least tol; AreAllNodesBelowPlane instead needs
        /// every distance to be at most -tol. An empty node array makes both true.
        /// </summary>
        private bool AreAllNodesAbovePlane(MacroMesh mesh, Plane plane, double tol)
        {
            foreach (int i in nodes)
            {
                if (plane.GetDistance(mesh.coords[i].coord) < tol)
                {
                    return false;
                }
            }
            return true;
        }
        private bool AreAllNodesBelowPlane(MacroMesh mesh, Plane plane, double tol)
        {
            foreach (int i in nodes)
            {
                if (plane.GetDistance(mesh.coords[i].coord) > -tol)
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Nodes clearly on both sides (beyond ±0.001) mean the element is cut. Otherwise it is
        /// uncut only when all nodes are at least 1e-4 above or all at most -1e-4 below; anything
        /// else, such as a node touching the plane, counts as cut. Example: distances 0.00005, 0.5,
        /// 0.7 have no node below, fail the all-above test because 0.00005 &lt; 1e-4, and so return
        /// true. An empty node list returns false.
        /// </summary>
        internal bool IsCutByPlane(MacroMesh mesh, Plane plane)
        {
            if (HasNodeBelowPlane(mesh, plane))
            {
                if (HasNodeAbovePlane(mesh, plane))
                {
                    return true;
                }
            }
            if (AreAllNodesAbovePlane(mesh, plane, 0.0001))
            {
                return false;
            }
            if (AreAllNodesBelowPlane(mesh, plane, 0.0001))
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// The base element has no clipped surfaces and returns null.
        /// </summary>
        internal virtual List<MacroSolidClippedSurface> GetClippedSurfaces(MacroMesh mesh, Plane plane)
        {
            return null;
        }
        #endregion Mesh-Gen
    }
}
