/*
 * Places circle guides from points gathered by the base circle tool. Once NumberOfPoints points
 * are in, the CircleType decides the center and radius. The BGuide goes into the start view map
 * when view-specific, or into the foil otherwise. OnMouseDown binds the first click to the active
 * view map as startViewMap, whose view manager supplies the view-specific preference, the
 * transform's Z axis and the view coordinates for the rectangle case. The point list is cleared
 * after each insertion, so the tool keeps accepting new circles.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.DalraVel;

namespace Brivelin.CyCore.Guides {
    public class GuideCircleTool : ToolCircle {
        private readonly GuideProperties guideProperties;
        public GuideCircleTool(Document doc, BFoil foil, string undoText, int nPoints, CircleType circleType, bool bDiameter) : base(doc, foil, undoText, null, ExclusiveMode.Exclusive, nPoints, circleType, bDiameter) {
            restrictToWorkingPlane = false;
            guideProperties = (GuideProperties)Application.BaseProps.FindBaseProperties(typeof(BGuide), 0);
            if (guideProperties == null) { guideProperties = new GuideProperties(); }
            EnsureVisibiliy(Application.ActiveView, typeof(BGuide));
            CreateDefaultCursor();
        }

        /// <summary>
        /// Builds one guide from Points and returns without inserting when startViewMap's manager
        /// is not a ViewMan2D.
        /// </summary>
        private void InsertGuide() {
            UpdateAllViews(ViewUpdateReason.ClearCursor);

            
            var viewMan = startViewMap.ViewMan as ViewMan2D;
            if (viewMan == null) { return; }

            bool viewSpecific = viewMan.PrefersViewSpecific;
            var transform = viewMan.Transform;
            
            CircleType circleType = Type;
            switch (circleType) {
                case CircleType.TwoPointsRadius: {
                        // Points[0] is the center and Points[1] lies on the circle.
                        var r = Points[0].GetDistanceTo(Points[1]);
                        var circle = new BGuide(document, viewSpecific, GuideType.Circle, guideProperties, Points[0], r, transform.ZAxis);
                        if (circle.IsViewSpecific) { document.InsertExclusively(circle, startViewMap, undoText); }
                        else { document.Insert(circle, foil, undoText); }
                        break;
                    }
                case CircleType.TwoPointsDiameter: {
                        // Points[0] and Points[1] span a diameter: the center is the midpoint and
                        // the radius half their distance.
                        var c = Points[0].MidPoint(Points[1]);
                        var r = c.GetDistanceTo(Points[1]);
                        var circle = new BGuide(document, viewSpecific, GuideType.Circle, guideProperties, c, r, transform.ZAxis);
                        if (circle.IsViewSpecific) { document.InsertExclusively(circle, startViewMap, undoText); }
                        else { document.Insert(circle, foil, undoText); }
                        break;
                    }
                case CircleType.ThreePoints: {
                        // C and D are read back after the call as two corners, and the circle is
                        // centered between them with radius half their x-distance: C=(0,0),
                        // D=(6,6) gives center (3,3), r=3. Points are used as plain Vector2
                        // values, without the view transform, and nothing is inserted when the
                        // call returns false.
                        Vector2 C = new Vector2(), D = new Vector2();
                        Vector2 v1 = new Vector2(Points[2]);
                        bool b = GetCornersFromThreePoints(v1, new Vector2(Points[0]), new Vector2(Points[1]), C, D);
                        if (b) {
                            var p = Vector2.MidPoint(C, D);
                            var m = new Vector3(p);
                            var r = Util.Abs(D.x - C.x) / 2.0;
                            var circle = new BGuide(document, viewSpecific, GuideType.Circle, guideProperties, m, r, transform.ZAxis);
                            if (circle.IsViewSpecific) { document.InsertExclusively(circle, startViewMap, undoText); }
                            else { document.Insert(circle, foil, undoText); }
                        }
                        break;
                    }
                case CircleType.TwoPointsRectangle: {
                        // The center is the world midpoint of the corners, and the radius is the
                        // smaller half-side in view-manager coordinates, so the circle fits the
                        // rectangle: a0=(0,0), a1=(8,4) gives xr=4, yr=2, r=2.
                        var p = Points[0].MidPoint(Points[1]);
                        var a0 = viewMan.WCtoViewManC(Points[0]);
                        var a1 = viewMan.WCtoViewManC(Points[1]);
                        var yr = Util.Abs(a1.y - a0.y) / 2.0;
                        var xr = Util.Abs(a1.x - a0.x) / 2.0;
                        var r = yr;
                        if (xr < yr) { r = xr; }
                        var circle = new BGuide(document, viewSpecific, GuideType.Circle, guideProperties, p, r, transform.ZAxis);
                        if (circle.IsViewSpecific) { document.InsertExclusively(circle, startViewMap, undoText); }
                        else { document.Insert(circle, foil, undoText); }
                        break;
                    }
            }
        }


        /// <summary>
        /// The first click is taken in the active view map, which becomes startViewMap for the
        /// whole circle.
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
            Result res = base.TransferPoint(point);
            // When the last point arrives, the guide is inserted and Count and Points reset; GoOn
            // is always returned, whatever the base result.
            if (Count >= NumberOfPoints) {
                InsertGuide();
                Count = 0;
                Points.Clear();
            }
            return Result.GoOn;
        }
    }
}
