using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

namespace A
{
    /// <summary>
    /// A straight piece of a stair's walking line: a 2D line with a flag telling whether it is
    /// still usable (a fillet can eat a short line up, which clears the flag).
    /// </summary>
    internal class WalkingLineSegment : Line2
    {
        /// <summary>
        /// True while the line is usable; a new line is.
        /// </summary>
        public bool L = true;

        public WalkingLineSegment() : base(0, 0, 0, 0)
        {
        }

        public WalkingLineSegment(Vector2 start, Vector2 end) : base(start, end)
        {
        }

        public WalkingLineSegment(WalkingLineSegment source) : base(source)
        {
            L = source.L;
        }

        /// <summary> Start x. </summary>
        public double OL
        {
            get { return p1.x; }
            set { p1.x = value; }
        }

        /// <summary> Start y. </summary>
        public double NL
        {
            get { return p1.y; }
            set { p1.y = value; }
        }

        /// <summary> End x. </summary>
        public double XL
        {
            get { return p2.x; }
            set { p2.x = value; }
        }

        /// <summary> End y. </summary>
        public double IL
        {
            get { return p2.y; }
            set { p2.y = value; }
        }

        /// <summary>
        /// Length of the line.
        /// </summary>
        public double YL()
        {
            double dx = XL - OL;
            double dy = IL - NL;
            return Math.Sqrt(dx * dx + dy * dy);
        }

        /// <summary>
        /// The direction of the line (end minus start).
        /// </summary>
        public void YL(out double dx, out double dy)
        {
            dx = XL - OL;
            dy = IL - NL;
        }

        /// <summary>
        /// True if the two lines cross inside both of them. Lines that only touch at their ends
        /// (as neighbours on a walking line do) and parallel lines do not count.
        /// </summary>
        public static bool YL(WalkingLineSegment a, WalkingLineSegment b)
        {
            double ax = a.XL - a.OL, ay = a.IL - a.NL;
            double bx = b.XL - b.OL, by = b.IL - b.NL;
            double denom = ax * by - ay * bx;
            if (Math.Abs(denom) < 1e-12)
            {
                return false;
            }
            double cx = b.OL - a.OL, cy = b.NL - a.NL;
            double t = (cx * by - cy * bx) / denom;
            double u = (cx * ay - cy * ax) / denom;
            const double tol = 1e-8;
            return t > tol && t < 1 - tol && u > tol && u < 1 - tol;
        }
    }
}
