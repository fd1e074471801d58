using GarmeZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Lib3D;

namespace A
{
    /// <summary>
    /// Cross section (Size: width, height) of a beam that runs along a roof edge (hip, valley,
    /// valley flashing), and the geometry for it.
    /// </summary>
    internal class EdgeBeamSection
    {
        public Vector2 Size;

        public EdgeBeamSection(Vector2 size)
        {
            Size = new Vector2(size);
        }

        /// <summary>
        /// The axis along the edge (from the edge point to its end) and the planes of the two
        /// surfaces meeting there, their normals upwards: the beam's top is sawn to them.
        /// False if the edge has no two surfaces.
        /// </summary>
        public bool GetAxisAndPlanes(GarmeZoEdge edge, ref RayXYZ axis, ref PlanePN parentPlane, ref PlanePN neighbourPlane)
        {
            if (edge == null || edge.Info == null || edge.Info.ParentSurface == null || edge.Info.NeighbourSurface == null)
            {
                return false;
            }
            axis = new RayXYZ(true, edge, edge.P2, edge);
            if (axis.Dir.Length < 1E-06)
            {
                return false;
            }
            parentPlane = UpwardPlane(edge, edge.Info.ParentSurface);
            neighbourPlane = UpwardPlane(edge, edge.Info.NeighbourSurface);
            return parentPlane != null && neighbourPlane != null;
        }

        private static PlanePN UpwardPlane(Vector3 point, Poly3 surface)
        {
            Plane plane = surface.GetPolygonPlane();
            if (plane == null)
            {
                return null;
            }
            Vector3 normal = Vector3.Normalize(plane.Normal);
            if (normal.z < 0.0)
            {
                normal = normal * -1.0;
            }
            return new PlanePN(new Vector3(point), normal);
        }
    }
}
