/*
 * Models a 2D segment that carries two flags, Active and Marked, and offers length helpers and a
 * crossing test; the flags survive copying because the copy constructor and Clone both go through
 * CopyFrom. Crosses leaves the on-segment test to StairGeometry.IsOnSegment. FlaggedLineCollection
 * is a typed wrapper over CollectionBase that stores and returns FlaggedLine objects.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

namespace A
{
    /// <summary>
    /// Line segment with two flags that CopyFrom and Clone carry along.
    /// </summary>
    internal class FlaggedLine : Line2
    {
        /// <summary>
        /// A new segment starts Active and unmarked; the copy constructor then replaces both flags
        /// with the source's values.
        /// </summary>
        public bool Active = true;

        public bool Marked;

        public FlaggedLine()
        {
        }

        public FlaggedLine(Vector2 start, Vector2 end) : base(start, end)
        {
        }

        public FlaggedLine(FlaggedLine other)
        {
            // CopyFrom copies the base segment's values first and then both flags, so the copy
            // matches the source instead of keeping the default flags.
            this.CopyFrom(other);
        }

        public override object Clone()
        {
            // Going through the copy constructor means a clone is again a FlaggedLine and keeps
            // both flags, which the base Clone would not be expected to copy.
            return new FlaggedLine(this);
        }

        public void CopyFrom(FlaggedLine other)
        {
            base.CopyValuesFrom(other);
            this.Active = other.Active;
            this.Marked = other.Marked;
        }

        /// <summary>
        /// Keeps the start point and direction and moves the end point. A segment shorter than
        /// 1E-08 has no direction and is left unchanged.
        /// </summary>
        public void SetLength(double length)
        {
            double dx = this.EndX - this.StartX;
            double dy = this.EndY - this.StartY;
            double currentLength = Util.Sqrt(dx * dx + dy * dy);
            if (currentLength < 1E-08)
            {
                return;
            }
            // For example, start (0,0), end (3,4) and length 10 give a current length of 5 and a
            // new end of (6,8); a negative length such as -5 puts the end at (-3,-4), behind the
            // start.
            this.EndX = this.StartX + dx * length / currentLength;
            this.EndY = this.StartY + dy * length / currentLength;
        }

        public double GetLength()
        {
            double dx = this.EndX - this.StartX;
            double dy = this.EndY - this.StartY;
            return Util.Sqrt(dx * dx + dy * dy);
        }

        public void GetDelta(out double dx, out double dy)
        {
            dx = this.EndX - this.StartX;
            dy = this.EndY - this.StartY;
        }

        /// <summary>
        /// Segments that share an endpoint, within 1E-08, never count as crossing. Otherwise the
        /// intersection point must lie on both segments.
        /// </summary>
        public static bool Crosses(FlaggedLine first, FlaggedLine second)
        {
            if (first.p1.GetDistanceTo(second.p2) < 1E-08)
            {
                return false;
            }
            if (first.p2.GetDistanceTo(second.p2) < 1E-08)
            {
                return false;
            }
            if (first.p1.GetDistanceTo(second.p1) < 1E-08)
            {
                return false;
            }
            if (first.p2.GetDistanceTo(second.p1) < 1E-08)
            {
                return false;
            }
            Vector2 intersection = new Vector2();
            // A result other than No fills intersection, and that point is then tested against
            // each segment within 1E-08; a point that lies on only one of them gives false.
            if (first.IntersectLine(second, intersection) != Line2.IntersectLineResult.No)
            {
                if (StairGeometry.IsOnSegment(intersection, first, 1E-08))
                {
                    if (StairGeometry.IsOnSegment(intersection, second, 1E-08))
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// These four properties read and write p1 and p2 of the base segment directly, so a setter
        /// changes this segment in place.
        /// </summary>
        public double StartX
        {
            get
            {
                return this.p1.x;
            }
            set
            {
                this.p1.x = value;
            }
        }

        public double StartY
        {
            get
            {
                return this.p1.y;
            }
            set
            {
                this.p1.y = value;
            }
        }

        public double EndX
        {
            get
            {
                return this.p2.x;
            }
            set
            {
                this.p2.x = value;
            }
        }

        public double EndY
        {
            get
            {
                return this.p2.y;
            }
            set
            {
                this.p2.y = value;
            }
        }
    }

    /// <summary>
    /// Typed list of segments. Indexing out of range throws.
    /// </summary>
    internal class FlaggedLineCollection : System.Collections.CollectionBase
    {
        public FlaggedLineCollection()
        {
        }

        public int Add(FlaggedLine line)
        {
            // Returns the index at which the underlying list stored the line.
            return base.List.Add(line);
        }

        public void AddRange(FlaggedLineCollection lines)
        {
            // Adds the same line objects, not clones, so a later change to a line is seen through
            // both collections.
            foreach (FlaggedLine line in lines)
            {
                base.List.Add(line);
            }
        }

        public FlaggedLine this[int index]
        {
            get
            {
                return (FlaggedLine)base.List[index];
            }
            set
            {
                base.List[index] = value;
            }
        }
    }
}
