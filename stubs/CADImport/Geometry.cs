// stand-in: the CAD import library's points, rectangles and matrices.
using System;

namespace CADImport
{
    public struct DPoint
    {
        public double X;
        public double Y;
        public double Z;

        public DPoint(double x, double y, double z)
        {
            X = x; Y = y; Z = z;
        }

        public DPoint(DPoint point) : this(point.X, point.Y, point.Z)
        {
        }
    }

    /// <summary>A box; top is the larger y.</summary>
    public struct DRect
    {
        public double left;
        public double top;
        public double right;
        public double bottom;
        public double z1;
        public double z2;

        public DRect(double left, double top, double right, double bottom)
        {
            this.left = left; this.top = top; this.right = right; this.bottom = bottom; z1 = 0; z2 = 0;
        }

        public double Width { get { return right - left; } }
        public double Height { get { return top - bottom; } }
        public DPoint TopLeft { get { return new DPoint(left, top, z1); } }
        public DPoint BottomRight { get { return new DPoint(right, bottom, z1); } }
        public DPoint Center { get { return new DPoint((left + right) / 2, (top + bottom) / 2, (z1 + z2) / 2); } }
    }

    /// <summary>An affine matrix, rows 0-2 the axes and row 3 the move; points are rows multiplied from the left.</summary>
    public class CADMatrix
    {
        private readonly double[,] m = new double[4, 3];

        public CADMatrix()
        {
            m[0, 0] = m[1, 1] = m[2, 2] = 1.0;
        }

        public double this[int row, int col]
        {
            get { return m[row, col]; }
            set { m[row, col] = value; }
        }

        public DPoint PtXMat(DPoint p)
        {
            return new DPoint(
                p.X * m[0, 0] + p.Y * m[1, 0] + p.Z * m[2, 0] + m[3, 0],
                p.X * m[0, 1] + p.Y * m[1, 1] + p.Z * m[2, 1] + m[3, 1],
                p.X * m[0, 2] + p.Y * m[1, 2] + p.Z * m[2, 2] + m[3, 2]);
        }

        /// <summary>First a, then b.</summary>
        internal static CADMatrix Multiply(CADMatrix a, CADMatrix b)
        {
            CADMatrix r = new CADMatrix();
            for (int i = 0; i < 4; i++)
            {
                for (int j = 0; j < 3; j++)
                {
                    double s = (i == 3) ? b.m[3, j] : 0.0;
                    for (int k = 0; k < 3; k++) s += a.m[i, k] * b.m[k, j];
                    r.m[i, j] = s;
                }
            }
            return r;
        }

        /// <summary>The block transform of an insert: from the block's base point, scaled, turned, to the insertion point.</summary>
        internal static CADMatrix Insert(DPoint basePoint, DPoint at, double sx, double sy, double sz, double angleDeg)
        {
            double a = angleDeg * Math.PI / 180.0, c = Math.Cos(a), s = Math.Sin(a);
            CADMatrix r = new CADMatrix();
            r.m[0, 0] = sx * c; r.m[0, 1] = sx * s;
            r.m[1, 0] = -sy * s; r.m[1, 1] = sy * c;
            r.m[2, 2] = sz;
            DPoint moved = r.PtXMat(new DPoint(-basePoint.X, -basePoint.Y, -basePoint.Z));
            r.m[3, 0] = moved.X + at.X; r.m[3, 1] = moved.Y + at.Y; r.m[3, 2] = moved.Z + at.Z;
            return r;
        }
    }
}
