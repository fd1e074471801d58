using System;
using System.Collections.Generic;

using Brivelin.PrilaZo.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

using DraraLio.Fem3DHeat;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// The macro mesh of a 3D detail: its nodes (the macro elements and their faces refer to them
    /// by index) and, after a calculation, the heat flow of each boundary section.
    /// </summary>
    public class MacroMesh
    {
        /// <summary>Nodes closer than this are one node.</summary>
        public double minEdgeLen;
        public BaseList<MeshNode> coords = new BaseList<MeshNode>();
        public List<BoundaryFlowEntry3D> heatFlows = new List<BoundaryFlowEntry3D>();

        public MacroMesh(double minEdgeLen)
        {
            this.minEdgeLen = minEdgeLen;
        }

        /// <summary>
        /// A face lies on the border of its super element when none of its nodes is an inner node
        /// (type flag 1).
        /// </summary>
        public bool IsBorderSurface(MacroSolidSurface face)
        {
            foreach (int i in face.indexList)
            {
                if ((coords[i].type & 1) != 0)
                    return false;
            }
            return true;
        }

        public bool IsOnBoundary(MacroSolidSurface face)
        {
            return IsBorderSurface(face);
        }

        /// <summary>
        /// The polygon through the face's nodes, in their order.
        /// </summary>
        public Poly3 GetPolyFromMacroFace(MacroSolidSurface face)
        {
            Poly3 poly = new Poly3();
            poly.Closed = true;
            foreach (int i in face.indexList)
                poly.Points.Add(new Vector3(coords[i].coord));
            return poly;
        }
    }
}
