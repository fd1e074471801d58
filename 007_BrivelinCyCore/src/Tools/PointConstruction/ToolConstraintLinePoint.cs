/*
 * Nested tool that yields a point restricted to a line picked in a 2D view. The shared count field
 * is the step counter read by TransferPoint, ModifyCursorOnReplace and SetStatusbarText. With
 * lineOffset false, the first click turns the snapped view line into a world Line3, pushes it as a
 * ToolConstraintLine and jumps count from 0 to 2. With lineOffset true, the first click only fixes
 * the line; ModifyCursorOnReplace then moves the cursor's copy parallel to follow the mouse, and
 * the second click pushes that shifted line. The last click runs the point through
 * ToolConstraintStack and returns Result.Point.
 */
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

    public class ToolConstraintLinePoint : ToolTwoPoints
    {
        /// <summary>
        /// Returned by ParentTool; it is not used inside this class.
        /// </summary>
        private Tool parentTool;
        /// <summary>
        /// The world line that was last pushed onto the constraint stack.
        /// </summary>
        private Line3 constraintLine;
        /// <summary>
        /// Copied from lineOffset; true selects the path with a parallel shifted line, false pushes
        /// the snapped line itself on the first click.
        /// </summary>
        private bool visible;


        /// <summary>
        /// Konstruktor
        ///		Wird bei Done durch Push wieder auf den Stack gelegt und es wird refesht
        /// </summary>
        /// <param name="doc"></param>
        public ToolConstraintLinePoint(Tool tool, Document doc, BFoil foil, string undoText, bool lineOffset)
            : base(doc, foil, undoText, null, Tool.ExclusiveMode.Nestable)
        {
            this.restrictToWorkingPlane = false;
            this.parentTool = tool;
            this.visible = lineOffset;
            cursor = new CursorConstraintLinePoint(this, CursorStandard.CursorType.CrossWire);
        }

        // ++++++++++++++++++++++++ sensOff
        protected override Tool.Result TransferPoint(Vector3 point)
        {
            // The drawn cursor is cleared in all views before this step changes its state.
            this.UpdateAllViews(ViewUpdateReason.ClearCursor);
            currentPoint = point;

            CursorConstraintLinePoint cursorConstraintLinePoint = cursor as CursorConstraintLinePoint;
            // A cursor of another type ends the tool at once with Done.
            if (cursorConstraintLinePoint == null)
            {
                return Tool.Result.Done;
            }
            if (this.count == 0)        // erste Gerade
            {
                // With no snapped line or no current view map the click is ignored and GoOn is
                // returned, so the user can click again.
                if (cursorConstraintLinePoint.CurrentSnapLine != null && this.currentViewMap != null)
                {
                    ViewMap2D viewMap = currentViewMap as ViewMap2D;
                    if (viewMap != null)
                    {
                        // count becomes 1 here; on the lineOffset path the method stops at this
                        // point and keeps the cursor line for the offset step.
                        count++;
                        if (visible == false)       // sensOff
                        {
                            // The snap line is in view coordinates of the 2D map and is mapped to
                            // world coordinates before it becomes the constraint.
                            Vector3 pt1 = viewMap.ViewManCtoWorldC(cursorConstraintLinePoint.CurrentSnapLine.p1);
                            Vector3 pt2 = viewMap.ViewManCtoWorldC(cursorConstraintLinePoint.CurrentSnapLine.p2);

                            constraintLine = new Line3(pt1, pt2);
                            this.ToolConstraintStack.Push(new ToolConstraintLine(constraintLine, true));
                            // Clearing the cursor line and raising count a second time to 2 skips
                            // the offset step, so the next click goes straight to the constraint.
                            cursorConstraintLinePoint.CurrentSnapLine = null;
                            count++;
                        }
                    }
                }
            }
            else if (this.count == 1)    //Zweite Gerade/////////// sensOff
            {
                if (this.currentViewMap != null)
                {
                    ViewMap2D viewMap = currentViewMap as ViewMap2D;
                    if (viewMap != null)
                    {
                        // Here CurrentSnapLine is the line that ModifyCursorOnReplace has moved
                        // parallel to the mouse, so the pushed constraint is the offset line.
                        Vector3 pt1 = viewMap.ViewManCtoWorldC(cursorConstraintLinePoint.CurrentSnapLine.p1);
                        Vector3 pt2 = viewMap.ViewManCtoWorldC(cursorConstraintLinePoint.CurrentSnapLine.p2);

                        constraintLine = new Line3(pt1, pt2);
                        this.ToolConstraintStack.Push(new ToolConstraintLine(constraintLine, true));

                        cursorConstraintLinePoint.CurrentSnapLine = null;
                        count++;
                    }
                }
            }
            else if (this.count == 2)    // dritter Klick
            {
                if (this.ToolConstraintStack != null)
                {
                    // ConstrainPoint may change currentPoint by reference; that adjusted value is
                    // what comes back with Result.Point.
                    bool constrainedPoint = this.ToolConstraintStack.ConstrainPoint(this, ref currentPoint);
                }
                return Result.Point;
            }

            return Result.GoOn;
        }


        /// <summary>
        /// sensOff
        /// Übernimmt die gefangene Linie in den Cursor bzw. verschiebt sie mit dem aktuellen Punkt.
        /// </summary>
        /// <param name="viewMap"></param>

        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            // Once count reaches 2 the cursor line is no longer changed.
            if (this.count > 1)
            {
                return;
            }
            // Aendert der Cursor seine Ebene ?
            if (viewMap != this.startViewMap)
            {
                return;
            }
            ViewMap2D viewMap2D = viewMap as ViewMap2D;
            if (viewMap2D == null)
            {
                return;
            }
            // While count is 0 the cursor line mirrors the first snap hit when that hit is a line,
            // and is cleared when it is not.
            if (this.count == 0)
            {
                CursorConstraintLinePoint cursorConstraintLinePoint = cursor as CursorConstraintLinePoint;
                if (this.snapInfo != null)
                {
                    if (this.snapInfo.Count > 0)
                    {
                        if (this.snapInfo[0].Type == SnapData.SnapType.Line)
                        {
                            cursorConstraintLinePoint.CurrentSnapLine = this.snapInfo[0].SnapLine;
                            return;
                        }
                    }
                }
                if (cursorConstraintLinePoint.CurrentSnapLine != null)
                {
                    cursorConstraintLinePoint.CurrentSnapLine = null;
                    return;
                }
            }
            else
            {
                CursorConstraintLinePoint cursorConstraintLinePoint = cursor as CursorConstraintLinePoint;
                if (cursorConstraintLinePoint != null)
                {
                    if (cursorConstraintLinePoint.CurrentSnapLine != null)
                    {
                        // The line is moved by the vector from its foot point to the mouse.
                        // Example: the mouse maps to (5,3) and its foot on the line is (5,0), so
                        // diff is (0,3); the line stays parallel and now runs through the mouse.
                        Vector2 newCurrentPoint = viewMap2D.WorldCtoViewManC(currentPoint);

                        Vector2 lastPerpendicularPoint = cursorConstraintLinePoint.CurrentSnapLine.PerpendicularPoint(newCurrentPoint);

                        Vector2 diff = newCurrentPoint - lastPerpendicularPoint;
                        cursorConstraintLinePoint.CurrentSnapLine.Translate(diff);
                    }
                }
            }

        }


        /// <summary>
        /// One prompt per step; for any count above 2 the status bar text is left as it is.
        /// </summary>
        public override void SetStatusbarText()
        {
            if (this.count == 0)
            {
                Application.StatusbarText = ResourceHelper.GetString(StringEnvironment.MESSAGEBOX_STATBAR_CO_EINEKURVE);
            }
            else if (count == 1)
            {
                Application.StatusbarText = ResourceHelper.GetString(StringEnvironment.MESSAGEBOX_STATBAR_CO_ZWEITEKURVE);
            }
            else if (this.count == 2)
            {
                Application.StatusbarText = ResourceHelper.GetString(StringEnvironment.MESSAGEBOX_STATBAR_UT_POINT);
            }
        }


        // +++++++++++++++++++++++++++++++++++++ sensOff +++++++++++++++++++++++++++++++++++
        /// <summary>
        /// Der Aufrufer des Panels mit der Linie als Parameter
        /// </summary>
        public Tool ParentTool
        {
            get
            {
                return parentTool;
            }
        }

        public Line3 ConstraintLine
        {
            get
            {
                return this.constraintLine;
            }
            set
            {
                constraintLine = value;
            }
        }
    }
}
