using System;

using Brivelin.PrilaZo;
using Brivelin.CyMath;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// A node of the macro mesh: its place, its type flags and, after the calculation, its
    /// temperature. Type flags: 1 inner node (fully connected in the grid), 2 on a boundary face,
    /// 4 shared with another super element, 8 on a corner, 16 on an edge (border) of a face.
    /// </summary>
    public class MeshNode
    {
        public Vector3 coord;
        public byte type;
        public double temperature;
        /// <summary>The super element that made the node.</summary>
        public object parentObject;
        public IndexNode Inds;

        public MeshNode(double x, double y, double z, byte type)
        {
            coord = new Vector3(x, y, z);
            this.type = type;
        }

        /// <summary>An inner grid node (flag 1): it stays where the grid put it.</summary>
        public bool IsFix
        {
            get { return FlagSet.AnyFlagsSet(type, (byte)1); }
        }

        public bool IsOnPlane
        {
            get { return FlagSet.AnyFlagsSet(type, (byte)2); }
        }

        public bool IsNeigbourToSuperEle
        {
            get { return FlagSet.AnyFlagsSet(type, (byte)4); }
        }

        public bool IsOnCorner
        {
            get { return FlagSet.AnyFlagsSet(type, (byte)8); }
        }

        public bool IsOnEdge
        {
            get { return FlagSet.AnyFlagsSet(type, (byte)16); }
        }
    }
}
