using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

using Brivelin.PlugIns.PsiTherm3D.Elements3D;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// A finite macro element (tetrahedron or eight-node prism): its edges, its faces that lie on
    /// the super element's boundary (boundaryFaceInds, face indices of GetFaces) with one flag
    /// each (MacroSolidSurface.FLAG_BOUNDARY_OUTSIDE, FLAG_BOUNDARY_SUPER), its line in the
    /// solver's element file, refinement and the cut with a section plane.
    /// </summary>
    [Serializable()]
    public abstract class MacroFemEle : MacroBaseEle
    {
        protected int[] boundaryFaceInds;
        protected byte[] boundaryFaceFlags;

        public MacroFemEle(ISuperElement3D parent)
            : base(parent)
        {
        }

        protected MacroFemEle(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public int[] BoundaryFaceInds
        {
            get { return boundaryFaceInds; }
            set { boundaryFaceInds = value; }
        }

        public byte[] BoundaryFaceFlags
        {
            get { return boundaryFaceFlags; }
            set { boundaryFaceFlags = value; }
        }

        public abstract MacroSolidEdge[] GetEdges();

        public abstract List<MacroFemEle> Refine(int edgeN1, int edgeN2, List<int> nodeList);

        public virtual void SetBoundaryFaceFlags()
        {
        }

        /// <summary>
        /// The line of this element in the solver's element file.
        /// </summary>
        public abstract string GetFileStringTyp1(long iEle, long iMaterial);

        /// <summary>
        /// The flag of face iFace (index of GetFaces), 0 where the face is no boundary face.
        /// </summary>
        public byte GetFaceFlag(int iFace)
        {
            if (boundaryFaceInds == null || boundaryFaceFlags == null)
                return 0;
            for (int i = 0; i < boundaryFaceInds.Length; i++)
            {
                if (boundaryFaceInds[i] == iFace)
                    return boundaryFaceFlags[i];
            }
            return 0;
        }

        /// <summary>
        /// An element is degenerated when two of its nodes are one node or lie on the same place.
        /// </summary>
        public bool IsDegenerated(MacroMesh mesh)
        {
            for (int i = 0; i < nodes.Length; i++)
            {
                for (int j = i + 1; j < nodes.Length; j++)
                {
                    if (nodes[i] == nodes[j] ||
                        MeshGenerator3D.isSameCoord(mesh.coords[nodes[i]].coord, mesh.coords[nodes[j]].coord))
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// An element is valid when it is not degenerated and has a volume.
        /// </summary>
        public bool Validate()
        {
            MacroMesh mesh = parent.ParentDetail.DataMacroMesh;
            return !IsDegenerated(mesh) && Math.Abs(CalcVolume(mesh)) > MeshGenerator3D.MESH3D_EPS;
        }

        /// <summary>
        /// True when a node of the element lies on the positive side of the plane.
        /// </summary>
        internal bool IsOnPositiveSide(MacroMesh mesh, Plane plane)
        {
            foreach (int n in nodes)
            {
                if (plane.GetDistance(mesh.coords[n].coord) > 0)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// The surfaces left of the element where the plane cuts it; null where it lies wholly
        /// on the plane's negative side.
        /// </summary>
        internal abstract List<MacroSolidClippedSurface> BeClipped(MacroMesh mesh, Plane plane);
    }
}
