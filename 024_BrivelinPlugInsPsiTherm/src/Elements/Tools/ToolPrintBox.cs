/*
 * Collects rectangle points through the base rectangle tool and turns each finished rectangle into
 * a single print box element in the current 2D view. When the base reports CleanedUp, FinishRect
 * builds the four corners, either as opposite corners or as an edge plus an extrusion point. It
 * rejects boxes with a zero-length side, replaces any print box already in the view foil, and
 * inserts the new one. The collected points are then cleared so that the next rectangle starts
 * fresh. Properties exposes the fill settings that every box is created with.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath.Geo3D;
using System.Windows.Forms;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools {
    public class ToolPrintBox : ToolRectangle {

        /// <summary>
        /// Fill settings shared by every print box this tool creates; if none are stored, a
        /// solid-fill default is used.
        /// </summary>
        private Filled2DProperties rectProps;

        public ToolPrintBox(Document doc, BFoil foil, string undoText, int nPoints, RectType rectType)
            : base(doc, foil, undoText, null, Tool.ExclusiveMode.Standard, nPoints, rectType) {
            restrictToWorkingPlane = false;
            rectProps = (Filled2DProperties)Application.BaseProps.FindBaseProperties(typeof(PsiPrintBoxElement), 0, typeof(Filled2DProperties));
            if (rectProps == null)
                rectProps = new Filled2DProperties(typeof(PsiPrintBoxElement), 0, Filled2DType.SolidFill);
            CreateDefaultCursor(false);
        }


        /// <summary>
        /// A new list holding only rectProps is built on each read.
        /// </summary>
        public override BasePropertiesCollList Properties {
            get {
                BasePropertiesCollList props = new BasePropertiesCollList();
                int i = props.Add(rectProps);
                return props;
            }
        }

        protected override Result TransferPoint(Vector3 point) {
            // Once the base reports CleanedUp, the box is built, then Points is cleared and Count
            // is reset to 0 so the next pick starts a new rectangle; Continued is returned in
            // every case.
            Result retVal = base.TransferPoint(point);
            if (retVal == Result.CleanedUp) {
                bool ret = FinishRect();
                Points.Clear();
                Count = 0;
            }
            return Result.Continued;
        }

        protected virtual PsiPrintBoxElement CreateBaseRect(bool viewSpecific, Vector3 p1, Vector3 p2, Vector3 p3, Vector3 p4, bool showUserMessage) {

            // The sides from p1 to p2 and from p1 to p4 are checked. Example: corners (0,0) and
            // (0,4) give p4 equal to p1, so dis14 is 0 and null is returned.
            double dis12 = p1.GetDistanceTo(p2);
            double dis14 = p1.GetDistanceTo(p4);
            if (Util.NearZero(dis12) || Util.NearZero(dis14)) {
                if (showUserMessage)
                    MessageBox.Show(null, ResourceHelper.GetString("Cursor.RectProperty.TwoPointsMatch.msg"), ResourceHelper.GetString("Cursor.RectProperty.TwoPointsMatch.title"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                return null;
            } else {
                return new PsiPrintBoxElement(document, viewSpecific, p1, p2, p3, p4, rectProps);
            }
        }

        private bool FinishRect() {
            try {
                // The view manager comes from the current view map, while insertion below uses
                // startViewMap.
                ViewMan2D viewMan = currentViewMap.ViewMan as ViewMan2D;
                if (viewMan == null)
                    return false;
                // Any existing print box is removed once the new box is valid; a failing removal is
                // ignored so the new box is still inserted.
                PsiPrintBoxElement oldPrintBox = PsiPrintBoxElement.Find(currentViewMap.ViewFoil);

                bool viewSpecific = viewMan.PrefersViewSpecific;

                viewMan.ViewVisibilities.SetBaseObjectTypeVisible(typeof(PsiPrintBoxElement));

                // Type decides how the four corners are derived from the collected points.
                switch (Type) {


                    case RectType.CornerBased:
                        // The two picks are opposite corners, completed as an axis-aligned
                        // rectangle in view coordinates; example: (0,0) and (4,3) give (0,3) and
                        // (4,0), and all four corners are then mapped back to world coordinates.
                        Vector2 point1 = new Vector2(viewMan.WCtoViewManC(this.Points[0]));
                        Vector2 point3 = new Vector2(viewMan.WCtoViewManC(this.Points[1]));
                        Vector2 point2 = new Vector2(point1.x, point3.y);
                        Vector2 point4 = new Vector2(point3.x, point1.y);
                        Vector3 p1 = viewMan.ViewManCtoWC(new Vector3(point1));
                        Vector3 p2 = viewMan.ViewManCtoWC(new Vector3(point2));
                        Vector3 p3 = viewMan.ViewManCtoWC(new Vector3(point3));
                        Vector3 p4 = viewMan.ViewManCtoWC(new Vector3(point4));
                        PsiPrintBoxElement rectPrintBox = CreateBaseRect(viewSpecific, p1, p2, p3, p4, true);
                        if (rectPrintBox == null) {
                            return false;
                        }
                        RemoveOldPrintBox(oldPrintBox);
                        //insert the rect into the document
                        if (rectPrintBox.IsViewSpecific)
                            document.InsertExclusively(rectPrintBox, startViewMap, undoText);
                        else
                            document.Insert(rectPrintBox, foil, undoText);
                        return true;

                    case RectType.Extrude:
                        // The first two picks form one edge, and the third pick's offset from that
                        // edge's line gives the other side. Example: (0,0,0), (4,0,0), (1,3,0)
                        // with foot (1,0,0) give transVec (0,3,0), so the corners are (4,3,0) and
                        // (0,3,0).
                        Line3 directionLine = new Line3(this.Points[0], this.Points[1]);
                        Vector3 intersection = directionLine.PerpendicularPoint(this.Points[2]);
                        Vector3 transVec = this.Points[2] - intersection;
                        Vector3 p3_ = this.Points[1] + transVec;
                        Vector3 p4_ = this.Points[0] + transVec;
                        PsiPrintBoxElement rectPrintBox_ = CreateBaseRect(viewSpecific, this.Points[0], this.Points[1], p3_, p4_, true);
                        if (rectPrintBox_ == null) {
                            return false;
                        }
                        RemoveOldPrintBox(oldPrintBox);
                        //insert the rect into the document
                        if (rectPrintBox_.IsViewSpecific)
                            document.InsertExclusively(rectPrintBox_, startViewMap, undoText);
                        else
                            document.Insert(rectPrintBox_, foil, undoText);
                        return true;

                    default:
                        // Any other rectangle type inserts nothing and reports failure.
                        return false;
                }
            }
            catch (Exception ex) {
                // Any exception ends the attempt; only its stack trace is logged, at debug level,
                // and false is returned.
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                return false;
            }
        }

        /// <summary>
        /// A null argument means no print box was found in the view foil.
        /// </summary>
        private void RemoveOldPrintBox(PsiPrintBoxElement oldPrintBox) {
            if (oldPrintBox != null) {
                try {
                    document.Remove(oldPrintBox);
                }
                catch {
                }
            }
        }
    }
}
