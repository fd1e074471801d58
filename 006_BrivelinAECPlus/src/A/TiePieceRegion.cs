using System;
using Brivelin.CyMath;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.AECPlus.BatiRoof;
namespace A
{
    /// <summary>
    /// One tie piece region: the rafters of both sides lying in one plane across the reference
    /// edges, and the line joining the reference edges there.
    /// </summary>
    class TiePieceRegion
    {
        public SectionUnion Union;
        /// <summary>The line from the first reference edge to the second.</summary>
        public RayXYZ ReferenceLine;
        /// <summary>Rafter axes of the first side.</summary>
        public RayXYZArray FirstRafters = new RayXYZArray();
        /// <summary>Rafter axes of the second side.</summary>
        public RayXYZArray SecondRafters = new RayXYZArray();
        /// <summary>The plane of the group (through its origin, normal along the reference edge).</summary>
        public PlanePN Plane;

        public TiePieceRegion(SectionUnion union, Vector3 origin, Vector3 direction)
        {
            Union = union;
            Plane = new PlanePN(new Vector3(origin), new Vector3(direction));
        }

        /// <summary>
        /// The end plane where the tie piece's top meets a rafter of the given side (the rafter
        /// crossing topZ nearest to the middle of the region), facing away from the region; null
        /// when no rafter reaches that height.
        /// </summary>
        public PlanePN GetRafterEndPlane(RayXYZArray rays, double topZ, double bottomZ, TiePiece tiePiece)
        {
            if (rays == null || ReferenceLine == null) return null;
            Vector3 middle = ReferenceLine.Org + ReferenceLine.Dir * 0.5;
            middle.z = topZ;
            PlanePN level = new PlanePN(new Vector3(0, 0, topZ), new Vector3(0, 0, 1));
            PlanePN result = null;
            double best = double.MaxValue;
            foreach (RayXYZ ray in rays.Rays)
            {
                double low = Math.Min(ray.Org.z, ray.End.z), high = Math.Max(ray.Org.z, ray.End.z);
                if (topZ < low || topZ > high || Math.Abs(ray.Dir.z) < 1e-9) continue;
                Vector3 point = ray.InterSection(level);
                double distance = (point - middle).Length;
                if (distance >= best) continue;
                Vector3 outward = point - middle;
                outward.z = 0;
                if (outward.Length < 1e-9) continue;
                best = distance;
                result = new PlanePN(point, Vector3.Normalize(outward));
                result.Tag = ray.Tag;
            }
            return result;
        }

        /// <summary>
        /// The end plane at the reference edge of the first (start) or second side, at topZ,
        /// facing away from the region.
        /// </summary>
        public PlanePN GetReferenceEdgePlane(bool start, double topZ, double bottomZ, double levelZ)
        {
            if (ReferenceLine == null || ReferenceLine.Dir.Length < 1e-9) return null;
            Vector3 point = new Vector3(start ? ReferenceLine.Org : ReferenceLine.End);
            point.z = topZ;
            Vector3 direction = new Vector3(ReferenceLine.Dir);
            direction.z = 0;
            if (direction.Length < 1e-9) return null;
            direction = Vector3.Normalize(direction);
            return new PlanePN(point, start ? direction * -1.0 : direction);
        }
    }
}
