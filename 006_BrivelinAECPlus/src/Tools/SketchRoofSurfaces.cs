/*
 * Draws a roof's surfaces into a dynamic sketch control and colours each one by which roof section
 * it belongs to. RefreshRoofSurfaces builds the surface polygons, fits the world view to their XY
 * extent and adds one filled polygon per surface. When arrows are enabled, it also adds the black
 * marker polygon from CreateRoofSectionPoly. InitializeComponent, called from the constructor,
 * sets the default control and world size used until the first refresh.
 */
using System;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Sketches;
using Brivelin.CyGUI.Controls;
using Brivelin.CyCore;
using Brivelin.AECPlus.Tools;
using Brivelin.AECPlus;
using System.Drawing;
using System.Diagnostics;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.AECPlus.Elements;

namespace Brivelin.AECPlus.Tools
{
    public class SketchRoofSurfaces : SketchDynamic
    {
        #region 変数

        /// <summary>
        /// When true, RefreshRoofSurfaces draws the section marker on top of the surfaces.
        /// </summary>
        private bool mWithArrows = false;

        /// <summary>
        /// Fill for surfaces that match neither the left nor the right section.
        /// </summary>
        private Color mRoofSurfaceColor = Color.DarkRed;
        private Color mSectionSurfaceColor = Color.Red;
        private Color mOppoSectionSurfaceColor = Color.Firebrick;

        private Color mRoofLineColor = Color.Black;

        /// <summary>
        /// RefreshRoofSurfaces reads its own sectionExchanged argument, not this field.
        /// </summary>
        private bool mSectionExchanged = false;
        #endregion

        #region コンストラクタ

        public SketchRoofSurfaces()
        {
            this.InitializeComponent();
        }

        #endregion

        #region プロパティ

        public bool WithArrows
        {
            get { return mWithArrows; }
            set { mWithArrows = value; }
        }

        public Color RoofSurfaceColor
        {
            get { return mRoofSurfaceColor; }
            set { mRoofSurfaceColor = value; }
        }

        public Color SectionSurfaceColor
        {
            get { return mSectionSurfaceColor; }
            set { mSectionSurfaceColor = value; }
        }

        public Color OppoSectionSurfaceColor
        {
            get { return mOppoSectionSurfaceColor; }
            set { mOppoSectionSurfaceColor = value; }
        }

        public Color RoofLineColor
        {
            get { return mRoofLineColor; }
            set { mRoofLineColor = value; }
        }

        public bool SectionExchanged
        {
            get { return mSectionExchanged; }
            set { mSectionExchanged = value; }
        }
        #endregion

        #region パブリック メソッド

        /// <summary>
        /// Returns early, leaving the current picture untouched, when secLeft is null or no surface
        /// polygons can be built. Any exception thrown while building the picture is passed to
        /// Globals.ShowError.
        /// </summary>
        public void RefreshRoofSurfaces(Brivelin.AECPlus.Elements.Roof.BaseRoofShape roof, AECPlus.BatiRoof.Section secLeft, AECPlus.BatiRoof.Section secRight, bool sectionExchanged)
        {
            try
            {
                if (null == secLeft)
                    return;

                //JIRA-BR_045_A （右右屋根対応）
                Poly3List surfaces = Elements.Common.BatiUtils.CreateSufacePolys(roof);
                if (null == surfaces)
                    return;
                //JIRA-BR_045_A （右右屋根対応）

                BaseSketch = null;
                // Old primitives are removed only after both early-return checks pass.
                Clear(false);

                // The sentinels start far outside any real coordinate, so the first point replaces
                // all four bounds.
                Vector2 minPos = new Vector2(1e+99, 1e+99);
                Vector2 maxPos = new Vector2(-1e+99, -1e+99);

                foreach (GarmeZo.GarmeZoSurface surface in surfaces)
                {
                    foreach (Vector3 p in surface.Points)
                    {
                        minPos.x = Util.Min(minPos.x, p.x);
                        minPos.y = Util.Min(minPos.y, p.y);
                        maxPos.x = Util.Max(maxPos.x, p.x);
                        maxPos.y = Util.Max(maxPos.y, p.y);
                    }
                }

                // Only X and Y are used, so Z does not affect the view. For X from 2 to 10, the
                // origin X becomes 6 and the width 8 × 1.1 = 8.8, which leaves a 10% margin.
                double cx = (minPos.x + maxPos.x) * 0.5;
                double cy = (minPos.y + maxPos.y) * 0.5;
                WorldOrigin = new Vector2(cx, cy);

                WorldWidth = (maxPos.x - minPos.x) * 1.1;
                WorldHeight = (maxPos.y - minPos.y) * 1.1;

                foreach (GarmeZo.GarmeZoSurface surface in surfaces)
                {
                    // The owning section is found through the surface's crease and that crease's
                    // parent section.
                    Brivelin.AECPlus.BatiRoof.Section currentSection = (surface.Crease.CreaseDataReference as Brivelin.CyAEC.Elements.Roof.RoofCrease)
                        .ParentSection as Brivelin.AECPlus.BatiRoof.Section;

                    // With the exchange flag set, each surface is judged as its opposite section,
                    // which swaps the two highlight colours.
                    if (sectionExchanged)
                    {
                        if(null!=currentSection.OppoSection)
                            currentSection = currentSection.OppoSection;
                    }

                    // Sections are matched by their BaseObjectReference, so different Section
                    // instances for the same base object still match.
                    if (currentSection.BaseObjectReference == secLeft.BaseObjectReference)
                    {
                        SketchPolygon sp = new SketchPolygon(this, surface);
                        int n = AddPrimitive(sp);
                        sp.Filling.FillColor = SectionSurfaceColor;
                        sp.Filling.BackColor = SectionSurfaceColor;
                        sp.LineProps.LineColor = RoofLineColor;
                    }
                    else
                    {
                        if (null != secRight)
                        {
                            if (currentSection.BaseObjectReference == secRight.BaseObjectReference)
                            {
                                SketchPolygon sp = new SketchPolygon(this, surface);
                                int n = AddPrimitive(sp);
                                sp.Filling.FillColor = OppoSectionSurfaceColor;
                                sp.Filling.BackColor = OppoSectionSurfaceColor;
                                sp.LineProps.LineColor = RoofLineColor;
                            }
                            else
                            {
                                SketchPolygon sp = new SketchPolygon(this, surface);
                                int n = AddPrimitive(sp);
                                sp.Filling.FillColor = RoofSurfaceColor;
                                sp.Filling.BackColor = RoofSurfaceColor;
                                sp.LineProps.LineColor = RoofLineColor;
                            }
                        }
                        else
                        {
                            SketchPolygon sp = new SketchPolygon(this, surface);
                            int n = AddPrimitive(sp);
                            sp.Filling.FillColor = RoofSurfaceColor;
                            sp.Filling.BackColor = RoofSurfaceColor;
                            sp.LineProps.LineColor = RoofLineColor;
                        }
                    }
                }

                if (mWithArrows)
                {
                    // The marker polygon is added after all surfaces, so it is drawn over them.
                    Poly3 sectionPoly = CreateRoofSectionPoly(secLeft, secRight);
                    if (null != sectionPoly)
                    {
                        SketchPolygon sp = new SketchPolygon(this, sectionPoly);
                        AddPrimitive(sp);
                        sp.Filling.FillColor = Color.Black;
                        sp.Filling.BackColor = Color.Black;
                    }
                }

            }
            catch (Exception error)
            {
                Globals.ShowError(error);
            }
        }

        /// <summary>
        /// Returns null when the section is null, or when an exception occurs, in which case the
        /// stack trace is logged. With an opposite section, it returns a closed outline with
        /// pointed ends that spans the gap between the two reference edges. Without one, it returns
        /// a thin strip that starts at the section edge's midpoint.
        /// </summary>
        public static Poly3 CreateRoofSectionPoly(Brivelin.AECPlus.BatiRoof.Section section, Brivelin.AECPlus.BatiRoof.Section opposideSection)
        {
            try
            {
                if (null == section)
                    return null;

                Line3 baseLine = section.ReferenceEdge;
                if (null != opposideSection)
                {
                    Line3 oppoBaseLine = opposideSection.ReferenceEdge;

                    // p1 is the midpoint of this section's reference edge, and p2 is its
                    // perpendicular foot on the opposite edge.
                    Vector3 p1 = (baseLine.p1 + baseLine.p2) * 0.5;
                    Vector3 p2 = oppoBaseLine.PerpendicularPoint(p1);

                    // The outline is built in local coordinates along X from 0 to distance, then
                    // placed by this matrix made from p1 and p2.
                    Matrix34 matrix = Matrix34.FromTwoPoints(p1, p2);
                    double distance = p1.GetDistanceTo(p2);

                    // The head size scales with the span: for distance 5, ah = 0.5 and aH = 0.25,
                    // while n stays at 0.1.
                    double ah = distance / 10d;
                    double aH = ah / 2.0d;

                    double cx = 1.0;

                    double n = 0.1 * cx;
                    if (n <= 0.0) n = 0.01;

                    Poly3 arrow = new Poly3();
                    // For distance 5, the points are (0.5,0.1), (0.25,0.5), (0,0), (5,0),
                    // (4.75,0.5) and (4.5,0.1). This gives tips at both ends on the local X axis,
                    // with the shape lying on the positive-Y side.
                    int pi0 = arrow.Points.Add(new Vector3(ah * cx, n, 0.0));
                    int pi1 = arrow.Points.Add(new Vector3(aH * cx, ah * cx, 0.0));
                    int pi2 = arrow.Points.Add(new Vector3(0.0, 0.0, 0.0));
                    int pi3 = arrow.Points.Add(new Vector3(distance, 0.0, 0.0));
                    int pi4 = arrow.Points.Add(new Vector3(distance - aH * cx, ah * cx, 0.0));
                    int pi5 = arrow.Points.Add(new Vector3(distance - ah * cx, n, 0.0));
                    arrow.Closed = true;

                    arrow.Transform(new Matrix4(matrix));
                    return arrow;
                }
                else
                {
                    double baseLength = baseLine.p1.GetDistanceTo(baseLine.p2);

                    double w = baseLength / 3.0;

                    Vector3 basePoint = (baseLine.p1 + baseLine.p2) * 0.5;
                    // The guide line runs from the base edge's midpoint to the midpoint of a
                    // parallel line offset by 1.5.
                    Line3 oppoLine = baseLine.CreateParallel(1.5);

                    Vector3 oppoPoint = (oppoLine.p1 + oppoLine.p2) * 0.5;
                    Line3 guideLine = new Line3(basePoint, oppoPoint);

                    // Offsets of +0.02 and −0.02 give a strip 0.04 wide around the guide line.
                    Line3 rectLine1 = guideLine.CreateParallel(0.02);
                    Line3 rectLine2 = guideLine.CreateParallel(-0.02);

                    Poly3 poly = new Poly3();

                    // Line two is added in reverse order so the four corners go around the
                    // rectangle without crossing.
                    int pi0 = poly.Points.Add(rectLine1.p1);
                    int pi1 = poly.Points.Add(rectLine1.p2);
                    int pi2 = poly.Points.Add(rectLine2.p2);
                    int pi3 = poly.Points.Add(rectLine2.p1);
                    poly.Closed = true;
                    return poly;
                }
            }
            catch (Exception error)
            {
                Logging.Log(null, error.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }
        #endregion

        #region プライベート メソッド

        /// <summary>
        /// Sets up a 200 × 200 control with a 100 × 100 world that stays in use until
        /// RefreshRoofSurfaces refits it.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.AutoScroll = true;
            this.AutoScrollMinSize = new System.Drawing.Size(200, 200);
            this.Size = new System.Drawing.Size(200, 200);
            this.VirtualSize = new System.Drawing.Size(200, 200);
            this.WorldHeight = 100d;
            this.WorldWidth = 100d;
            this.ResumeLayout(false);

        }
        #endregion
    }
}
