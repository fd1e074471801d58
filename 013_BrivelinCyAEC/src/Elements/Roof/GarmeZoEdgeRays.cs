using GarmeZo;
using Brivelin.CyMath;
using Brivelin.CyNcStruct.Lib3D;

namespace Brivelin.CyAEC.Elements.Roof
{
    /// <summary>
    /// The edges of roof engine surfaces as rays (from the edge point to its end, Tag: the edge),
    /// as the roof timber reads them.
    /// </summary>
    public static class GarmeZoEdgeRays
    {
        public static RayXYZArray GetEdges(this GarmeZoSurface surface, bool withHoles)
        {
            RayXYZArray rays = new RayXYZArray();
            foreach (Vector3 point in surface.GetEdgeList(withHoles))
            {
                GarmeZoEdge edge = point as GarmeZoEdge;
                if (edge != null && edge.P2 != null)
                {
                    rays.Add(new RayXYZ(true, edge, edge.P2, edge));
                }
            }
            return rays;
        }

        /// <summary>
        /// The crease's reference line: along its section's base line, at the crease's position
        /// in its roof plane.
        /// </summary>
        public static RayXYZ GetRefline(this GarmeZoCreaseBase crease)
        {
            Matrix34 matrix = crease.ComputeMatrix();
            double length = (crease.ParentSection != null && crease.ParentSection.BaseLine != null) ? crease.ParentSection.BaseLine.Length : 1.0;
            return new RayXYZ(false, matrix.Origin, matrix.MultNormalNotNormalize(new Vector3(length, 0.0, 0.0)));
        }

        /// <summary>
        /// The edges of all surfaces of the crease.
        /// </summary>
        public static RayXYZArray GetEdges(this GarmeZoCreaseBase crease, bool withHoles)
        {
            RayXYZArray rays = new RayXYZArray();
            for (int i = 0; i < crease.GetSurfaceCount(); i++)
            {
                rays.AddRange(crease.GetSurface(i).GetEdges(withHoles));
            }
            return rays;
        }
    }
}
