/*
 * Collects two or three points for an ellipse guide and, once enough have arrived, turns them into
 * a BGuide placed in the document. Points are mapped into the plane of the view where the first
 * point was taken, so radii and rotation are measured in that plane. The first point fixes
 * startViewMap, and FinishElement reads that view's manager to choose between a view-specific
 * insertion and a plain insertion into the foil. After each finished ellipse the points are
 * cleared so the next one can start.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore.Guides;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.MeltaBex;

namespace Brivelin.CyCore.Guides
{
    public class GuideEllipseTool : Brivelin.CyCore.Tools.ToolEllipse
    {
        // -------
        // MEMBERS
        // -------
        private readonly GuideProperties lineProps;

        // ------------
        // CONSTRUCTORS
        // ------------

        public GuideEllipseTool(Document doc, BFoil foil, string undoText, int nPoints, ToolEllipse.EllipseType ellipseType, bool bDiameter)
            : base(doc, foil, undoText, null, ExclusiveMode.Exclusive, nPoints, ellipseType, bDiameter)
        {
            this.restrictToWorkingPlane = false;
            // Uses the application's registered guide properties when present, otherwise a fresh
            // default set.
            this.lineProps = Application.BaseProps.FindBaseProperties(typeof(BGuide), 0) as GuideProperties;
            if (this.lineProps == null)
                this.lineProps = new GuideProperties();
            Tool.EnsureVisibiliy(Application.ActiveView, typeof(BGuide));
            CreateDefaultCursor();
        }

        // --------------
        // HELPER METHODS
        // --------------

        private void FinishElement()
        {
            UpdateAllViews(ViewUpdateReason.ClearCursor);
            ViewMan2D sMan = this.startViewMap.ViewMan as ViewMan2D;

            // If the start view is not 2D, nothing is inserted, but the caller still clears the
            // points.
            if (sMan == null)
                return;

            bool viewSpecific = sMan.PrefersViewSpecific;

            // Points transformed by m2 are reduced to x and y for in-plane measurement; m2's ZAxis
            // is handed to every guide built below.
            Matrix4 m2 = sMan.ViewPlane.CreateInverseMatrix();

            switch (this.Type)
            {
                // Points[0] is the centre and the second point a corner of the bounding box, e.g.
                // plane points (0,0) and (4,3) give radii 4 and 3 with no rotation.
                case Brivelin.CyCore.Tools.ToolEllipse.EllipseType.TwoPointsRadius:

                    Vector2 t0 = new Vector2(Points[0].Transformed(m2));
                    Vector2 t1 = new Vector2(Points[1].Transformed(m2));

                    double dX1 = Math.Abs(t1.x - t0.x);
                    double dY1 = Math.Abs(t1.y - t0.y);

                    BGuide g = new BGuide(document, viewSpecific, GuideType.Ellipse, this.lineProps, Points[0], dX1, dY1, 0, m2.ZAxis);
                    // The created guide's IsViewSpecific picks the target: the start view map if
                    // set, otherwise the foil.
                    if (g.IsViewSpecific)
                        document.InsertExclusively(g, this.startViewMap, this.undoText);
                    else
                        document.Insert(g, this.foil, this.undoText);
                    break;

                case Brivelin.CyCore.Tools.ToolEllipse.EllipseType.TwoPointsDiameter:

                    // The two points are opposite corners and the centre is their midpoint, e.g.
                    // (0,0) and (4,2) give centre (2,1) and radii 2 and 1.
                    Vector3 m = Points[0].MidPoint(Points[1]);
                    Vector2 c0 = new Vector2(m.Transformed(m2));

                    Vector2 d0 = new Vector2(Points[1].Transformed(m2));

                    double dX2 = Math.Abs(d0.x - c0.x);
                    double dY2 = Math.Abs(d0.y - c0.y);

                    BGuide g2 = new BGuide(document, viewSpecific, GuideType.Ellipse, this.lineProps, m, dX2, dY2, 0, m2.ZAxis);
                    if (g2.IsViewSpecific)
                        document.InsertExclusively(g2, this.startViewMap, this.undoText);
                    else
                        document.Insert(g2, this.foil, this.undoText);
                    break;

                case Brivelin.CyCore.Tools.ToolEllipse.EllipseType.ThreePoints:

                    Vector2 p00 = new Vector2(Points[0].Transformed(m2));
                    Vector2 p11 = new Vector2(Points[1].Transformed(m2));
                    Vector2 p22 = new Vector2(Points[2].Transformed(m2));

                    // The first two points set one axis; the ellipse is rotated by that axis's
                    // angle and centred at its midpoint.
                    double angle = p11.Subtracted(p00).Angle;

                    Vector2 attachP2 = Vector2.MidPoint(p00, p11);

                    double a = p11.Subtracted(attachP2).Length;
                    // b is the straight distance from the centre to the third point, e.g. p00
                    // (0,0), p11 (4,0) and p22 (2,3) give angle 0, centre (2,0), a 2 and b 3.
                    double b = p22.Subtracted(attachP2).Length;

                    // The centre was found in plane coordinates, so it is mapped back with the
                    // inverse of m2 before building the guide.
                    Vector3 attachP3 = new Vector3(attachP2).Transformed(m2.Inverse());
                    BGuide g3 = new BGuide(document, viewSpecific, GuideType.Ellipse,  this.lineProps, attachP3, a, b, angle, m2.ZAxis);
                    if (g3.IsViewSpecific)
                        document.InsertExclusively(g3, this.startViewMap, this.undoText);
                    else
                        document.Insert(g3, this.foil, this.undoText);
                    break;
            }
        }

        // ---------------
        // INHERITED STUFF
        // ---------------


        public override Tool.Result OnMouseDown(object sender, System.Windows.Forms.MouseEventArgs e, IViewMapGeo viewMap)
        {
            // just to intercept the viewMap

            if (Count == 0)
            {
                // The first point uses the active view map rather than the one passed in, and
                // stores it as startViewMap.
                this.startViewMap =  Application.ActiveViewMap;
                return base.OnMouseDown(sender, e, this.startViewMap as IViewMapGeo);
            }
            else
            {
                return base.OnMouseDown(sender, e, viewMap);
            }
        }


        protected override Tool.Result TransferPoint(Vector3 point)
        {
            if (Count == 0)
            {
                this.startViewMap = Application.ActiveViewMap;
            }

            base.TransferPoint(point);

            // The base result is discarded; the tool always answers GoOn so it stays active for
            // further ellipses.
            if (Count >= this.NumberOfPoints)
            {
                // The tool is done, we can finish:
                FinishElement();
                Count = 0;
                Points.Clear();
            }

            return Tool.Result.GoOn;
        }
    }
}
