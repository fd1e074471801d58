namespace A
{
    using Brivelin.CyMath;
    using Brivelin.CyMath.Geo3D;

    /// <summary>
    /// Builds the lines of a guide cursor's cross in its unit square, carried into place by a matrix:
    /// XArm and YArm the whole arms along x and y, XHalfArm and YHalfArm their positive halves.
    /// </summary>
    internal class CrossLines
    {
        internal Line3[] XArm(Matrix34 m)
        {
            return Lines(m, -1.0, 0.0, 1.0, 0.0);
        }

        internal Line3[] YArm(Matrix34 m)
        {
            return Lines(m, 0.0, -1.0, 0.0, 1.0);
        }

        internal Line3[] XHalfArm(Matrix34 m)
        {
            return Lines(m, 0.0, 0.0, 1.0, 0.0);
        }

        internal Line3[] YHalfArm(Matrix34 m)
        {
            return Lines(m, 0.0, 0.0, 0.0, 1.0);
        }

        private static Line3[] Lines(Matrix34 m, double x1, double y1, double x2, double y2)
        {
            return new Line3[] { new Line3(m.MultPoint(x1, y1, 0.0), m.MultPoint(x2, y2, 0.0)) };
        }
    }
}
