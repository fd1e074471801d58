/*
 * Builds a small two-axis marker once, in local units, and hands out transformed copies of it as
 * line segments. The constructor fixes length 1 and thickness 0.25 and fills four lists: two
 * closed five-point arrow outlines and two pairs of label strokes. GetLines is the usual entry: it
 * folds an optional uniform scale into the matrix, transforms each piece through the Get methods
 * and collects the results into one list. The stored geometry is not changed by any method, so
 * every call starts from the same local coordinates.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using System.Collections.Generic;

namespace Brivelin.CyCore.Tools.Lines
{
    class AxisSymbol
    {
        private List<Vector3> m_horizontalArrow;
        private List<Vector3> m_verticalArrow;
        private List<Line3> m_xLabel;
        private List<Line3> m_yLabel;
        private double m_length;
        private double m_thickness;

        public AxisSymbol()
        {
            m_horizontalArrow = new List<Vector3>();
            m_verticalArrow = new List<Vector3>();
            m_xLabel = new List<Line3>();
            m_yLabel = new List<Line3>();
            // Length and thickness are assigned only here, and they must be set before
            // BuildGeometry because it reads them.
            m_length = 1d;
            m_thickness = 0.25;
            
            BuildGeometry();
        }
        
        public double Length
        {
            get
            {
                return m_length;
            }
        }

        
        public double Thickness
        {
            get
            {
                return m_thickness;
            }
        }

        /// <summary>
        /// With length 1 and thickness 0.25, the horizontal arrow is (0,0), (0.875,0), (1,0.125),
        /// (0.875,0.25), (0,0.25). That is a bar whose tip sits at x = length. The vertical arrow
        /// is the same shape moved onto the y axis.
        /// </summary>
        private void BuildGeometry()
        {
            double length = m_length;
            double thickness = m_thickness;
            double z = 0d;
            double start = 0d;
            m_horizontalArrow.Add(new Vector3(start, 0d, z));
            m_horizontalArrow.Add(new Vector3(length - 0.5 * thickness, 0d, z));
            m_horizontalArrow.Add(new Vector3(length, 0.5 * thickness, z));
            m_horizontalArrow.Add(new Vector3(length - 0.5 * thickness, thickness, z));
            m_horizontalArrow.Add(new Vector3(start, thickness, z));
            m_verticalArrow.Add(new Vector3(0d, start, z));
            m_verticalArrow.Add(new Vector3(thickness, start, z));
            m_verticalArrow.Add(new Vector3(thickness, length - 0.5 * thickness, z));
            m_verticalArrow.Add(new Vector3(0.5 * thickness, length, z));
            m_verticalArrow.Add(new Vector3(0d, length - 0.5 * thickness, z));
            // Label strokes have a half-size of 0.1 here. The X label is centred at (1.25, 0.15),
            // just past the horizontal tip, and is drawn as two crossing diagonals. The Y label is
            // centred at (0.15, 1.25) and is drawn as one full diagonal plus a stroke from the
            // upper left corner to the centre.
            double size = 0.4 * thickness;
            double centerX = length + 2.5 * size;
            double centerY = thickness - size;
            m_xLabel.Add(new Line3(centerX - size, centerY - size, z, centerX + size, centerY + size, z));
            m_xLabel.Add(new Line3(centerX - size, centerY + size, z, centerX + size, centerY - size, z));
            centerX = thickness - size;
            centerY = length + 2.5 * size;
            m_yLabel.Add(new Line3(centerX - size, centerY - size, z, centerX + size, centerY + size, z));
            m_yLabel.Add(new Line3(centerX - size, centerY + size, z, centerX, centerY, z));
        }

        /// <summary>
        /// Joins each point to the next, and the last back to the first through the modulo, so n
        /// points give n segments. An empty list gives an empty array.
        /// </summary>
        private static Line3[] ToClosedLines(Matrix34 matrix, List<Vector3> polygon)
        {
            Line3[] array = new Line3[polygon.Count];
            for (int i = 0; i < polygon.Count; i++)
            {
                array[i] = new Line3(matrix.MultPoint(polygon[i]), matrix.MultPoint(polygon[(i + 1) % polygon.Count]));
            }
            return array;
        }

        public Line3[] GetHorizontalArrow(Matrix34 matrix)
        {
            return AxisSymbol.ToClosedLines(matrix, m_horizontalArrow);
        }

        public Line3[] GetVerticalArrow(Matrix34 matrix)
        {
            return AxisSymbol.ToClosedLines(matrix, m_verticalArrow);
        }

        /// <summary>
        /// Unlike ToClosedLines, this transforms each stored segment on its own and does not close
        /// the shape.
        /// </summary>
        private static Line3[] TransformLines(Matrix34 matrix, List<Line3> lines)
        {
            Line3[] array = new Line3[lines.Count];
            int i = 0;
            while (i < lines.Count)
            {
                array[i] = new Line3(matrix.MultPoint(lines[i].p1), matrix.MultPoint(lines[i].p2));
                i++;
            }
            return array;
        }

        public Line3[] GetXLabel(Matrix34 matrix)
        {
            return AxisSymbol.TransformLines(matrix, m_xLabel);
        }

        public Line3[] GetYLabel(Matrix34 matrix)
        {
            return AxisSymbol.TransformLines(matrix, m_yLabel);
        }

        /// <summary>
        /// A null matrix is replaced with a default Matrix34. A scale at or below 1E-08, including
        /// zero and negative values, is ignored so the symbol does not collapse. The result holds
        /// 14 segments in this order: horizontal arrow, vertical arrow, X label, Y label.
        /// </summary>
        public Line3List GetLines(Matrix34 matrix, double scale)
        {
            if (matrix == null)
            {
                matrix = new Matrix34();
            }
            if (scale > 1E-08)
            {
                matrix = Matrix34.Scaling(scale, scale, scale) * matrix;
            }
            Line3List line3List = new Line3List();
            Line3[] horizontalArrow = this.GetHorizontalArrow(matrix);
            Line3[] xLabel = GetXLabel(matrix);
            Line3[] verticalArrow = this.GetVerticalArrow(matrix);
            Line3[] yLabel = GetYLabel(matrix);
            foreach (Line3 line in horizontalArrow)
            {
                line3List.Add(line);
            }
            foreach (Line3 line in verticalArrow)
            {
                line3List.Add(line);
            }
            foreach (Line3 line in xLabel)
            {
                line3List.Add(line);
            }
            foreach (Line3 line in yLabel)
            {
                line3List.Add(line);
            }
            return line3List;
        }
    }
}
