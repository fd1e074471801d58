/*
 * Draws the 3D preview cursor for slab tools by extruding a closed outline along the tool's sweep
 * vector. When the tool is a slab tool and its sweep vector is longer than 1e-4, DrawPolygon3D
 * takes its outline from CalcCursorPoly3 and DrawRect3D takes it from CalcRectPoly3. Both lift the
 * outline just above the slab's local origin height and pass it to LocalDrawSlab3D.
 * LocalDrawSlab3D writes edge lines into visuObject and cap and side triangles into nodeRed.
 * DrawPolygon3D falls back to the base drawing, but DrawRect3D draws nothing when these conditions
 * fail.
 */
using System;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using DortaRo.Common.Tools;
using Brivelin.CyMath.Geo3D;

namespace DortaRo.Elements.SlabElements
{
    public class Cursor3dSlab : Cursor3dUniversal
    {
        public Cursor3dSlab(Tool tool)
            : base(tool)
        {
        }

        protected override void DrawPolygon2D(CadTool3dUniversal theTool, Vector3 point)
        {
            base.DrawPolygon2D(theTool, point);
        }

        protected override void DrawPolygon3D(CadTool3dUniversal theTool, Vector3 point)
        {
            if (theTool is SlabToolBase)
            {
                SlabToolBase toolBase = theTool as SlabToolBase;
                // The slab matrix is brought into the reference-plane frame; only its origin z is
                // used below, to set the outline height.
                Matrix34 mat = toolBase.GetSlabMatrix();
                mat = mat * toolBase.ReferenceplaneMatrixInvers;
                Vector3 sweepVec = toolBase.GetSweepVector();
                if (sweepVec != null)
                {
                    // A sweep of 1e-4 or less counts as no extrusion, so a flat slab is drawn by
                    // the base cursor instead.
                    if (sweepVec.Length > 1e-4)
                    {
                        // The outline sits 0.001 above the slab origin height; for example, an
                        // origin z of 2.5 puts the outline at 2.501.
                        double offsetZ = 0.001;
                        offsetZ += mat.Origin.z;
                        Poly3 poly = CalcCursorPoly3(theTool, point, offsetZ);
                        if (poly != null)
                        {
                            LocalDrawSlab3D(poly, sweepVec, null);
                            return;
                        }
                    }
                }
            }
            // Reached when the tool is not a slab tool, the sweep is null or too short, or no
            // outline could be built.
            base.DrawPolygon3D(theTool, point);
        }

        protected override void DrawRect3D(CadTool3dUniversal theTool, Vector3 point)
        {
            // Same checks as DrawPolygon3D but with no base fallback, so a failed check leaves the
            // rectangle cursor empty.
            if (theTool is SlabToolBase)
            {
                SlabToolBase toolBase = theTool as SlabToolBase;
                Matrix34 mat = toolBase.GetSlabMatrix();
                mat = mat * toolBase.ReferenceplaneMatrixInvers;
                Vector3 sweepVec = toolBase.GetSweepVector();
                if (sweepVec != null)
                {
                    if (sweepVec.Length > 1e-4)
                    {
                        double offsetZ = 0.001;
                        offsetZ += mat.Origin.z;
                        Poly3 poly = CalcRectPoly3(theTool, point, offsetZ);
                        if (poly != null)
                        {
                            LocalDrawSlab3D(poly, sweepVec, null);
                            return;
                        }
                    }
                }
            }
        }

        private Poly3 CalcRectPoly3(CadTool3dUniversal tool, Vector3 point, double offsetZ)
        {
            // With no placed point there is no first corner, so null tells the caller to skip
            // drawing.
            if (tool.Count < 1)
                return null;

            // determinerar de båda punkter
            Vector3 p1 = new Vector3(tool.P1);
            Vector3 p2 = new Vector3(tool.TargetPoint);

            // ev. transformera med referensplanets transformationsmatris
            if (tool.Referenceplane != null)
            {
                // Both points are moved into reference-plane coordinates so the rectangle is
                // axis-aligned in that plane rather than in world space.
                p1 = tool.ReferenceplaneMatrixInvers.MultPoint(p1);
                p2 = tool.ReferenceplaneMatrixInvers.MultPoint(p2);
            }

            // The box orders the corners; for example, p1 (5,0,0) and p2 (1,3,0) give min (1,0,0)
            // and max (5,3,0), and every corner takes min z plus the offset.
            BBox3 box3 = new BBox3(p1, p2);
            Poly3 poly = new Poly3();

            // skapar punkter för Poly3-objektets rektangle
            int i1 = poly.Points.Add(new Vector3(box3.min.x, box3.min.y, box3.min.z + offsetZ));
            int i2 = poly.Points.Add(new Vector3(box3.max.x, box3.min.y, box3.min.z + offsetZ));
            int i3 = poly.Points.Add(new Vector3(box3.max.x, box3.max.y, box3.min.z + offsetZ));
            int i4 = poly.Points.Add(new Vector3(box3.min.x, box3.max.y, box3.min.z + offsetZ));
            // The first corner is added again, so the rectangle outline holds five points and ends
            // where it starts.
            i1 = poly.Points.Add(new Vector3(box3.min.x, box3.min.y, box3.min.z + offsetZ));

            // ev. transformera med referensplanets transformationsmatris
            if (tool.Referenceplane != null)
            {
                // The corners are mapped back from reference-plane coordinates to world
                // coordinates.
                Poly3 poly1 = new Poly3();
                foreach (Vector3 pnt in poly.Points)
                    poly1.Points.Add(tool.ReferenceplaneMatrix.MultPoint(pnt));
                poly = poly1;
            }

            return poly;
        }

        /// <summary>
        /// Builds the top outline by adding sweepVec to every base point, then emits three lines
        /// per index (bottom edge, top edge and vertical edge). It adds tessellated caps when there
        /// are more than two points and two triangles per side when there is more than one. Any
        /// exception is logged, and whatever was already added stays in the cursor.
        /// </summary>
        protected void LocalDrawSlab3D(Poly3 poly, Vector3 sweepVec, Color4 col)
        {
            try
            {
                Poly3 topPoly = new Poly3();
                foreach (Vector3 pnt in poly.Points)
                    topPoly.Points.Add(pnt + sweepVec);

                for (int i = 0; i < poly.Points.Count; i++)
                {
                    // The modulo wraps the last index back to 0, which closes the outline.
                    int next = (i + 1) % poly.Points.Count;
                    AddCursorLine(poly.Points[i], poly.Points[next], col);
                    AddCursorLine(topPoly.Points[i], topPoly.Points[next], col);
                    AddCursorLine(poly.Points[i], topPoly.Points[i], col);
                }

                if (poly.Points.Count > 2)
                {
                    // The tessellator may return null, in which case that cap is skipped but the
                    // sides are still drawn.
                    Triangle3List triangles = Tesselator.Tesselate(poly);
                    if (triangles != null)
                    {
                        foreach (Triangle3 tri in triangles)
                        {
                            // Vertices go in reverse order here so the bottom cap faces the other
                            // way from the top cap. Each UV is the XY of its own vertex.
                            nodeRed.AddVertex(tri.p3, new Vector2(tri.p3.x, tri.p3.y));
                            nodeRed.AddVertex(tri.p2, new Vector2(tri.p2.x, tri.p2.y));
                            nodeRed.AddVertex(tri.p1, new Vector2(tri.p1.x, tri.p1.y));
                            nodeRed.AddFace();
                        }
                    }

                    // The top cap keeps the tessellator's vertex order, which is opposite to the
                    // bottom cap.
                    triangles = Tesselator.Tesselate(topPoly);
                    if (triangles != null)
                    {
                        foreach (Triangle3 tri in triangles)
                        {
                            nodeRed.AddVertex(tri.p1, new Vector2(tri.p1.x, tri.p1.y));
                            nodeRed.AddVertex(tri.p2, new Vector2(tri.p2.x, tri.p2.y));
                            nodeRed.AddVertex(tri.p3, new Vector2(tri.p3.x, tri.p3.y));
                            nodeRed.AddFace();
                        }
                    }
                }

                if (poly.Points.Count > 1)
                {
                    for (int i = 0; i < poly.Points.Count; i++)
                    {
                        int next = (i + 1) % poly.Points.Count;
                        // Each side quad is split into the triangles (bottom i, bottom next, top
                        // i) and (bottom next, top next, top i), with fixed per-corner UVs that do
                        // not scale with edge length.
                        nodeRed.AddVertex(poly.Points[i], new Vector2(0d, 0d));
                        nodeRed.AddVertex(poly.Points[next], new Vector2(1d, 0d));
                        nodeRed.AddVertex(topPoly.Points[i], new Vector2(0d, 1d));
                        nodeRed.AddFace();
                        nodeRed.AddVertex(poly.Points[next], new Vector2(0d, 0d));
                        nodeRed.AddVertex(topPoly.Points[next], new Vector2(1d, 1d));
                        nodeRed.AddVertex(topPoly.Points[i], new Vector2(-1d, 0d));
                        nodeRed.AddFace();
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, "Could not draw the slab cursor.", ex, LoggingType.Error);
            }
        }

        /// <summary>
        /// A null color leaves the line's own default color in place. The segment is bounded, not
        /// endless, and is parented to and stored in visuObject.
        /// </summary>
        private void AddCursorLine(Vector3 p1, Vector3 p2, Color4 col)
        {
            ColoredLine3 line = new ColoredLine3();
            if (col != null)
                line.Color = col;
            line.Line.p1.CopyValuesFrom(p1);
            line.Line.p2.CopyValuesFrom(p2);
            line.Endless = false;
            line.ParentNode = visuObject;
            visuObject.Lines3D.Add(line);
        }
    }

    /// <summary>
    /// Adds only a constructor that forwards the tool, so it draws exactly like Cursor3dSlab.
    /// </summary>
    public class Cursor3dSlabRect : Cursor3dSlab
    {
        public Cursor3dSlabRect(Tool tool)
            : base(tool)
        {
        }
    }
}
