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
        public bool Active = true;

        public WalkingLineSegment() : base(0, 0, 0, 0)
        {
        }

        public WalkingLineSegment(Vector2 start, Vector2 end) : base(start, end)
        {
        }

        public WalkingLineSegment(WalkingLineSegment source) : base(source)
        {
            Active = source.Active;
        }

        /// <summary> Start x. </summary>
        public double StartX
        {
            get { return p1.x; }
            set { p1.x = value; }
        }

        /// <summary> Start y. </summary>
        public double StartY
        {
            get { return p1.y; }
            set { p1.y = value; }
        }

        /// <summary> End x. </summary>
        public double EndX
        {
            get { return p2.x; }
            set { p2.x = value; }
        }

        /// <summary> End y. </summary>
        public double EndY
        {
            get { return p2.y; }
            set { p2.y = value; }
        }

        /// <summary>
        /// Length of the line.
        /// </summary>
        public double GetLength()
        {
            double dx = EndX - StartX;
            double dy = EndY - StartY;
            return Math.Sqrt(dx * dx + dy * dy);
        }

        /// <summary>
        /// The direction of the line (end minus start).
        /// </summary>
        public void GetDelta(out double dx, out double dy)
        {
            dx = EndX - StartX;
            dy = EndY - StartY;
        }

        /// <summary>
        /// True if the two lines cross inside both of them. Lines that only touch at their ends
        /// (as neighbours on a walking line do) and parallel lines do not count.
        /// </summary>
        public static bool Crosses(WalkingLineSegment a, WalkingLineSegment b)
        {
            double ax = a.EndX - a.StartX, ay = a.EndY - a.StartY;
            double bx = b.EndX - b.StartX, by = b.EndY - b.StartY;
            double denom = ax * by - ay * bx;
            if (Math.Abs(denom) < 1e-12)
            {
                return false;
            }
            double cx = b.StartX - a.StartX, cy = b.StartY - a.StartY;
            double t = (cx * by - cy * bx) / denom;
            double u = (cx * ay - cy * ax) / denom;
            const double tol = 1e-8;
            return t > tol && t < 1 - tol && u > tol && u < 1 - tol;
        }
    }
}
