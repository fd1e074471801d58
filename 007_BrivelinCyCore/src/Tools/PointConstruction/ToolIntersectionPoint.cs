using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Cursors.PointConstruction;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;


namespace Brivelin.CyCore.Tools.PointConstruction
{
	/// <summary>
	/// Zum Aufbau eines Tools sind 2 Schritte notwendig
	///		Schritt 1: bestimmen welcher Punkt benötigt wird.
	///		Schritt 2: Mit diesem Punkt das eigentliche Tool-Verhalten durchführen.
	/// </summary>

    public class ToolIntersectionPoint : ToolTwoPoints
    {
        /// <summary>
        /// The tool that opened this one; it is kept only to be read back through ParentTool.
        /// </summary>
        private Tool parentTool;

        /// <summary>
        /// Konstruktor
        ///		Wird bei Done durch Push wieder auf den Stack gelegt und es wird refesht
        /// </summary>
        /// <param name="doc"></param>
        public ToolIntersectionPoint(Tool tool, Document doc, BFoil foil, string undoText)
            : base(doc, foil, undoText, null, Tool.ExclusiveMode.Nestable)
        {
            this.restrictToWorkingPlane = false;
            this.parentTool = tool;
            cursor = new CursorIntersectionPoint(this, CursorStandard.CursorType.CrossWire);
        }

        // ++++++++++++++++++++++++ sensOff
        protected override Tool.Result TransferPoint(Vector3 point)
        {
            this.UpdateAllViews(ViewUpdateReason.ClearCursor);
            currentPoint = point;

            CursorIntersectionPoint cursorIntersectionPoint = cursor as CursorIntersectionPoint;
            if (cursorIntersectionPoint == null)
            {
                return Tool.Result.Done;
            }
            if (this.count == 0)        // erste Gerade
            {
                // Without a snapped line the click is ignored and the tool waits in step 0.
                if (cursorIntersectionPoint.CurrentSnapLine != null)
                {
                    // The hovered line becomes the first line; later hovers are intersected
                    // against it.
                    cursorIntersectionPoint.FirstIntersectionLine = cursorIntersectionPoint.CurrentSnapLine;
                    this.count++;
                }
                return Tool.Result.GoOn;
            }
            else if (this.count == 1)    //Zweite Gerade/////////// sensOff
            {
                // IntersectionPoint is null while the hovered line is parallel to the first one or
                // no line is hovered, so such clicks are ignored.
                if (cursorIntersectionPoint.IntersectionPoint != null)
                {
                    // The result is the intersection, not the clicked position.
                    currentPoint = cursorIntersectionPoint.IntersectionPoint;
                    return Result.Point;
                }
            }
            return Result.GoOn;
        }


        /// <summary>
        /// sensOff
        /// Übernimmt die gefangene Linie und den Schnittpunkt mit der ersten Linie in den Cursor.
        /// </summary>
        /// <param name="viewMap"></param>

        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            // Aendert der Cursor seine Ebene ?
            if (viewMap != this.currentViewMap)
            {
                return;
            }
            ViewMap2D viewMap2D = viewMap as ViewMap2D;
            if (viewMap2D == null)
            {
                return;
            }
            CursorIntersectionPoint cursorIntersectionPoint = cursor as CursorIntersectionPoint;
            if (this.snapInfo != null && this.snapInfo.Count > 0)
            {
                if (this.snapInfo[0].Type == SnapData.SnapType.Line)
                {
                    if (this.count == 0)
                    {
                        cursorIntersectionPoint.CurrentSnapLine = this.snapInfo[0].SnapLine;
                        return;
                    }
                    else if (cursorIntersectionPoint.FirstIntersectionLine != null)
                    {
                        // IntersectLine writes its result into this vector.
                        Vector2 intersectionPoint = new Vector2();

                        // The tolerance sets how close to parallel two lines may be before they
                        // count as having no intersection.
                        if (this.snapInfo[0].SnapLine.IntersectLine(cursorIntersectionPoint.FirstIntersectionLine, 1.0000000000000002e-10, intersectionPoint) != Line2.IntersectLineResult.Parallels)
                        {
                            cursorIntersectionPoint.CurrentSnapLine = this.snapInfo[0].SnapLine;
                            // The 2D intersection is mapped into 3D model space, the form
                            // TransferPoint hands back.
                            cursorIntersectionPoint.IntersectionPoint = viewMap2D.ViewManCtoWorldC(intersectionPoint);
                            return;
                        }
                        else
                        {
                            // With parallel lines both values are cleared, so a click cannot take
                            // a stale intersection.
                            cursorIntersectionPoint.CurrentSnapLine = null;
                            cursorIntersectionPoint.IntersectionPoint = null;
                            return;
                        }
                    }
                    else
                    {
                        // Step 1 without a first line: the cursor state is left as it is.
                        return;
                    }
                }
            }
            // Nothing snapped, or not a line: any old line and intersection are cleared.
            if (cursorIntersectionPoint.CurrentSnapLine != null)
            {
                cursorIntersectionPoint.CurrentSnapLine = null;
                cursorIntersectionPoint.IntersectionPoint = null;
            }
        }

        public override void SetStatusbarText()
        {
            if (this.count == 0)
            {
                Application.StatusbarText = ResourceHelper.GetString(StringEnvironment.MESSAGEBOX_STATBAR_CO_ERSTEKURVE);
            }
            else if (count >= 1)
            {
                Application.StatusbarText = ResourceHelper.GetString(StringEnvironment.MESSAGEBOX_STATBAR_CO_ZWEITEKURVE);
            }
        }

        // +++++++++++++++++++++++++++++++++++++ sensOff +++++++++++++++++++++++++++++++++++

        public Tool ParentTool
        {
            get
            {
                return parentTool;
            }
        }
    }
}
