/*
 * Payload for a rotation: the center point, the axis through it, and the angle turned about that
 * axis.
 */
namespace Brivelin.CyCore
{
    using Brivelin.CyMath;

    public class BaseObjectEventDataRotated
    {
        public Vector3 Center;
        public Vector3 Axis;
        public double Angle;

        public BaseObjectEventDataRotated(Vector3 center, Vector3 axis, double angle)
        {
            this.Center = center;
            this.Axis = axis;
            this.Angle = angle;
        }
    }
}
