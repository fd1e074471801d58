using System;

namespace Brivelin.CyMath
{
    /// <summary>
    /// A homogeneous point or a plane equation (x, y, z, w).
    /// </summary>
    [Serializable]
    public class Vector4
    {
        public double x, y, z, w;

        public Vector4()
        {
        }

        public Vector4(double x, double y, double z, double w)
        {
            this.x = x;
            this.y = y;
            this.z = z;
            this.w = w;
        }

        public override string ToString()
        {
            return string.Format("({0}, {1}, {2}, {3})", x, y, z, w);
        }
    }
}
