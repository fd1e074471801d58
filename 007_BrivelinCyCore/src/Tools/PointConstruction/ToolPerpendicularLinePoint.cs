/*
 * Nested tool that restricts the next point to a line at right angles to a picked line. It derives
 * from Tool directly and keeps its own count, snapLine and constraintLine. At step 0,
 * ModifyCursorOnReplace copies a snapped view line into snapLine as a world line, and a click
 * replaces it with the perpendicular through the foot of the clicked point. At step 1,
 * ModifyCursorOnReplace slides that perpendicular along the picked line with the mouse; a click
 * fixes it at the current point and pushes it onto ToolConstraintStack. At step 2 the next click
 * returns Result.Point.
 */
using System;
using System.Collections.Generic;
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

    public class ToolPerpendicularLinePoint : Tool
    {
        private Tool parentTool;

        /// <summary>
        /// Step counter: 0 picks the line, 1 places the perpendicular, 2 takes the point.
        /// </summary>
        private int count;
        /// <summary>
        /// The line shown while picking; it is null when nothing is snapped and after step 1.
        /// </summary>
        private Line3 snapLine;
        /// <summary>
        /// Holds the picked line during step 1 and the pushed perpendicular afterwards.
        /// </summary>
        private Line3 constraintLine;

        /// <summary>
        /// Konstruktor
        ///		Wird bei Done durch Push wieder auf den Stack gelegt und es wird refesht
        /// </summary>
        /// <param name="doc"></param>
        public ToolPerpendicularLinePoint(Tool tool, Document doc, BFoil foil, string undoText)
            : base(doc, foil, undoText, null, Tool.ExclusiveMode.Nestable)
        {
            this.restrictToWorkingPlane = false;
            this.parentTool = tool;
            cursor = new CursorPerpendicularLinePoint(this, CursorStandard.CursorType.CrossWire);
        }

        // ++++++++++++++++++++++++ sensOff
        protected override Tool.Result TransferPoint(Vector3 point)
        {
            // The base result is not used; the steps below decide the return value.
            Tool.Result test = base.TransferPoint(point);

            if (this.count == 0)        // erste Gerade
            {
                // With no snapped line the click falls through to GoOn and count stays 0.
                if (this.snapLine != null)
                {
                    ViewMap2D viewMap = this.currentViewMap as ViewMap2D;
                    if (viewMap == null)
                    {
                        viewMap = currentViewMap as ViewMap2D;
                        if (viewMap == null)
                        {
                            return Tool.Result.GoOn;
                        }
                    }
                    ViewMan2D viewMan = viewMap.ViewMan as ViewMan2D;
                    if (viewMan == null)
                    {
                        return Result.GoOn;
                    }
                    this.constraintLine = this.snapLine;

                    // pt1 is the foot of the clicked point on the picked line. pt2 is the cross
                    // product of the view plane normal and the line direction, a vector in the
                    // view plane at right angles to the line. Example: the line runs along x in a
                    // view whose normal is z; z × x = y, so the new line runs from the foot toward
                    // +y.
                    Vector3 pt1 = this.constraintLine.PerpendicularPoint(point);
                    Vector3 pt2 = Vector3.CrossProduct(viewMan.ViewPlane.Normal, this.constraintLine.GetDirection(true));
                    Vector3 pt3 = pt1 + pt2;

                    this.snapLine = new Line3(pt1, pt3);
                    // The cursor is redrawn at once, so the perpendicular shows before the mouse
                    // moves.
                    this.UpdateAllViews(ViewUpdateReason.DrawCursor);
                    this.count++;
                    return Result.GoOn;
                }
            }
            else if (this.count == 1 && this.snapLine != null)    //Fläche/Kurve
            {
                if (this.currentViewMap is ViewMap2D || this.currentViewMap is ViewMap2D)
                {
                    // The perpendicular is moved by the vector from its foot of currentPoint to
                    // currentPoint, so it passes through currentPoint. It then becomes the
                    // constraint, and snapLine is cleared.
                    Vector3 perpendicularPoint = this.snapLine.PerpendicularPoint(this.currentPoint);
                    this.snapLine.Translate(this.currentPoint - perpendicularPoint);
                    this.constraintLine = this.snapLine;
                    this.snapLine = null;

                    // The fixed perpendicular is pushed as a ToolConstraintLine, and count moves
                    // to the point step.
                    this.ToolConstraintStack.Push(new ToolConstraintLine(constraintLine, true));
                    this.count++;
                }
            }
            else if (this.count == 2)
            {
                // At step 2 the click returns Result.Point.
                return Result.Point;
            }

            return Result.GoOn;
        }


        /// <summary>
        /// sensOff
        /// Übernimmt die gefangene Linie als Fanglinie bzw. verschiebt die Senkrechte mit dem aktuellen Punkt.
        /// </summary>
        /// <param name="viewMap"></param>

        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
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
            // While count is 0, snapLine mirrors the first snap hit when it is a line and is
            // cleared when it is not.
            if (this.count == 0)
            {
                if (this.snapInfo != null)
                {
                    if (this.snapInfo.Count > 0)
                    {
                        if (this.snapInfo[0].Type == SnapData.SnapType.Line)
                        {
                            Line2 snapLine = this.snapInfo[0].SnapLine;
                            this.snapLine = new Line3(viewMap2D.ViewManCtoWorldC(snapLine.p1), viewMap2D.ViewManCtoWorldC(snapLine.p2));
                            return;
                        }
                    }
                }
                if (this.snapLine != null)
                {
                    this.snapLine = null;
                    return;
                }
            }
            else if (this.count == 1 && this.snapLine != null && this.constraintLine != null)
            {
                // Only motion along the picked line moves the perpendicular. Example: the picked
                // line is the x axis, the last point is (1,5,0) and the current point is (3,7,0);
                // the feet are (1,0,0) and (3,0,0), so the line moves by (2,0,0) and stays at
                // right angles.
                Vector3 lastPerpendicularPoint = this.constraintLine.PerpendicularPoint(this.lastCurrentPoint);
                Vector3 diffpt = this.constraintLine.PerpendicularPoint(this.currentPoint) - lastPerpendicularPoint;
                this.snapLine.Translate(diffpt);
            }
        }

        /// <summary>
        /// One prompt per step; for any count above 2 the status bar text is left as it is.
        /// </summary>
        public override void SetStatusbarText()
        {
            if (this.count == 0)
            {
                Application.StatusbarText = ResourceHelper.GetString(StringEnvironment.MESSAGEBOX_STATBAR_LI_ALTEGERADE);
            }
            else if (this.count == 1)
            {
                Application.StatusbarText = ResourceHelper.GetString(StringEnvironment.MESSAGEBOX_STATBAR_LI_ALTEGERADEBESTAETIGEN);
            }
            else if (this.count == 2)
            {
                Application.StatusbarText = ResourceHelper.GetString(StringEnvironment.MESSAGEBOX_STATBAR_UT_POINT);
            }
        }

        // +++++++++++++++++++++++++++++++++++++ sensOff +++++++++++++++++++++++++++++++++++

        public virtual int Count
        {
            get
            {
                return this.count;
            }
        }
        public Line3 SnapLine
        {
            get
            {
                return this.snapLine;
            }
            set
            {
                snapLine = value;
            }
        }
        public Tool ParentTool
        {
            get
            {
                return this.parentTool;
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
