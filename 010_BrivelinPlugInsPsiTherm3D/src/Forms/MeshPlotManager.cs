using System.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

using DraraLio.Fem2DHeat.Plot;

namespace Brivelin.PlugIns.PsiTherm3D.Forms
{
    /// <summary>
    /// Draws the mesh preview of the mesh creator: the solver's plot manager fitting the view's
    /// world box (the super elements seen through the view matrix) into the picture.
    /// </summary>
    public class MeshPlotManager : PlotManager
    {
        public MeshPlotManager(Graphics g, PointF minCoord, PointF worldSize, PointF viewSize, Matrix34 viewMat)
            : base(g, minCoord, worldSize, viewSize)
        {
        }

        /// <summary>
        /// Draws the closed outline of a polygon given in view coordinates.
        /// </summary>
        public void DrawPolygon(Pen pen, Poly2 polygon)
        {
            if (polygon.Points.Count < 2)
                return;
            Point[] points = new Point[polygon.Points.Count];
            for (int i = 0; i < points.Length; i++)
                points[i] = WCtoDC((float)polygon.Points[i].x, (float)polygon.Points[i].y);
            G.DrawPolygon(pen, points);
        }
    }
}
