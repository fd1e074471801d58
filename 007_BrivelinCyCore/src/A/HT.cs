namespace A
{
    using Brivelin.CyMath;
    using Brivelin.CyMath.Geo3D;

    /// <summary>
    /// Builds the lines of a guide cursor's cross in its unit square, carried into place by a matrix:
    /// L and M the whole arms along x and y, P and T their positive halves.
    /// </summary>
    internal class HT
    {
        internal Line3[] L(Matrix34 m)
        {
            return Lines(m, -1.0, 0.0, 1.0, 0.0);
        }

        internal Line3[] M(Matrix34 m)
        {
            return Lines(m, 0.0, -1.0, 0.0, 1.0);
        }

        internal Line3[] P(Matrix34 m)
        {
            return Lines(m, 0.0, 0.0, 1.0, 0.0);
        }

        internal Line3[] T(Matrix34 m)
        {
            return Lines(m, 0.0, 0.0, 0.0, 1.0);
        }

        private static Line3[] Lines(Matrix34 m, double x1, double y1, double x2, double y2)
        {
            return new Line3[] { new Line3(m.MultPoint(x1, y1, 0.0), m.MultPoint(x2, y2, 0.0)) };
        }
    }
}
