/*
 * Draws the area cursor for slab tools as outlines. In the 3D polygon and rectangle modes, a
 * SlabToolBase cursor is lifted to the slab height plus 0.001, built as a polygon, and drawn as
 * one stay-on-top line per edge on the visualization object. Polygon mode falls back to the base
 * drawing when these conditions fail. 2D drawing is inherited unchanged.
 */
using System;
using System.Linq;

using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;

using DortaRo.Common.Tools;


namespace DortaRo.Elements.SlabElements
{
    public class Cursor3dArea : global::DortaRo.Common.Tools.Cursor3dUniversal
	{
        public Cursor3dArea(Brivelin.CyCore.Tools.Tool tool):base(tool)
		{
		}


        protected override void DrawPolygon2D(CadTool3dUniversal theTool, Vector3 point)
		{
            base.DrawPolygon2D(theTool, point);
		}

        /// <summary>
        /// Needs a SlabToolBase whose sweep vector is longer than 0.0001. Any other case, or a null
        /// polygon, uses the base drawing.
        /// </summary>
        protected override void DrawPolygon3D(CadTool3dUniversal theTool, Vector3 point)
		{
            SlabToolBase slabTool = theTool as SlabToolBase;
            if (slabTool != null)
            {
                // localZ is 0.001 plus the origin z of the slab matrix multiplied by the inverse
                // reference-plane matrix. Example: an origin z of 0.25 gives 0.251.
                Matrix34 matrix = slabTool.GetSlabMatrix();
                matrix *= slabTool.ReferenceplaneMatrixInvers;
                Vector3 sweepVec = slabTool.GetSweepVector();
                if (sweepVec != null)
                {
                    if (sweepVec.Length > 0.0001)
                    {
                        double localZ = 0.001;
                        localZ += matrix.Origin.z;
                        Poly3 poly = CalcCursorPoly3(theTool, point, localZ);
                        if (poly != null)
                        {
                            this.LocalDrawSlab3D(poly, sweepVec, null);
                            return;
                        }
                    }
                }
            }
            base.DrawPolygon3D(theTool, point);
        }

        /// <summary>
        /// Rectangle counterpart of DrawPolygon3D, with no sweep vector check. For tools other than
        /// SlabToolBase, or when no rectangle can be built, nothing is drawn.
        /// </summary>
        protected override void DrawRect3D(CadTool3dUniversal theTool, Vector3 point)
        {
            SlabToolBase slabTool = theTool as SlabToolBase;
            if (slabTool != null)
            {
                Matrix34 matrix = slabTool.GetSlabMatrix();
                matrix *= slabTool.ReferenceplaneMatrixInvers;


                double localZ = 0.001;

                localZ += matrix.Origin.z;
                Poly3 poly = CalcCursorPolyRect3(theTool, point, localZ);
                if (poly != null)
                {
                    this.LocalDrawSlab3D(poly, null, null);
                    return;
                }
            }
        }


        /// <summary>
        /// Returns null before the first point is placed. The corners come from P1 and the current
        /// target point, mapped into reference-plane coordinates when a plane is set, and the
        /// result is mapped back with ReferenceplaneMatrix. The ring has five points, the last
        /// repeating the first, all at the box's lower z plus localZ. Example: corners (0,0,0) and
        /// (2,1,0) with localZ 0.001 give (0,0), (2,0), (2,1), (0,1), (0,0), each at z 0.001.
        /// </summary>
        private Poly3 CalcCursorPolyRect3(CadTool3dUniversal theTool, Vector3 point, double localZ)
        {
            if (theTool.Count < 1)
            {
                return null;
            }
            Vector3 p1 = new Vector3(theTool.P1);
            Vector3 p2 = new Vector3(theTool.TargetPoint);
            if (theTool.Referenceplane != null)
            {
                p1 = theTool.ReferenceplaneMatrixInvers.MultPoint(p1);
                p2 = theTool.ReferenceplaneMatrixInvers.MultPoint(p2);
            }
            BBox3 aRect = new BBox3(p1, p2);
            Poly3 poly3 = new Poly3();
            int pw = poly3.Points.Add(new Vector3(aRect.min.x, aRect.min.y, aRect.min.z + localZ));
            int pe = poly3.Points.Add(new Vector3(aRect.max.x, aRect.min.y, aRect.min.z + localZ));
            int pnw = poly3.Points.Add(new Vector3(aRect.max.x, aRect.max.y, aRect.min.z + localZ));
            int pne = poly3.Points.Add(new Vector3(aRect.min.x, aRect.max.y, aRect.min.z + localZ));
            int p11 = poly3.Points.Add(new Vector3(aRect.min.x, aRect.min.y, aRect.min.z + localZ));
            if (theTool.Referenceplane != null)
            {
                Poly3 rpoly = new Poly3();
                foreach (Vector3 v in poly3.Points)
                {
                    int pwt = rpoly.Points.Add(theTool.ReferenceplaneMatrix.MultPoint(v));
                }
                poly3 = rpoly;
            }
            return poly3;
        }



        /// <summary>
        /// Draws one line from each point to the next, with the last wrapping back to the first, so
        /// n points give n lines. A null col keeps each line's default color. Failures are logged.
        /// </summary>
        protected void LocalDrawSlab3D(Poly3 poly, Vector3 sweepVec, Color4 col)
        {
            try
            {
                for (int loop = 0; loop < poly.Points.Count; loop++)
                {
                    int loop2 = (loop + 1) % poly.Points.Count;
                    ColoredLine3 line = new ColoredLine3();
                    if (col != null)
                    {
                        line.Color = col;
                    }
                    line.Line.p1.CopyValuesFrom(poly.Points[loop]);
                    line.Line.p2.CopyValuesFrom(poly.Points[loop2]);
                    line.Endless = false; line.StayOnTop = true; line.Width = 2.0f;

                    line.ParentNode = this.visuObject;
                    this.visuObject.Lines3D.Add(line);
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, "Cannot draw plane cursor!", ex, LoggingType.Error);
            }
        }
    }
}
