/*
 * Represents a solid cell of the macro mesh as a set of faces, each of which lists indices into
 * the coordinates of the parent detail's MacroMesh. The faces are built in order:
 * InitiateFaceList, then AddFace for each face, then TransferListToArray, which moves them into
 * the array that every other method reads. SetBoundaryFaceInfos matches the mesh's boundary faces
 * against super-element polygons and sets bit 1 in the face type. IsOnBoundary,
 * GetBoundarySurfaces and GetBoundaryFacePolys read that bit afterwards. Line drawing, short-edge
 * removal, the visual solid and cutting into tetrahedra pass the faces array to base-class
 * helpers.
 */
using System;
using System.Collections.Generic;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;
using Brivelin.MeltaBex.Public;
using Brivelin.CySolid;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    [Serializable()]
    class MacroSolid : MacroBaseEle, ISerializable
    {

        public MacroSolid(ISuperElement3D L) : base(L) { }

        /// <summary>
        /// Deserialization constructor. Any exception while reading "faces" is caught, and faces
        /// then keeps its null initializer.
        /// </summary>
        protected MacroSolid(SerializationInfo L, StreamingContext M)
            : base(L, M) 
        {
            try
            {
                this.faces = (MacroSolidSurface[])L.GetValue("faces", typeof(MacroSolidSurface[]));

            }
            catch { }
        }

        internal MacroSolidSurface[] Faces { get { return this.faces; } }
        /// <summary>
        /// Writes the faces array under the same "faces" key that the deserialization constructor
        /// reads.
        /// </summary>
        public override void GetObjectData(
            SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("faces", this.faces);
        }

        /// <summary>
        /// InitiateFaceList must run first. If it has not, tmpfaceList is null, the resulting
        /// exception is caught, and the face is dropped without notice.
        /// </summary>
        public void AddFace(int[] faceIndicesOfSolidface)
        {
            try
            {
                this.tmpfaceList.Add(new MacroSolidSurface(faceIndicesOfSolidface));
            }
            catch { }
        }

        public void InitiateFaceList() { this.tmpfaceList = new Brivelin.PrilaZo.Collections.BaseList<MacroSolidSurface>(); }
        /// <summary>
        /// Copies the collected faces in insertion order, so face i of the array is the i-th
        /// AddFace call.
        /// </summary>
        public void TransferListToArray()
        {
            this.faces = new MacroSolidSurface[this.tmpfaceList.Count];

            for (int i = 0; i < faces.Length; i++)
            {
                this.faces[i] = this.tmpfaceList[i];
            }

            // The temporary list is released here, so AddFace does nothing until InitiateFaceList
            // creates a new list.
            this.tmpfaceList.Clear(); this.tmpfaceList = null;
        }
        Brivelin.PrilaZo.Collections.BaseList<MacroSolidSurface> tmpfaceList = null;

        MacroSolidSurface[] faces = null;

        /// <summary>
        /// creates colored lines for the edges of all faces, not only the boundary edges of the SOLID.
        /// </summary>
        public override void GetColorLines(ISceneNode childVisuObject, Brivelin.MeltaBex.Color4 color)
        {
            // Reaches the mesh through the parent's Parent, cast with as to PsiDetail3DElement. If
            // it is another type, the null result throws when DataMacroMesh is read.
            MacroMesh macroMesh = (((Brivelin.CyAEC.Elements.AECElement)this.parent).Parent as Brivelin.PlugIns.PsiTherm3D.Elements3D.PsiDetail3DElement).DataMacroMesh;

            List<ColoredLine3> createdColLines = new List<ColoredLine3>();
            foreach (MacroSolidSurface macroSolidSurface in this.faces)
            {
                for (int i = 0; i < macroSolidSurface.indexList.Length; i++)
                {
                    // Wraps back to the first index so the closing edge is included. For a face
                    // with four indices, i = 3 gives i2 = 0.
                    int i2 = (i + 1) % macroSolidSurface.indexList.Length;
                    Vector3 c1 = macroMesh.coords[macroSolidSurface.indexList[i]].coord;
                    Vector3 c2 = macroMesh.coords[macroSolidSurface.indexList[i2]].coord;

                    // create colored line if necessary
                    ColoredLine3 foundColLine = null;
                    foreach (ColoredLine3 colLine in createdColLines)
                    {

                        if (MeshGenerator3D.isSameCoord(colLine.Line.p1, c2)) if (MeshGenerator3D.isSameCoord(colLine.Line.p2, c1))
                            {
                                foundColLine = colLine;
                                break;
                            }
                    }

                    if (foundColLine == null)
                    {
                        CreateColoredLine(c1, c2, childVisuObject, color);
                    }

                }
            }
        }

        /// <summary>
        /// The local parameter is not read here.
        /// </summary>
        public override void GetColorLinesOfBoundFaces(bool local, ISceneNode childVisuObject, Brivelin.MeltaBex.Color4 color)
        {

            MacroMesh macroMesh = this.parent.ParentDetail.DataMacroMesh;
            foreach (MacroSolidSurface macroSolidSurface in this.faces)
            {
                // Only faces that the mesh reports as boundary are drawn. Each of their edges is
                // drawn once per face, closing edge included.
                if (macroMesh.IsOnBoundary(macroSolidSurface))
                {
                    for (int i = 0; i < macroSolidSurface.indexList.Length; i++)
                    {
                        int i2 = (i + 1) % macroSolidSurface.indexList.Length;
                        MacroBaseEle.CreateColoredLine(macroMesh.coords[macroSolidSurface.indexList[i]].coord,
                            macroMesh.coords[macroSolidSurface.indexList[i2]].coord, childVisuObject, color);
                    }
                }
            }
        }

        /// <summary>
        /// returns number of boundary faces
        /// </summary>
        public override int SetBoundaryFaceInfos(Poly3ExList superEleFaces)
        {
            int cnt = 0;
            MacroMesh macroMesh = this.parent.ParentDetail.DataMacroMesh;
            // This first pass only checks whether any boundary face exists, so the matching pass
            // below is skipped entirely when none does.
            bool foundBdFace = false;
            foreach (MacroSolidSurface macroFace in this.faces)
            {
                if (macroMesh.IsOnBoundary(macroFace))
                {
                    foundBdFace = true;
                    break;
                }
            }

            if (foundBdFace)
            {
                foreach (MacroSolidSurface macroFace in this.faces)
                {
                    if (macroMesh.IsOnBoundary(macroFace))
                    {
                        // The test point is the midpoint between face vertices 0 and 2, so the
                        // face needs at least three indices. For a triangle this is the midpoint
                        // of edge 0–2; for a quad it lies on a diagonal.
                        Vector3 p = 0.5 * (macroMesh.coords[macroFace.indexList[0]].coord + macroMesh.coords[macroFace.indexList[2]].coord);
                        Poly3 foundPoly = MacroBaseEle.IsPointOnPolyEx(p, superEleFaces, 8.999999999999999e-05);
                        if (foundPoly != null)
                        {
                            // Sets bit 1, which IsOnBoundary, GetBoundarySurfaces and
                            // GetBoundaryFacePolys test. The bit is never cleared here, so a later
                            // call cannot unmark a face.
                            macroFace.type |= 1;
                            MarkBoundaryNodes(macroMesh, macroFace, foundPoly);
                            cnt++;
                        }
                    }
                }
            }
            // Counts only faces that were matched to a super-element polygon, which can be fewer
            // than the faces the mesh reports as boundary.
            return cnt;
        }
        public override void RemoveShortEdges(int typ, MeshSuperElement meshEle)
        { RemoveShortEdgesBase(typ, this.faces, meshEle); }
    
        public override bool IsOnBoundary
        {
            get
            {
                foreach (MacroSolidSurface face in this.faces)
                {
                    // Depends on the flags set by SetBoundaryFaceInfos, so this returns false
                    // until that method has marked at least one face.
                    if (FlagSet.AnyFlagsSet(face.type, (byte)1))
                        return true;
                }
                return false;

            }
        }
        public override MacroSolidSurface[] GetFaces() { return this.faces; }
        public override List<MacroSolidSurface> GetBoundarySurfaces()
        {
            // Any exception, for example from a null faces array, yields an empty list instead.
            try
            {
                List<MacroSolidSurface> boundarySurfaces = new List<MacroSolidSurface>();
                MacroMesh macroMesh = this.parent.ParentDetail.DataMacroMesh;

                foreach (MacroSolidSurface macroSolidSurface in this.faces)
                {
                    if (FlagSet.AnyFlagsSet(macroSolidSurface.type, (byte)1))
                    {
                        boundarySurfaces.Add(macroSolidSurface);

                    }
                }
                return boundarySurfaces;
            }
            catch
            {
                return new List<MacroSolidSurface>();
            }
        }
        public override List<Poly3> GetBoundaryFacePolys()
        {
            // As in GetBoundarySurfaces, any failure here returns an empty list.
            try
            {
                List<Poly3> boundaryPolys = new List<Poly3>();
                MacroMesh macroMesh = this.parent.ParentDetail.DataMacroMesh;

                foreach (MacroSolidSurface macroSolidSurface in this.faces)
                {
                    if (FlagSet.AnyFlagsSet(macroSolidSurface.type, (byte)1))
                    {
                        boundaryPolys.Add(macroMesh.GetPolyFromMacroFace(macroSolidSurface));
                    }
                }

                return boundaryPolys;
            }
            catch
            {
                return new List<Poly3>();
            }
        }
        public override Brivelin.CySolid.Solid GetVisuSolid(ref Vector3 center) 
        { return CreateVisuSolid(this.parent.ParentDetail.DataMacroMesh, this.faces,ref center); }
        public override void CutUpToTetraeder(MeshSuperElement meshEle, List<MacroBaseEle> cutUpList)
        { CutUpBaseTetraeder(meshEle, this.faces, cutUpList); }

        public override void CutUpToFEM(MeshSuperElement meshEle, List<MacroBaseEle> cutUpList, ref int cntTetraeder, ref int cntPrism8)
        {
            // The tetrahedron count is the growth of cutUpList. For example, a list of 5 that
            // grows to 11 adds 6 to cntTetraeder. cntPrism8 is not changed by this method.
            int oldCount = cutUpList.Count;

            CutUpBaseTetraeder(meshEle, this.faces, cutUpList);
            cntTetraeder += cutUpList.Count - oldCount;
        }

    }
}
