using System;

namespace Brivelin.CyMath.Geo2D
{
    /// <summary>
    /// An elliptic arc: the part of an Ellipse2 from StartAngle over SweepAngle (parameter
    /// angles in the ellipse's own frame, radians; a positive sweep runs counter-clockwise).
    /// </summary>
    [Serializable]
    public class Arc2
    {
        private Ellipse2 ellipse;
        private double startAngle;
        private double sweepAngle;

        /// <summary>
        /// Circular arc about the origin.
        /// </summary>
        public Arc2(double radius, double startAngle, double sweepAngle)
            : this(radius, radius, 0.0, startAngle, sweepAngle)
        {
        }

        /// <summary>
        /// Arc of the ellipse about the origin whose x radius is turned by angle.
        /// </summary>
        public Arc2(double radiusX, double radiusY, double angle, double startAngle, double sweepAngle)
        {
            this.ellipse = new Ellipse2(new Vector2(0.0, 0.0), radiusX, radiusY, angle);
            this.startAngle = startAngle;
            this.sweepAngle = sweepAngle;
        }

        /// <summary>
        /// Arc from start to end, counter-clockwise; the angles are taken from the points, which
        /// are expected to lie on the ellipse.
        /// </summary>
        public Arc2(Vector2 center, double radiusX, double radiusY, Vector2 start, Vector2 end, double angle)
        {
            this.ellipse = new Ellipse2(new Vector2(center), radiusX, radiusY, angle);
            this.startAngle = ParameterOf(start);
            double endAngle = ParameterOf(end);
            this.sweepAngle = endAngle - this.startAngle;
            if (this.sweepAngle <= 0.0)
                this.sweepAngle += Util.TwoPI;
        }

        /// <summary>
        /// The centre of the arc's ellipse (the point itself: moving it moves the arc).
        /// </summary>
        public Vector2 Center
        {
            get { return ellipse.Center; }
        }

        public double StartAngle
        {
            get { return startAngle; }
            set { startAngle = value; }
        }

        public double SweepAngle
        {
            get { return sweepAngle; }
        }

        public Vector2 StartPoint
        {
            get { return ellipse.CalculatedPoint(startAngle); }
        }

        public Vector2 EndPoint
        {
            get { return ellipse.CalculatedPoint(startAngle + sweepAngle); }
        }

        /// <summary>
        /// As Discretize(closePolygon, n) with the ellipse's default segment count.
        /// </summary>
        public Poly2 Discretize(bool closePolygon)
        {
            return Discretize(closePolygon, Ellipse2.DefaultDiscretizationSegments);
        }

        /// <summary>
        /// Points from the start to the end point (numberOfSegments + 1 of them); closePolygon
        /// sets the Closed flag, which joins the end back to the start.
        /// </summary>
        public Poly2 Discretize(bool closePolygon, int numberOfSegments)
        {
            Poly2 poly = ellipse.Discretize(numberOfSegments, startAngle, sweepAngle);
            poly.Closed = closePolygon;
            return poly;
        }

        private double ParameterOf(Vector2 p)
        {
            Vector2 local = p - ellipse.Center;
            local.Rotate(-ellipse.Angle);
            return Math.Atan2(local.y / ellipse.RadiusY, local.x / ellipse.RadiusX);
        }
    }
}
