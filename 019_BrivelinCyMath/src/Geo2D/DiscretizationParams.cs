namespace Brivelin.CyMath.Geo2D
{
    /// <summary>
    /// How a circle or ellipse is turned into a polygon: number of segments, the angle range and
    /// the closing. A full turn gives a closed polygon of NumberOfSegments points; a partial
    /// sweep gives an open one that ends exactly at StartAngle + SweepAngle.
    /// </summary>
    public class DiscretizationParams
    {
        public const int DefaultNumberOfSegments = 32;

        private int numberOfSegments = DefaultNumberOfSegments;
        private double startAngle = 0.0;
        private double sweepAngle = Util.TwoPI;
        private bool explicitlyClosePolygon = false;
        private bool setPolygonClosed = true;

        public DiscretizationParams()
        {
        }

        /// <summary>
        /// Full turn; with explicit closing the first point is repeated at the end and the polygon
        /// is left open.
        /// </summary>
        public DiscretizationParams(bool explicitlyClosePolygon)
        {
            this.explicitlyClosePolygon = explicitlyClosePolygon;
            this.setPolygonClosed = !explicitlyClosePolygon;
        }

        public DiscretizationParams(int numberOfSegments)
        {
            this.numberOfSegments = numberOfSegments;
        }

        /// <summary>
        /// A part of the turn: the end point is added, the polygon is open.
        /// </summary>
        public DiscretizationParams(int numberOfSegments, double startAngle, double sweepAngle)
        {
            this.numberOfSegments = numberOfSegments;
            this.startAngle = startAngle;
            this.sweepAngle = sweepAngle;
            this.explicitlyClosePolygon = true;
            this.setPolygonClosed = false;
        }

        public int NumberOfSegments
        {
            get { return numberOfSegments; }
            set { numberOfSegments = value; }
        }

        /// <summary>Start angle in radians.</summary>
        public double StartAngle
        {
            get { return startAngle; }
            set { startAngle = value; }
        }

        /// <summary>Swept angle in radians.</summary>
        public double SweepAngle
        {
            get { return sweepAngle; }
            set { sweepAngle = value; }
        }

        /// <summary>If true, one more point is added at StartAngle + SweepAngle.</summary>
        public bool ExplicitlyClosePolygon
        {
            get { return explicitlyClosePolygon; }
            set { explicitlyClosePolygon = value; }
        }

        /// <summary>The Closed flag of the resulting polygon.</summary>
        public bool SetPolygonClosed
        {
            get { return setPolygonClosed; }
            set { setPolygonClosed = value; }
        }
    }
}
