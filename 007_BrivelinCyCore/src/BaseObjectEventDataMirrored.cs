/*
 * Payload describing a mirror, either about a center and axis or across a plane. PlaneMirrored
 * tells which fields hold data.
 */
namespace Brivelin.CyCore
{
    using Brivelin.CyMath;

    public class BaseObjectEventDataMirrored
    {
        public Vector3 Center;
        public Vector3 Axis;
        public Plane Plane;
        public bool PlaneMirrored;

        public BaseObjectEventDataMirrored(Vector3 center, Vector3 axis)
        {
            this.Center = center;
            this.Axis = axis;
            this.Plane = null;
            this.PlaneMirrored = false;
        }

        public BaseObjectEventDataMirrored(Plane plane)
        {
            // In plane mode Center and Axis stay null, and in axis mode Plane does, so check
            // PlaneMirrored before reading them.
            this.Center = null;
            this.Axis = null;
            this.Plane = plane;
            this.PlaneMirrored = true;
        }
    }
}
