/*
 * Draws the cursor for the temperature-label tool: a small screen crosshair at the pointer and,
 * once the tool has points, an outline running through those points to the pointer and then around
 * a label-sized box placed there. Draw builds that outline as a Poly3. The private CalcLabelSizes
 * appends the box corners according to the text alignment in the tool's TextProps, and the result
 * goes to the base cursor through Lines3D. The box size comes from szWidth and szHeight, which
 * only the internal CalcLabelSizes overload updates, so the preview uses the size it last
 * computed, or 0.1 until then.
 */
using System;
using System.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Text;
using Brivelin.PlugIns.PsiTherm.Elements.Text;
using Brivelin.PlugIns.PsiTherm.Elements.Tools;

namespace Brivelin.PlugIns.PsiTherm.Elements.Text 
{   
    /// <summary>
    /// Custom cursor for the ToolTemperatureLabel tool
    /// </summary>
    public class CursorTemperatureLabel : Cursor
    {
        /// <summary>
        /// Tool whose points, start view and text properties drive every drawing decision; set once
        /// in the constructor.
        /// </summary>
        private readonly ToolTemperatureLabel tool;

        /// <summary>
        /// Label extents in world units, 0.1 until CalcLabelSizes(IView, TextProperties) recomputes
        /// them; the box code multiplies the view-Y direction by szWidth and the view-X direction
        /// by szHeight.
        /// </summary>
        private double szWidth = 0.1;
        private double szHeight = 0.1;

        public CursorTemperatureLabel(ToolTemperatureLabel labelTool)
            : base(labelTool)
        {
            this.tool = labelTool;
        }

        /// <summary>
        /// Draws nothing unless the tool exists, has a start view and viewMap is that same view, so
        /// the preview appears only in the view where input began.
        /// </summary>
        public override void Draw(System.Drawing.Graphics graphics, Brivelin.CyCore.IViewMapGeo viewMap, Vector3 point)
        {
            if (this.tool == null)
                return;

            if (this.tool.StartViewMap == null)
                return;

            if (!this.tool.StartViewMap.Equals(viewMap))
                return;

            // Device pixel position of the pointer, used only for the crosshair.
            System.Drawing.Point paint = viewMap.WCtoDC(point);

            // With at least one placed point the outline runs from the tool's points to the
            // pointer and then around the box; Lines3D is cleared first so the previous frame's
            // outline is not drawn again.
            if (this.tool.Count > 0)
            {
                Lines3D.Clear();
                Poly3 p3 = new Poly3(this.tool.Points);
                p3.Points.Add(point);

                CalcLabelSizes(viewMap.ViewMan as ViewMan2D, p3, point);
                Lines3DAddPoly(p3);

                base.Draw(graphics, viewMap, new Vector3());
            }

            // Crosshair arms reach 10 pixels each way from the pointer, a fixed screen size at any
            // zoom, and are drawn even before any point exists.
            using (Brivelin.CyCore.Cursors.Cursor.GdiXorDrawing graphicsXorDrawing = new Cursor.GdiXorDrawing(graphics, lineWidth, lineColor) )
            {
                Point start = new Point(paint.X, paint.Y - 10);
                Point end = new Point(paint.X, paint.Y + 10);                
                graphicsXorDrawing.DrawLine(start, end);

                start.X = paint.X - 10;
                start.Y = paint.Y;
                end.X = paint.X + 10;
                end.Y = paint.Y;
                graphicsXorDrawing.DrawLine(start, end);
            }
        }  

        /// <summary>
        /// Sets szWidth and szHeight as UpdateWorldDimensions computes them for view iv; for text
        /// whose TextData is not Scaled both are then multiplied by the 2D view scale, e.g. 2 and
        /// 0.5 with scale 50 become 100 and 25. A null argument leaves the previous sizes.
        /// </summary>
        internal void CalcLabelSizes(IView iv, TextProperties tp )
        {
            if (iv == null || tp == null)
                return;
            tp.UpdateWorldDimensions(iv, ref szWidth, ref szHeight);

            ViewMan2D vm2 = iv.ViewMap.ViewMan as ViewMan2D;
            if( !tp.TextData.Scaled && vm2 != null )
            {
                szWidth *= vm2.Scale;
                szHeight *= vm2.Scale;
            }           
        }

        /// <summary>
        /// Appends the box for labelPos to p2dBox, which on entry ends at labelPos. Every branch
        /// except centre/centre finishes back at labelPos, so the box is closed and the leader
        /// meets it at the anchor. Missing text properties or view add nothing.
        /// </summary>
        private void CalcLabelSizes(ViewMan2D vm, Poly3 p2dBox, Vector3 labelPos)
        {
            TextProperties tp = tool.TextProps;
            if (tp == null || vm == null)
                return;

            // Mapping the view origin and the view unit axes to world coordinates gives world
            // vectors for one view unit along X (labelWidth) and along Y (labelHeight), so the box
            // stays aligned with the view axes.
            Vector3 labelOrigin = vm.ViewManCtoWC(Vector3.zeroVector);
            Vector3 labelHeightPos = vm.ViewManCtoWC(Vector3.unitX);
            Vector3 labelHeight = vm.ViewManCtoWC(Vector3.unitY) - labelOrigin;
            Vector3 labelWidth = labelHeightPos - labelOrigin;

            if (labelHeight == null || labelWidth == null)
                return;
            
            if (tp.TextData.HAlign == HAlignment.Left && tp.TextData.VAlign == VAlignment.Bottom)
            {
                // labelPos is the lower-left corner: with labelPos (0,0), unit axes, szWidth 2 and
                // szHeight 5 the added points are (0,2), (5,2), (5,0), (0,0).
                int step1 = p2dBox.Points.Add(labelPos + (labelHeight * szWidth));
                int step2 = p2dBox.Points.Add(labelPos + (labelWidth * szHeight) + (labelHeight * szWidth));
                int step3 = p2dBox.Points.Add(labelPos + (labelWidth * szHeight));
                int step4 = p2dBox.Points.Add(labelPos);
            }

            else if (tp.TextData.HAlign == HAlignment.Left && tp.TextData.VAlign == VAlignment.Center)
            {
                // labelPos is the middle of the left edge; the walk starts half a height up, goes
                // round and returns to labelPos, hence five points.
                int step1 = p2dBox.Points.Add(labelPos + (labelHeight * (0.5 * szWidth)));
                int step2 = p2dBox.Points.Add(labelPos + (labelWidth * szHeight) + (labelHeight * (0.5 * szWidth)));
                int step3 = p2dBox.Points.Add(labelPos + (labelWidth * szHeight) - (labelHeight * (0.5 * szWidth)));
                int step4 = p2dBox.Points.Add(labelPos - (labelHeight * (0.5 * szWidth)));
                int step5 = p2dBox.Points.Add(labelPos);

            }

            else if (tp.TextData.HAlign == HAlignment.Left && tp.TextData.VAlign == VAlignment.Top)
            {
                // labelPos is the top-left corner; the box extends right and down.
                int step1 = p2dBox.Points.Add(labelPos + (labelWidth * szHeight));
                int step2 = p2dBox.Points.Add(labelPos + (labelWidth * szHeight) - (labelHeight * szWidth));
                int step3 = p2dBox.Points.Add(labelPos - (labelHeight * szWidth));
                int step4 = p2dBox.Points.Add(labelPos);
            }

            else if (tp.TextData.HAlign == HAlignment.Center && tp.TextData.VAlign == VAlignment.Top)
            {
                // labelPos is the middle of the top edge.
                int step1 = p2dBox.Points.Add(labelPos + (labelWidth * (0.5 * szHeight)));
                int step2 = p2dBox.Points.Add(labelPos + (labelWidth * (0.5 * szHeight)) - (labelHeight * szWidth));
                int step3 = p2dBox.Points.Add(labelPos - (labelWidth * (0.5 * szHeight)) - (labelHeight * szWidth));
                int step4 = p2dBox.Points.Add(labelPos - (labelWidth * (0.5 * szHeight)));
                int step5 = p2dBox.Points.Add(labelPos);

            }

            else if (tp.TextData.HAlign == HAlignment.Right && tp.TextData.VAlign == VAlignment.Top)
            {
                // labelPos is the top-right corner; the box extends left and down.
                int step1 = p2dBox.Points.Add(labelPos - (labelHeight * szWidth));
                int step2 = p2dBox.Points.Add(labelPos - (labelWidth * szHeight) - (labelHeight * szWidth));
                int step3 = p2dBox.Points.Add(labelPos - (labelWidth * szHeight));
                int step4 = p2dBox.Points.Add(labelPos);
            }

            else if (tp.TextData.HAlign == HAlignment.Right && tp.TextData.VAlign == VAlignment.Center)
            {
                // labelPos is the middle of the right edge.
                int step1 = p2dBox.Points.Add(labelPos - (labelHeight * (0.5 * szWidth)));
                int step2 = p2dBox.Points.Add(labelPos - (labelWidth * szHeight) - (labelHeight * (0.5 * szWidth)));
                int step3 = p2dBox.Points.Add(labelPos - (labelWidth * szHeight) + (labelHeight * (0.5 * szWidth)));
                int step4 = p2dBox.Points.Add(labelPos + (labelHeight * (0.5 * szWidth)));
                int step5 = p2dBox.Points.Add(labelPos);
            }

            else if (tp.TextData.HAlign == HAlignment.Right && tp.TextData.VAlign == VAlignment.Bottom)
            {
                // labelPos is the bottom-right corner; the box extends left and up.
                int step1 = p2dBox.Points.Add(labelPos - (labelWidth * szHeight));
                int step2 = p2dBox.Points.Add(labelPos - (labelWidth * szHeight) + (labelHeight * szWidth));
                int step3 = p2dBox.Points.Add(labelPos + (labelHeight * szWidth));
                int step4 = p2dBox.Points.Add(labelPos);
            }

            else if (tp.TextData.HAlign == HAlignment.Center && tp.TextData.VAlign == VAlignment.Bottom)
            {
                // labelPos is the middle of the bottom edge.
                int step1 = p2dBox.Points.Add(labelPos - (labelWidth * (0.5 * szHeight)));
                int step2 = p2dBox.Points.Add(labelPos - (labelWidth * (0.5 * szHeight)) + (labelHeight * szWidth));
                int step3 = p2dBox.Points.Add(labelPos + (labelWidth * (0.5 * szHeight)) + (labelHeight * szWidth));
                int step4 = p2dBox.Points.Add(labelPos + (labelWidth * (0.5 * szHeight)));
                int step5 = p2dBox.Points.Add(labelPos);
            }

            else if (tp.TextData.HAlign == HAlignment.Center && tp.TextData.VAlign == VAlignment.Center)
            {
                // With labelPos at the box centre the leader would end inside the box, so
                // labelLine is the box's bottom edge and the edge at index EdgeCount - 1 of
                // p2dBox, the leader into labelPos, is tested against it.
                Line3 labelLine = new Line3(labelPos - (labelWidth * (0.5 * szHeight)) - (labelHeight * (0.5 * szWidth)), labelPos + (labelWidth * (0.5 * szHeight)) - (labelHeight * (0.5 * szWidth)));
                IntersectionResult isResult = (new Line3(p2dBox.GetEdge(p2dBox.EdgeCount - 1))).Intersection(labelLine);
                if (isResult.IsIntersecting)
                {
                    // On a hit the anchor labelPos is replaced by the crossing point, so the
                    // leader stops on the bottom edge.
                    p2dBox.Points.RemoveAt(p2dBox.Points.Count - 1);
                    int step6 = p2dBox.Points.Add(isResult.Intersection3);
                }
                else
                {
                    // The leader does not cross the lower edge, so it ends at the first box corner.
                    p2dBox.Points.RemoveAt(p2dBox.Points.Count - 1);
                }
                // Corners run bottom-left, top-left, top-right, bottom-right; the closing point is
                // the crossing point or the bottom-left corner, so the box closes in either case.
                int step1 = p2dBox.Points.Add(labelPos - (labelWidth * (0.5 * szHeight)) - (labelHeight * (0.5 * szWidth)));
                int step2 = p2dBox.Points.Add(labelPos - (labelWidth * (0.5 * szHeight)) + (labelHeight * (0.5 * szWidth)));
                int step3 = p2dBox.Points.Add(labelPos + (labelWidth * (0.5 * szHeight)) + (labelHeight * (0.5 * szWidth)));
                int step4 = p2dBox.Points.Add(labelPos + (labelWidth * (0.5 * szHeight)) - (labelHeight * (0.5 * szWidth)));
                if (isResult.IsIntersecting)
                {
                    int step5 = p2dBox.Points.Add(isResult.Intersection3);
                }
                else
                {
                    int step5 = p2dBox.Points.Add(labelPos - (labelWidth * (0.5 * szHeight)) - (labelHeight * (0.5 * szWidth)));
                }

            }
        }
    }
}
