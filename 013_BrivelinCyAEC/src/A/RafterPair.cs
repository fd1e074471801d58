using Brivelin.CyMath;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyAEC.Elements.Roof;

namespace A
{
    /// <summary>
    /// Two facing rafters of opposite roof creases: FirstCrease and SecondCrease their creases, Line the horizontal
    /// line from the first to the second (at height 0), Across the horizontal direction across it
    /// (along the ridge), by which collar beams beside the rafters are shifted.
    /// </summary>
    internal class RafterPair
    {
        public RoofCrease FirstCrease;

        public RoofCrease SecondCrease;

        public RayXYZ Line;

        public Vector3 Across;

        public RafterPair(RoofCrease firstCrease, RayXYZ firstRafter, RoofCrease secondCrease, RayXYZ secondRafter)
        {
            FirstCrease = firstCrease;
            SecondCrease = secondCrease;
            Line = new RayXYZ(true, new Vector3(firstRafter.Org.x, firstRafter.Org.y, 0.0), new Vector3(secondRafter.Org.x, secondRafter.Org.y, 0.0));
            Across = Vector3.Normalize(new Vector3(-Line.Dir.y, Line.Dir.x, 0.0));
        }

        /// <summary>
        /// The end plane of a collar beam at the given crease: its roof plane, the normal pointing
        /// away from the collar (upwards and out). Null without a crease, or if the roof plane
        /// does not reach the collar's height over the line.
        /// </summary>
        public PlanePN EndPlane(RoofCrease crease, double upHeight, double upHeight2)
        {
            if (crease == null)
            {
                return null;
            }
            Matrix34 matrix = crease.GetMatrix();
            if (matrix == null)
            {
                return null;
            }
            Vector3 normal = Vector3.Normalize(matrix.MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0)));
            PlanePN plane = new PlanePN(matrix.Origin, normal);
            RayXYZ line = new RayXYZ(Line);
            line.Org.z = 0.5 * (upHeight + upHeight2);
            if (line.InterSection(plane) == null)
            {
                return null;
            }
            return plane;
        }

        /// <summary>
        /// The plane square to the line at its start (atStart) or end, facing outwards: for a
        /// collar side that has no crease.
        /// </summary>
        public PlanePN EndPlane(bool atStart, double upHeight, double upHeight2)
        {
            Vector3 dir = Vector3.Normalize(Line.Dir);
            double z = 0.5 * (upHeight + upHeight2);
            if (atStart)
            {
                return new PlanePN(new Vector3(Line.Org.x, Line.Org.y, z), dir * -1.0);
            }
            return new PlanePN(new Vector3(Line.End.x, Line.End.y, z), dir);
        }
    }
}
