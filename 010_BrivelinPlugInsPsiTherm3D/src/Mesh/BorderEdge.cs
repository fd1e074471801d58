using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// An edge of a macro element of one super element that lies on the border of its solid (both
    /// nodes on an edge or corner); the mesh generator sews the neighbouring super elements along
    /// these edges.
    /// </summary>
    internal class BorderEdge
    {
        public int Node1;
        public int Node2;
        public MacroFemEle Element;

        public BorderEdge(int node1, int node2, MacroFemEle element)
        {
            Node1 = node1;
            Node2 = node2;
            Element = element;
        }

        /// <summary>
        /// True when the edge n1-n2 reaches into the box (widened by the mesh generator's box
        /// tolerance).
        /// </summary>
        public static bool Touches(MacroMesh mesh, int n1, int n2, BBox3 box)
        {
            Vector3 a = mesh.coords[n1].coord;
            Vector3 b = mesh.coords[n2].coord;
            double tol = MeshGenerator3D.MESH3D_FACEPOINT_IN_BOX;
            return System.Math.Max(a.x, b.x) >= box.min.x - tol && System.Math.Min(a.x, b.x) <= box.max.x + tol &&
                   System.Math.Max(a.y, b.y) >= box.min.y - tol && System.Math.Min(a.y, b.y) <= box.max.y + tol &&
                   System.Math.Max(a.z, b.z) >= box.min.z - tol && System.Math.Min(a.z, b.z) <= box.max.z + tol;
        }

        public bool Intersects(MacroMesh mesh, BBox3 box)
        {
            return Touches(mesh, Node1, Node2, box);
        }
    }
}
