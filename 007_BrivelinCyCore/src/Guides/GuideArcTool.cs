/*
 * Places arc guides from the points gathered by the base arc tool. Each full set of points becomes
 * a BGuide shaped by the current ArcType, and it is inserted into the start view map when
 * view-specific or into the foil otherwise. The start view map is fixed on the first point. Its
 * view manager supplies both the view-specific preference and the transform used for view-plane
 * math. After each insertion the point list is cleared, so the tool keeps accepting new arcs.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.DalraVel;

namespace Brivelin.CyCore.Guides {
    public class GuideArcTool : ToolArc {
        private readonly GuideProperties guideProperties;
        public GuideArcTool(Document doc, BFoil foil, string undoText, int nPoints, ArcType arcType, bool ac) : base(doc, foil, undoText, null, ExclusiveMode.Exclusive, nPoints, arcType, ac) {
            restrictToWorkingPlane = false;
            // Guide defaults come from the application's registered base properties for BGuide; a
            // fresh GuideProperties is used when none are registered.
            guideProperties = (GuideProperties)Application.BaseProps.FindBaseProperties(typeof(BGuide), 0);
            if (guideProperties == null) { guideProperties = new GuideProperties(); }
            EnsureVisibiliy(Application.ActiveView, typeof(BGuide));
            CreateDefaultCursor();
        }
        /// <summary>
        /// Builds and inserts one guide from Points; does nothing when the start view manager is
        /// not a ViewMan2D.
        /// </summary>
        private void InsertGuide() {
            UpdateAllViews(ViewUpdateReason.ClearCursor);

            var viewMan = startViewMap.ViewMan as ViewMan2D;
            if (viewMan == null) { return; }

            bool viewSpecific = viewMan.PrefersViewSpecific;
            var transform = viewMan.Transform;

            ArcType arcType = Type;
            switch (arcType) {
                case ArcType.ThreePointsDiameter: {
                        // Points[0] and Points[1] span a diameter: the center is their midpoint
                        // and the radius half their distance; Points[1] and Points[2] are passed
                        // as the last two points.
                        var c = Points[0].MidPoint(Points[1]);
                        var r = c.GetDistanceTo(Points[1]);
                        var arc = new BGuide(document, viewSpecific, GuideType.Arc, guideProperties, c, r, r, Points[1], Points[2], transform.ZAxis);
                        // View-specific guides go only into the start view map, all others into
                        // the foil, both under undoText.
                        if (arc.IsViewSpecific) { document.InsertExclusively(arc, startViewMap, undoText); }
                        else { document.Insert(arc, foil, undoText); }
                        break;
                    }
                case ArcType.ThreePointsRadius: {
                        if (ArcCircle) {
                            // Circular arc around Points[0] with radius equal to its distance to
                            // Points[1]; here Points[2] is passed before Points[1], the reverse of
                            // the diameter case.
                            double r = Points[0].GetDistanceTo(Points[1]);
                            var arc = new BGuide(document, viewSpecific, GuideType.Arc, guideProperties, Points[0], r, r, Points[2], Points[1], transform.ZAxis);
                            if (arc.IsViewSpecific) { document.InsertExclusively(arc, startViewMap, undoText); }
                            else { document.Insert(arc, foil, undoText); }
                        }
                        else {
                            // Elliptical case: the two radii are the view-plane x and y offsets
                            // between Points[0] and Points[1], e.g. (0,0) and (3,-4) give xr=3,
                            // yr=4.
                            Vector2 pt1 = new Vector2(Points[0].Transformed(transform));
                            Vector2 pt2 = new Vector2(Points[1].Transformed(transform));

                            var xr = Util.Abs(pt2.x - pt1.x);
                            var yr = Util.Abs(pt2.y - pt1.y);

                            var arc = new BGuide(document, viewSpecific, GuideType.Arc, guideProperties, Points[0], xr, yr, Points[2], Points[1], transform.ZAxis);
                            if (arc.IsViewSpecific) { document.InsertExclusively(arc, startViewMap, undoText); }
                            else { document.Insert(arc, foil, undoText); }
                        }
                        break;
                    }
                case ArcType.ThreePoints: {
                        // Finds the circle center in the view plane by intersecting the
                        // perpendicular bisectors of pt1-pt2 and pt2-pt3, each given by its
                        // midpoint and a point 5 units along the perpendicular.
                        Vector2 pt1 = new Vector2(Points[0].Transformed(transform));
                        Vector2 pt2 = new Vector2(Points[1].Transformed(transform));
                        Vector2 pt3 = new Vector2(Points[2].Transformed(transform));
                        var n1 = Vector2.MidPoint(pt1, pt2);
                        var np1 = pt2.SubtractNormalized(pt1).Perpendiculared();
                        var li1 = n1.AddedToPoint(5.0, np1);
                        var n2 = Vector2.MidPoint(pt2, pt3);
                        var np2 = pt3.SubtractNormalized(pt2).Perpendiculared();
                        var li2 = n2.AddedToPoint(5.0, np2);

                        var lir = Intersection2.IntersectionTwoLines(n1, li1, n2, li2);
                        // If the bisectors do not meet, no guide is inserted.
                        if (lir.Hit) {
                            // The 2D center is lifted to 3D and mapped back to world by the
                            // inverse transform; the radius is then measured to Points[2] in world
                            // space.
                            Vector3 cen = new Vector3(lir.IntersectionPoint).Transformed(transform.Inverse());
                            var r = cen.GetDistanceTo(Points[2]);
                            // The side of pt3 relative to pt1→pt2 sets the order of Points[0] and
                            // Points[1], which are swapped when pt3 lies on the left.
                            if (pt3.OnLeftSide(pt1, pt2)) {
                                var arc = new BGuide(document, viewSpecific, GuideType.Arc, guideProperties, cen, r, r, Points[1], Points[0], transform.ZAxis);
                                if (arc.IsViewSpecific) { document.InsertExclusively(arc, startViewMap, undoText); }
                                else { document.Insert(arc, foil, undoText); }
                            }
                            else {
                                var arc = new BGuide(document, viewSpecific, GuideType.Arc, guideProperties, cen, r, r, Points[0], Points[1], transform.ZAxis);
                                if (arc.IsViewSpecific) { document.InsertExclusively(arc, startViewMap, undoText); }
                                else { document.Insert(arc, foil, undoText); }
                            }
                        }
                        break;
                    }
            }
        }

        /// <summary>
        /// The first click goes to the active view map, which becomes startViewMap, instead of the
        /// map the event came from.
        /// </summary>
        public override Tool.Result OnMouseDown(object sender, MouseEventArgs e, IViewMapGeo viewMap) {
            if (Count == 0) {
                startViewMap = Application.ActiveViewMap;
                return base.OnMouseDown(sender, e, startViewMap as IViewMapGeo);
            }
            else {
                return base.OnMouseDown(sender, e, viewMap);
            }
        }

        protected override Tool.Result TransferPoint(Vector3 point) {
            if (Count == 0) { // first input
                // Sets startViewMap on the first point as well, whichever path delivered it.
                startViewMap = Application.ActiveViewMap;
            }
            Result res = base.TransferPoint(point);
            // After the last required point, inserts the guide and resets Count and Points so the
            // next guide starts fresh; the base result is discarded and GoOn is always returned.
            if (Count >= NumberOfPoints) {
                InsertGuide();
                Count = 0;
                Points.Clear();
            }
            return Result.GoOn;
        }
    }
}
