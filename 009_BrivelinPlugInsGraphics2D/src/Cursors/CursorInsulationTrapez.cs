/*
 * Draws the live preview of an insulation trapezoid while a ToolInsulationTrapez steps through its
 * input in a 2D view. Draw reads the tool's step and its one or two lines and builds a
 * V2DInsulationLine from them. It draws the returned outline points as a black polyline through
 * DrawPoints, then adds a crosshair at the cursor. The line properties are the tool's own object,
 * so the height set in steps 2 and 3 stays on the tool. Step 1 reads that stored height, as does
 * step 3 once its second line has length.
 */
using System;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.PlugIns.Graphics2D.Tools;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using System.Drawing;
using Brivelin.CyCore.V2D;
using System.Drawing.Drawing2D;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.Graphics2D.Cursors
{
    public class CursorInsulationTrapez : Cursor
    {
        public CursorInsulationTrapez(Tool Tool)
            : base(Tool)
        {
            this.drawFlags = 0;
        }
        
        private Line2DProperties LineProperties
        {
            get
            {
                // Returns the tool's object itself, so writes to DeviationHeight in Draw change
                // the tool's properties.
                return (tool as ToolInsulationTrapez).TrapezProperties;
            }
        }

        private GDIDeviationLineStyle DeviationLineStyle
        {
            get
            {
                // Returns a clone of the style for the current pen style, since Draw rescales it
                // with CalculateScale.
                return (DrawUtil.GdiDeviationLineStyleList.GetGDIDeviationStyle(this.LineProperties.LineProps.PenStyle).Clone() as GDIDeviationLineStyle);
            }
        }

        private void DrawPoints(Graphics graphics, ViewMap2D viewMap, ToolInsulationTrapez trapezTool, Vector3[] points)
        {
            
            // The graphics state is saved here and restored in finally, so the caller's Graphics
            // is handed back in its saved state even when drawing throws.
            GraphicsState theState = graphics.Save();

            // Sichern der aktuellen Variablen
            Matrix transformMatrix = graphics.Transform;
            try
            {
                // DrawLines needs at least two points, so shorter outlines are skipped.
                if (points.Length < 2)
                {
                    return;
                }
                int i = 0;
                Point[] p = new Point[points.Length];
                foreach (Vector3 point in points)
                {
                    // Each world point maps to one device point at the same index, which keeps the
                    // outline's order.
                    p[i++] = (viewMap as ViewMapGeo).WCtoDC(point);
                }
                graphics.DrawLines(Pens.Black, p);
            }
            finally
            {
                graphics.Restore(theState);
                transformMatrix.Dispose();
            }
        }

        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            try
            {
                ViewMap2D viewMap2D = (viewMap as ViewMap2D);
                // Other view maps get neither an outline nor a crosshair.
                if (viewMap2D == null)
                {
                    return;
                }

                {
                    GDIDeviationLineStyle param = this.DeviationLineStyle;
                    Line2DProperties prop = this.LineProperties;
                    Point p1 = (viewMap as IViewMap).WCtoDC(point);
                    // Lines from the previous call are dropped before this preview is drawn.
                    this.Lines3DClear();
                    Line3 param2 = null;
                    {
                        ToolInsulationTrapez tr = this.Tool as ToolInsulationTrapez;
                        if (tr == null)
                        {
                            return;
                        }
                        else
                        {
                            // Step 1 previews from the first line's start to the cursor with the
                            // stored height. Step 2 fixes the first line and takes the height from
                            // the cursor. Step 3 adds a second line from its start to the cursor.
                            // Any other step draws only the crosshair.
                            int step = tr.Step;
                            switch (step)
                            {
                                case 1:
                                    param2 = new Line3(tr.Line1.p1, this.Tool.CurrentPoint);

                                    // Lines shorter than 0.0001 count as degenerate, for example
                                    // while the cursor is still on the start point, and no outline
                                    // is drawn.
                                    if (param2.Length < 0.0001)
                                        break;

                                    // Step 1 has no height of its own yet, so the height already
                                    // stored in the tool's properties is used.
                                    param.CalculateScale(prop.DeviationHeight);

                                    // The second line is passed as null, so the outline is built
                                    // for the first line alone.
                                    Vector3[] pts = new V2DInsulationLine(
                                         new Line2(param2),
                                         (Line2)null,
                                         prop.LineProps,
                                          param,
                                          V2DObjectBehaviorFlags.None).GetPoints3();
                                    
                                    this.DrawPoints(graphics, viewMap2D, tr, pts);
                                    break;
                                case 2:
                                    param2 = tr.Line1;

                                    if (param2.Length < 0.0001)
                                        break;

                                    // The distance is signed. A negative value swaps the line's
                                    // endpoints, and the height is stored as the absolute value.
                                    // For example, d = -3 gives the line from p2 to p1 with height
                                    // 3.
                                    Double d = param2.GetDistanceTo(point);
                                    if (d < 0)
                                    {
                                        param2 = new Line3(tr.Line1.p2, tr.Line1.p1);
                                    }
                                    // This write lands in the tool's properties, so later steps
                                    // and calls see this height.
                                    prop.DeviationHeight = System.Math.Abs(d);

                                    param.CalculateScale(prop.DeviationHeight);

                                    Vector3[] pts2 = new V2DInsulationLine(
                                         new Line2(param2),
                                         (Line2)null,
                                         prop.LineProps,
                                          param,
                                          V2DObjectBehaviorFlags.None).GetPoints3();
                                    
                                    this.DrawPoints(graphics, viewMap2D, tr, pts2);
                                    break;
                                case 3:
                                    // Without a usable first line there is nothing to extend, so
                                    // step 3 draws no outline.
                                    if (tr.Line1.Length < 0.0001)
                                        break;

                                    param2 = new Line3(tr.Line2.p1, this.Tool.CurrentPoint);
                                    
                                    // While the second line is still degenerate, the preview falls
                                    // back to the step 2 outline, again taking the height from the
                                    // cursor's distance to the first line.
                                    if (param2.Length < 0.0001)
                                    {
                                        param2 = tr.Line1;

                                        Double d2 = param2.GetDistanceTo(point);
                                        if (d2 < 0)
                                        {
                                            param2 = new Line3(tr.Line1.p2, tr.Line1.p1);
                                        }
                                        prop.DeviationHeight = System.Math.Abs(d2);

                                        param.CalculateScale(prop.DeviationHeight);

                                        Vector3[] ph3 = new V2DInsulationLine(
                                             new Line2(param2),
                                             (Line2)null,
                                             prop.LineProps,
                                              param,
                                              V2DObjectBehaviorFlags.None).GetPoints3();

                                        this.DrawPoints(graphics, viewMap2D, tr, ph3);
                                    }
                                    else
                                    {
                                        // With both lines present, the stored height is kept and
                                        // the outline is built from the first and second lines
                                        // together.
                                        param.CalculateScale(prop.DeviationHeight);

                                        Vector3[] ph3 = new V2DInsulationLine(
                                             new Line2(tr.Line1),
                                             new Line2(param2),
                                              prop.LineProps,
                                              param,
                                              V2DObjectBehaviorFlags.None).GetPoints3();

                                        this.DrawPoints(graphics, viewMap2D, tr, ph3);
                                    }
                                    break;
                            }
                        }
                    }

                    // The base class receives its collected lines with the zero vector rather than
                    // the cursor point, before the crosshair is drawn.
                    base.Draw(graphics, viewMap, Vector3.zeroVector);
                    using (Cursor.GdiXorDrawing xorGraphic = new Cursor.GdiXorDrawing(graphics, this.lineWidth, this.lineColor))
                    {
                        // This is a 20-pixel cross centered on the cursor's device point: a
                        // vertical stroke 10 pixels up and down, then a horizontal one 10 pixels
                        // left and right.
                        Point p = new Point(p1.X, p1.Y - 10);
                        Point p2 = new Point(p1.X, p1.Y + 10);
                        xorGraphic.DrawLine(p, p2);
                        p.X = p1.X - 10;
                        p.Y = p1.Y;
                        p2.X = p1.X + 10;
                        p2.Y = p1.Y;
                        xorGraphic.DrawLine(p, p2);
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged by stack trace and not rethrown.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
    }
}
