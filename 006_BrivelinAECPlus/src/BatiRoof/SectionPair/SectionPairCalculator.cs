/*
 * Computes and draws a 2D cross-section of a pair of opposite roof sections into a SketchDynamic.
 * The left section is drawn unmirrored and the right one mirrored. CreateSectionPair is the entry
 * point: it clears the sketch and stores the highlight indices. In dormer mode it also builds and
 * computes a calculator for the parent roof. It then runs ComputeSection, draws the parent's back
 * section, draws the pair with DrawSectionPair and zooms. ComputeSection sizes the creases first,
 * either by intersecting the two last rafter lines or, for a lone section, from crease surfaces;
 * every drawing step then reads those sizes. Each element passes through a protected virtual Draw*
 * hook that ends in DrawPrimitive, so a subclass can change how any element is rendered.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Sketches;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.BatiRoof.SectionPair
{

    /// <summary>
    /// Holds the two sections, the roof they come from and the sketch they are drawn into; all of
    /// these are public fields that callers and subclasses read and write between calls.
    /// </summary>
    public class SectionPairCalculator
    {
        /// <summary>
        /// Left section; the three-argument constructor and InitSectionPairData set its Mirroring
        /// to false. DrawSectionPair, ComputeSection(parent) and DormerOffsetX dereference it
        /// without a null check.
        /// </summary>
        public Section mSecLeft;
        /// <summary>
        /// Right section, marked Mirroring = true, so every shape built for it goes through
        /// PairMath.MirroringHor with its MirrorPosition.
        /// </summary>
        public Section mSecRight;
        /// <summary>
        /// Section of the roof the dormer sits on. When it is null, DormerOffsetX is 0 and
        /// CreateParentRoofSection returns null.
        /// </summary>
        public Section mDormerParentSection;
        /// <summary>
        /// Roof searched by NeedComputeSurfaces and GetHipSectionWidth. The three-argument
        /// constructor sets it to the same object as mTheParentRoofRef; the copy constructor sets
        /// it to a CloneWithChildren result.
        /// </summary>
        public BaseRoofShape mTheRoofBuffer;
        /// <summary>
        /// Roof passed in or copied from the source calculator; the copy constructor clones it into
        /// mTheRoofBuffer.
        /// </summary>
        public BaseRoofShape mTheParentRoofRef;
        /// <summary>
        /// Dormer mode: it shifts the left section by DormerOffsetX, skips the front ceiling,
        /// forces walls to be drawn transparent and lets CreateParentRoofSection build a parent
        /// calculator.
        /// </summary>
        public bool mDormerWithShed;
        public Vector2 mDormerOffset;
        public bool mSectionExchanged;
        /// <summary>
        /// ComputeSection sets this to true first. Only the single-section path overwrites it with
        /// the result of NeedComputeSurfaces.
        /// </summary>
        public bool mNeedComputeSurfaces;
        /// <summary>
        /// When true, NeedComputeSurfaces returns false, DrawSection adds the left ridge purlin,
        /// and ComputeSection ends by recomputing the left ridge purlin with argument true.
        /// </summary>
        public bool mSetStandards;
        /// <summary>
        /// Every primitive lands in this sketch. CreateCreasePitch later searches it for rafter
        /// polygons, and UpdateSketchDynamic copies its items into another sketch.
        /// </summary>
        public SketchDynamic sketchDynamic = new SketchDynamic();
        /// <summary>
        /// Height of the ceiling band that is drawn below y = 0 in section coordinates.
        /// </summary>
        public double mCeilingHeight = 0.25;
        /// <summary>
        /// Index of the left crease to draw last in Yellow; -1 means no crease is highlighted.
        /// </summary>
        public int mLeftHighlightedIndex = -1;
        /// <summary>
        /// Same as mLeftHighlightedIndex, but for the right (mirrored) section.
        /// </summary>
        public int mRightHighlightedIndex = -1;
        /// <summary>
        /// When true, the single-section path of ComputeSection takes the auto section width from
        /// the crease surfaces through GetHipSectionWidth.
        /// </summary>
        public bool mGetHipSectionWidthFromSurface = true;

        /// <summary>
        /// Leaves every section and roof field null; they must be assigned before any compute or
        /// draw call.
        /// </summary>
        public SectionPairCalculator()
        {
        }

        /// <summary>
        /// Stores the sections only, with no Init call and no Mirroring change, unlike the
        /// three-argument constructor.
        /// </summary>
        public SectionPairCalculator(Section secLeft, Section secRight)
        {
            mSecLeft = secLeft;
            mSecRight = secRight;
        }

        /// <summary>
        /// Links each section to its partner through Init. Either argument may be null, in which
        /// case the other section is initialised with null.
        /// </summary>
        public SectionPairCalculator(Section secLeft, Section secRight, BaseRoofShape roof)
        {
            mSecLeft = secLeft;
            mSecRight = secRight;
            mDormerWithShed = false;
            mDormerOffset = new Vector2();
            mTheRoofBuffer = roof;
            mTheParentRoofRef = roof;

            if (secLeft != null)
            {
                mSecLeft.Init(mSecRight);
                mSecLeft.Mirroring = false;
            }

            if (secRight != null)
            {
                mSecRight.Init(mSecLeft);
                mSecRight.Mirroring = true;
            }
        }

        /// <summary>
        /// Builds an independent working copy. Highlight indices, mNeedComputeSurfaces,
        /// mGetHipSectionWidthFromSurface and the sketch are not taken from the source and keep
        /// their field initialisers.
        /// </summary>
        public SectionPairCalculator(SectionPairCalculator source)
        {
            if (source.mSecLeft != null)
            {
                mSecLeft = source.mSecLeft.Clone() as Section;
            }

            if (source.mSecRight != null)
            {
                mSecRight = source.mSecRight.Clone() as Section;
            }

            mTheParentRoofRef = source.mTheParentRoofRef;
            if (mTheParentRoofRef != null)
            {
                mTheRoofBuffer = ((AECElement)mTheParentRoofRef).CloneWithChildren((TypeList)null, true, (Type)null, true) as BaseRoofShape;
                // Runs after both section clones exist, because it receives the original roof, the
                // cloned sections and the cloned roof together.
                BaseRoofShape.GetSectionGuidsFromClonedRoof(mTheParentRoofRef, mSecLeft, mSecRight, mTheRoofBuffer);
            }

            if (source.mDormerParentSection != null)
            {
                mDormerParentSection = source.mDormerParentSection.Clone() as Section;
            }

            mDormerWithShed = source.mDormerWithShed;

            // Each section was cloned separately, so the pair link is rebuilt between the two new
            // clones.
            if (mSecLeft != null && mSecRight != null)
            {
                mSecLeft.OppoSection = mSecRight;
                mSecRight.OppoSection = mSecLeft;
            }

            mCeilingHeight = source.mCeilingHeight;
            // A null offset stays null instead of being cloned.
            mDormerOffset = source.mDormerOffset != null ? source.mDormerOffset.Clone() as Vector2 : null;
            mSetStandards = source.mSetStandards;
            mSectionExchanged = source.mSectionExchanged;
        }

        /// <summary>
        /// Draws with a border width of 1 and a solid pen.
        /// </summary>
        private void DrawFilledPoints(Poly2 poly, Color col, bool transparent)
        {
            DrawPrimitive(poly, col, 1, Brivelin.CyGUI.Drawing.PenStyle.Solid, transparent);
        }

        private void DrawFilledPoints(Poly2 poly, Color col, float BorderWidth, bool transparent)
        {
            DrawPrimitive(poly, col, BorderWidth, Brivelin.CyGUI.Drawing.PenStyle.Solid, transparent);
        }

        /// <summary>
        /// Wraps the polygon in a SketchPolygon that uses the same colour for fill and back. The
        /// border is black, or black at alpha 160 when transparent, in which case the fill alpha
        /// becomes 110. The dialog page stored in the Tag of Points[1] becomes the primitive's
        /// control, so callers copy or clear that Tag on purpose. Any exception is reported through
        /// Globals.ShowError rather than passed to the caller.
        /// </summary>
        protected virtual void DrawPrimitive(Poly2 poly, Color col, float BorderWidth, Brivelin.CyGUI.Drawing.PenStyle penStyle, bool transparent)
        {
            try
            {
                if (poly == null)
                {
                    return;
                }

                SketchPolygon filledPoly = new SketchPolygon(sketchDynamic, poly);
                System.Drawing.Color borderCol = System.Drawing.Color.Black;

                if (transparent)
                {
                    // Example: LightGray (211, 211, 211) becomes ARGB (110, 211, 211, 211), and
                    // the colour channels are kept.
                    col = Color.FromArgb(110, col.R, col.G, col.B);
                    borderCol = Color.FromArgb(160, 0, 0, 0);
                }

                filledPoly.Filling.FillColor = col;
                filledPoly.Filling.BackColor = col;
                filledPoly.LineProps.Width = BorderWidth;
                filledPoly.LineProps.PenStyle = penStyle;
                filledPoly.LineProps.LineColor = borderCol;

                Control ctrl = (Control)(poly.Points[1].Tag as CyUserDialogPage);
                sketchDynamic.AddPrimitive(filledPoly, ctrl);

            }
            catch (Exception ex)
            {
                Globals.ShowError(ex);
            }
        }

        /// <summary>
        /// Draws the two diagonals of a four-corner polygon as two black two-point polygons, from
        /// corner 0 to 2 and from corner 1 to 3, which gives a cross over a purlin. Polygons with
        /// an absolute area below 0.00001 are skipped.
        /// </summary>
        private void DrawTemplatePurlinStrap(Poly2 poly, bool transparent)
        {
            if (Brivelin.CyMath.Util.Abs(poly.Area) < 0.00001)
            {
                return;
            }

            Poly2 fakePoly = new Poly2();
            // The corners are copied into new vectors, so the source polygon's points are not
            // shared with the drawn ones.
            Vector2 vec1 = new Vector2(poly.Points[0]);
            Vector2 vec2 = new Vector2(poly.Points[2]);

            fakePoly.Points.Add(vec1);
            int idx1 = fakePoly.Points.Add(vec2);
            DrawFilledPoints(fakePoly, System.Drawing.Color.Black, transparent);

            vec1 = new Vector2(poly.Points[1]);
            vec2 = new Vector2(poly.Points[3]);
            fakePoly = new Poly2();
            int idx2 = fakePoly.Points.Add(vec1);
            int idx3 = fakePoly.Points.Add(vec2);
            DrawFilledPoints(fakePoly, System.Drawing.Color.Black, transparent);

        }

        /// <summary>
        /// Draws a gable rectangle from x = 0 to JambWallDistance and from y = 0 to 4. Only for a
        /// lone section whose single crease exists does it then add ridge purlin lines and red
        /// dotted strap ticks. CreateWalls calls it only when that single crease is a verge.
        /// </summary>
        private void DrawFilledPoints(Section section)
        {
            double jambDist = section.JampSillProps.JambWallDistance;
            double sillDist = 4d;
            Poly2 poly = new Poly2();

            poly.Points.Add(new Vector2(0, 0));
            poly.Points.Add(new Vector2(0, sillDist));
            int idx1 = poly.Points.Add(new Vector2(jambDist, sillDist));
            poly.Points.Add(new Vector2(jambDist, 0));
            // Applies the section's horizontal mirroring; this is done to every shape before it is
            // drawn.
            PairMath.MirroringHor(section.Mirroring, section.MirrorPosition, poly);

            DrawFilledPoints(poly, System.Drawing.Color.LightGray, false);

            // The purlin detail needs exactly one crease and no opposite section.
            if (section.RoofCreases.Count != 1)
            {
                return;
            }

            if (section.OppoSection != null)
            {
                return;
            }

            // Example: LayerDistance 1 and Projection 0.3 give an x of 0.7, so the purlin lines
            // run from x 0.7 to 3.7 at y = 4 and at y = 0.5.
            double LayerDist = (section.RoofCreases[0] as Crease).LayerDistance;
            double Proj = (section.RoofCreases[0] as Crease).Projection;

            // Ridge Purlin
            Vector2 vec1 = new Vector2(LayerDist - Proj, 4);
            Vector2 vec2 = new Vector2(LayerDist - Proj, 0.5);
            Vector2 vec3 = new Vector2(3 + (LayerDist - Proj), 0.5);
            Vector2 vec4 = new Vector2(3 + (LayerDist - Proj), 4);

            Poly2 myPoly = new Poly2();
            int id1 = myPoly.Points.Add(vec1);
            int id2 = myPoly.Points.Add(vec4);
            PairMath.MirroringHor(section.Mirroring, section.MirrorPosition, myPoly);
            DrawFilledPoints(myPoly, System.Drawing.Color.LightGray, false);
            Poly2 myPoly2 = new Poly2();
            int id3 = myPoly2.Points.Add(vec2);
            int id4 = myPoly2.Points.Add(vec3);
            PairMath.MirroringHor(section.Mirroring, section.MirrorPosition, myPoly2);
            DrawFilledPoints(myPoly2, System.Drawing.Color.LightGray, false);

            //Ridge Strap Lines
            Vector2 vec5 = new Vector2(vec4.x, vec4.y + 0.5);
            Vector2 vec6 = new Vector2(vec4.x, vec4.y - 0.5);
            Poly2 myPoly3 = new Poly2();
            int id5 = myPoly3.Points.Add(vec5);
            int id7 = myPoly3.Points.Add(vec6);
            PairMath.MirroringHor(section.Mirroring, section.MirrorPosition, myPoly3);
            DrawPrimitive(myPoly3, System.Drawing.Color.Red, 1, Brivelin.CyGUI.Drawing.PenStyle.Dot, false);

            Vector2 vec55 = new Vector2(vec4.x, (vec4.y - vec3.y) / 2 + 0.5);
            Vector2 vec66 = new Vector2(vec4.x, (vec4.y - vec3.y) / 2 + 0.5);
            Poly2 myPoly7 = new Poly2();
            int id55 = myPoly7.Points.Add(vec55);
            int id77 = myPoly7.Points.Add(vec66);
            PairMath.MirroringHor(section.Mirroring, section.MirrorPosition, myPoly7);
            DrawPrimitive(myPoly7, System.Drawing.Color.Red, 1, Brivelin.CyGUI.Drawing.PenStyle.Dot, false);

            // Vertical tick at the lower right corner of the purlin, from y 1.0 down to 0.
            Vector2 vec555 = new Vector2(vec3.x, vec3.y + 0.5);
            Vector2 vec666 = new Vector2(vec3.x, vec3.y - 0.5);
            Poly2 myPoly555 = new Poly2();
            int id555 = myPoly555.Points.Add(vec555);
            int id777 = myPoly555.Points.Add(vec666);
            PairMath.MirroringHor(section.Mirroring, section.MirrorPosition, myPoly555);
            DrawPrimitive(myPoly555, System.Drawing.Color.Red, 1, Brivelin.CyGUI.Drawing.PenStyle.Dot, false);
        }

        /// <summary>
        /// Places a pitch angle label beside a crease's rafter polygon, which it finds in the
        /// sketch, so it must run after that polygon has been drawn. The label is set at the
        /// midpoint of the rafter edge and moved onto a line parallel to that edge.
        /// </summary>
        protected virtual void CreateCreasePitch(Crease cr, double measureFaktor)
        {
            try
            {
                Poly2 poly = PairMath.FindPolygonInSketch(sketchDynamic, cr);
                if (poly == null)
                {
                    return;
                }

                // For normal creases the edge runs from point 0 to the last point; for a verge it
                // runs from point 0 to point 1.
                int upIdx = poly.Points.Count - 1;

                if (cr.IsVerge)
                {
                    upIdx = 1;
                }

                Vector2 pntUp = poly.Points[0];
                Vector2 pntDwn = poly.Points[upIdx];

                Line2 fakeLine = new Line2(pntUp, pntDwn);

                // A zero-length edge has no direction to offset from, so no label is drawn.
                if (Brivelin.CyMath.Util.Abs(fakeLine.Length) < 0.00001)
                {
                    return;
                }

                // Midpoint of the edge; for example, (0, 0) and (4, 2) give (2, 1).
                Vector2 expVec = new Vector2(pntUp.x + (pntDwn.x - pntUp.x) / 2, pntUp.y + (pntDwn.y - pntUp.y) / 2);

                // Mirrored sections offset by rafter height plus 0.2 × factor; unmirrored ones
                // offset by -0.6 × factor. This keeps the label clear of the rafter on each side.
                if (((Section)cr.ParentSection).Mirroring == true)
                {
                    fakeLine = fakeLine.CreateParallel(cr.Rafter.Height + 0.2 * measureFaktor);
                }
                else
                {
                    fakeLine = fakeLine.CreateParallel(-0.6 * measureFaktor);
                }

                Vector2 tagPos = new Vector2(fakeLine.PerpendicularPoint(expVec));
                PairMath.DrawMeasureAngel(sketchDynamic, cr.Pitch, 0, tagPos, (Control)(cr.Tag as CyUserDialogPage));

            }
            catch (Exception ex)
            {
                Globals.ShowError(ex);
            }
        }

        /// <summary>
        /// Adds dimension lines below y = 0 at three levels scaled by the measure factor: the
        /// ceiling at -1.4, the whole section width at -1 and each crease width at -0.6. It also
        /// adds pitch labels. Left crease widths run rightwards from xOffset, and right crease
        /// widths run leftwards from the ceiling width.
        /// </summary>
        protected virtual void CreateConstMeasure(double xOffset)
        {
            try
            {
                // The ceiling width comes from the left section if there is one, otherwise from
                // the right. With neither section nothing is drawn.
                double ceil = 0;

                if (mSecLeft != null)
                {
                    ceil = mSecLeft.CeilingWidth;
                }
                else if (mSecRight != null)
                {
                    ceil = mSecRight.CeilingWidth;
                }
                else
                {
                    return;
                }

                // One factor derived from the ceiling width scales every offset, so the dimension
                // spacing grows with the drawing.
                double measureFaktor = PairMath.GetMeasureFaktor(ceil);
                Line2 fakeLine;

                // ceiling
                fakeLine = new Line2(new Vector2(xOffset, 0), new Vector2(ceil + xOffset, 0));
                PairMath.DrawMeasureLength(sketchDynamic, fakeLine, -1.4 * measureFaktor, false, (Control)(mSecLeft.Tag as CyUserDialogPage));

                if (mSecLeft != null)
                {
                    CreateCreasePitch(mSecLeft.EavesCapCrease, measureFaktor);

                    // all section width
                    fakeLine = new Line2(new Vector2(xOffset, 0), new Vector2(mSecLeft.SectionWidth + xOffset, 0));
                    PairMath.DrawMeasureLength(sketchDynamic, fakeLine, -1 * measureFaktor, false, (Control)(mSecLeft.Tag as CyUserDialogPage));

                    // Example with xOffset 0 and crease widths 2 and 3: the segments are [0, 2]
                    // and [2, 5].
                    double xOff = 0;
                    foreach (Crease cr in mSecLeft.RoofCreases)
                    {
                        Crease c = cr;

                        // single section width
                        fakeLine = new Line2(new Vector2(xOffset + xOff, 0), new Vector2(xOffset + xOff + cr.SectionWidth, 0));
                        PairMath.DrawMeasureLength(sketchDynamic, fakeLine, -0.6 * measureFaktor, false, (Control)(cr.Tag as CyUserDialogPage));
                        xOff += cr.SectionWidth;

                        // pitch
                        if (c != null)
                        {
                            CreateCreasePitch(c, measureFaktor);
                        }
                    }

                }

                if (mSecRight != null)
                {
                    CreateCreasePitch(mSecRight.EavesCapCrease, measureFaktor);

                    // all section width
                    fakeLine = new Line2(new Vector2(mSecRight.CeilingWidth - mSecRight.SectionWidth, 0), new Vector2((double)mSecRight.CeilingWidth, 0));
                    PairMath.DrawMeasureLength(sketchDynamic, fakeLine, -1 * measureFaktor, false, (Control)(mSecRight.Tag as CyUserDialogPage));


                    // Example with a ceiling of 10 and right crease widths 2 and 3: the segments
                    // are [8, 10] and [5, 8]. Without a left section the start stays 0, so the
                    // segments lie at negative x.
                    double xOff = 0;
                    if (mSecLeft != null)
                    {
                        xOff = mSecRight.CeilingWidth;
                    }

                    foreach (Crease cr in mSecRight.RoofCreases)
                    {
                        Crease c = cr;

                        // single section width
                        fakeLine = new Line2(new Vector2(xOff - cr.SectionWidth, 0), new Vector2(xOff, 0));
                        PairMath.DrawMeasureLength(sketchDynamic, fakeLine, -0.6 * measureFaktor, false, (Control)(cr.Tag as CyUserDialogPage));
                        xOff -= cr.SectionWidth;

                        // pitch
                        if (c != null)
                        {
                            CreateCreasePitch(c, measureFaktor);
                        }
                    }

                }

            }
            catch (Exception ex)
            {
                Globals.ShowError(ex);
            }

        }

        /// <summary>
        /// Draws the ridge strap polygon in Gold; the ridge purlin itself is drawn elsewhere. It
        /// needs both RidgeStraps.Create and RidgePurlin.ToCreate. For a strap located above, or at
        /// the enum's zero value, the last crease's ridge purlin is subtracted first, and only the
        /// first contour of the difference is drawn.
        /// </summary>
        private void DrawRidgePurlin(Section section, bool transparent)
        {
            if (section == null || !section.RidgeStraps.Create || !section.RidgePurlin.ToCreate)
            {
                return;
            }

            Poly2 strapPoly = section.RidgeStraps.CreateTiePiecePoly(0, false, null, null, null);
            if (strapPoly == null)
            {
                return;
            }

            PairMath.MirroringHor(section.Mirroring, section.MirrorPosition, strapPoly);
            // Clearing both Tags means DrawPrimitive attaches no dialog control to the strap.
            strapPoly.Points[0].Tag = null;
            strapPoly.Points[1].Tag = null;

            if (section.RidgeStraps.Location == eTiePieceLocation.eAbove || section.RidgeStraps.Location == 0)
            {
                Crease lastCrease = section.LastCrease;
                TemplatePurlin ridgePurlin = section.RidgePurlin;
                Poly2Ex purlinPoly = new Poly2Ex(lastCrease.GetPurlinPoly(ridgePurlin, lastCrease, true));
                Poly2 clippedPoly = new Poly2(new Poly2Ex(Poly2Clipper.Clip(Poly2Clipper.OperationType.Difference, new Poly2Ex(strapPoly), new Poly2Ex(purlinPoly))).Contours[0]);
                DrawFilledPoints(clippedPoly, System.Drawing.Color.Gold, transparent);
                return;
            }

            DrawFilledPoints(strapPoly, System.Drawing.Color.Gold, transparent);
        }

        /// <summary>
        /// Draws the unclipped ridge strap through the DrawTiePiece hook when section, ridge purlin
        /// and straps exist and both create flags are set. Errors are logged with their stack trace
        /// instead of being shown.
        /// </summary>
        private void DrawRidgeTiePiece(Section section)
        {
            try
            {
                if (section != null)
                {
                    if (section.RidgePurlin != null)
                    {
                        if (section.RidgeStraps != null)
                        {
                            if (section.RidgeStraps.Create)
                            {
                                if (section.RidgePurlin.ToCreate)
                                {
                                    Poly2 tiePoly = section.RidgeStraps.CreateTiePiecePoly(0, false, null, null, null);
                                    PairMath.MirroringHor(section.Mirroring, section.MirrorPosition, tiePoly);
                                    DrawTiePiece(tiePoly, false, section.RidgeStraps);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Adds every tie piece of every non-verge crease through the DrawTiePiece hook. The drill
        /// lists are fresh and are thrown away, so no drills are drawn here.
        /// </summary>
        private void DrawTiePieces(Section section)
        {
            if (section == null)
            {
                return;
            }

            foreach (Crease cr in section.RoofCreases)
            {
                if (!cr.IsVerge)
                {
                    foreach (TiePiece tp in cr.TiePieces)
                    {
                        Poly2 tiePoly = tp.CreateTiePiecePoly(section.MirrorPosition, section.Mirroring, new Poly2List(), new Poly2List(), new Poly2List());
                        DrawTiePiece(tiePoly, false, tp);
                    }
                }
            }
        }

        /// <summary>
        /// Draws each non-verge tie piece in Gold with its drills. A tie piece located above, or at
        /// the zero value, with a purlin index has its own purlin subtracted, and also the matching
        /// purlin of the opposite section when both opposite indices are found.
        /// </summary>
        private void DrawOppositeTiePiece(Section section, bool transparent)
        {
            if (section == null)
            {
                return;
            }

            foreach (Crease cr in section.RoofCreases)
            {
                if (!cr.IsVerge)
                {
                    foreach (TiePiece tp in cr.TiePieces)
                    {
                        Poly2List rafterDrills1 = new Poly2List();
                        Poly2List rafterDrills2 = new Poly2List();
                        Poly2List purlinDrills = new Poly2List();
                        Poly2 tiePoly = tp.CreateTiePiecePoly(section.MirrorPosition, section.Mirroring, rafterDrills1, rafterDrills2, purlinDrills);

                        if ((tp.Location == eTiePieceLocation.eAbove || tp.Location == 0) && tp.PurlinIndex > -1)
                        {
                            TemplatePurlin purlin = cr.Purlins[tp.PurlinIndex];
                            Poly2 purlinPoly = cr.GetPurlinPoly(purlin, cr, false);
                            PairMath.MirroringHor((cr.ParentSection as Section).Mirroring, (cr.ParentSection as Section).MirrorPosition, purlinPoly);
                            Poly2Ex clipPoly = new Poly2Ex(purlinPoly);
                            Poly2 clippedPoly = new Poly2(new Poly2Ex(Poly2Clipper.Clip(Poly2Clipper.OperationType.Difference, new Poly2Ex(tiePoly), new Poly2Ex(clipPoly))).Contours[0]);

                            // Both opposite lookups return -1 when nothing matches, and then only
                            // the own-purlin clip applies. A found index reads
                            // section.OppoSection.
                            int oppCreaseIdx = tp.FindOppositeCreaseIndex();
                            if (oppCreaseIdx > -1)
                            {
                                int oppPurlinIdx = tp.FindOppositePurlinIndex(section.OppoSection.RoofCreases[oppCreaseIdx] as Crease);
                                if (oppPurlinIdx > -1)
                                {
                                    TemplatePurlin oppPurlin = section.OppoSection.RoofCreases[oppCreaseIdx].Purlins[oppPurlinIdx];
                                    Crease oppCrease = section.OppoSection.RoofCreases[oppCreaseIdx] as Crease;
                                    Poly2 oppPurlinPoly = oppCrease.GetPurlinPoly(oppPurlin, oppCrease, false);
                                    PairMath.MirroringHor((oppCrease.ParentSection as Section).Mirroring, (oppCrease.ParentSection as Section).MirrorPosition, oppPurlinPoly);
                                    clipPoly = new Poly2Ex(oppPurlinPoly);
                                    clippedPoly = new Poly2Ex(Poly2Clipper.Clip(Poly2Clipper.OperationType.Difference, new Poly2Ex(clippedPoly), new Poly2Ex(clipPoly))).Contours[0];
                                }
                            }

                            // The clipper output gets the Tags of the source polygon, so
                            // DrawPrimitive finds the same dialog page on Points[1].
                            clippedPoly.Points[0].Tag = tiePoly.Points[0].Tag;
                            clippedPoly.Points[1].Tag = tiePoly.Points[1].Tag;
                            DrawFilledPoints(clippedPoly, System.Drawing.Color.Gold, transparent);
                        }
                        else
                        {
                            DrawFilledPoints(tiePoly, System.Drawing.Color.Gold, transparent);
                        }

                        DrawRafterDrill(rafterDrills1, transparent, tp);
                        DrawRafterDrill(rafterDrills2, transparent, tp);

                        foreach (Poly2 drillPoly in purlinDrills)
                        {
                            DrawPurlinDrill(drillPoly, transparent, tp);
                        }
                    }
                }
            }
        }

        protected virtual void DrawTiePiece(Poly2 tiePiecePoly, bool transparent, TiePiece tieP)
        {
            DrawFilledPoints(tiePiecePoly, System.Drawing.Color.Gold, transparent);
        }

        protected virtual void DrawPurlinDrill(Poly2 purlinDrillPoly, bool transparent, TiePiece tp)
        {
            DrawFilledPoints(purlinDrillPoly, System.Drawing.Color.Black, 2, transparent);
        }

        /// <summary>
        /// The first drill polygon is drawn White and any later ones Black.
        /// </summary>
        protected virtual void DrawRafterDrill(Poly2List rafterDrillPolys, bool transparent, TiePiece tp)
        {
            System.Drawing.Color drillColor = System.Drawing.Color.White;
            foreach (Poly2 poly in rafterDrillPolys)
            {
                DrawFilledPoints(poly, drillColor, transparent);
                drillColor = System.Drawing.Color.Black;
            }
        }

        /// <summary>
        /// Draws the projection edge and its two bolts only when the edge is enabled and the
        /// inferior purlin uses eRotatedLocal. Edge.Create fills the three polygons already
        /// mirrored.
        /// </summary>
        private void DrawProjectionEdge(Section section, bool transparent)
        {
            if (section == null)
            {
                return;
            }

            if (section.Edge.CreateProjectionEdge)
            {
                if (section.InferiorPurlin.LocationType == ePurlinLocationType.eRotatedLocal)
                {
                    Poly2 edgePoly = new Poly2();
                    Poly2 boltPoly1 = new Poly2();
                    Poly2 boltPoly2 = new Poly2();
                    section.Edge.Create(edgePoly, ref boltPoly1, ref boltPoly2, section.Mirroring, section.MirrorPosition);
                    DrawProjectionEdge(edgePoly, transparent, section.Edge);
                    DrawEdgeBolt(boltPoly1, transparent, section.Edge);
                    DrawEdgeBolt(boltPoly2, transparent, section.Edge);
                }
            }
        }

        protected virtual void DrawProjectionEdge(Poly2 edgePoly, bool transparent, ProjectionEdge edge)
        {
            DrawFilledPoints(edgePoly, System.Drawing.Color.Orange, transparent);
        }

        protected virtual void DrawEdgeBolt(Poly2 edgeBoltPoly, bool transparent, ProjectionEdge edge)
        {
            DrawFilledPoints(edgeBoltPoly, System.Drawing.Color.Black, transparent);
        }

        /// <summary>
        /// Draws the ridge purlin of the section's last crease in the given colour, followed by its
        /// diagonal cross. It does nothing when the section is null or RidgePurlin.ToCreate is
        /// false.
        /// </summary>
        private void DrawFilledPoints(Section section, System.Drawing.Color col, bool transparent)
        {
            if (section == null)
            {
                return;
            }

            if (section.RidgePurlin.ToCreate == false)
            {
                return;
            }

            TemplatePurlin myPurlin = section.RidgePurlin;
            if (myPurlin.ToCreate == false)
            {
                return;
            }

            Crease cr = section.RoofCreases[section.RoofCreases.Count - 1] as Crease;
            Poly2 newPoly = new Poly2();
            newPoly = cr.GetPurlinPoly(myPurlin, cr, true);
            DrawRidgePurlin(newPoly, col, transparent, myPurlin);
            DrawTemplatePurlinStrap(newPoly, transparent);
        }

        protected virtual void DrawRidgePurlin(Poly2 purlinPoly, System.Drawing.Color col, bool transparent, TemplatePurlin purlin)
        {
            DrawFilledPoints(purlinPoly, col, transparent);
        }

        /// <summary>
        /// Draws one crease. A verge gets its rafter only. Otherwise the purlins are drawn in two
        /// passes around the rafter: InBarge ones before the rafter and the optional double roof,
        /// OutBarge ones after, then the battens. A purlin with any other burr type is drawn in
        /// neither pass.
        /// </summary>
        private void DrawFilledPoints(Section section, int creaseNum, System.Drawing.Color col, bool transparent)
        {
            try
            {
                Section mySection = section;
                if (mySection == null)
                {
                    return;
                }

                Crease cr1 = mySection.RoofCreases[creaseNum] as Crease;
                Crease cr2 = null;
                Poly2 crPoly = new Poly2();
                Poly2 cr2Poly = new Poly2();
                Poly2List lathingPolys = new Poly2List();
                Poly2List centrePurlinPolys = new Poly2List();

                if (cr1.IsVerge)
                {
                    cr1.CreateRafterView(mySection.MirrorPosition, mySection.Mirroring, crPoly, 0, cr2);

                    DrawRafter(crPoly, col, transparent, cr1);

                    return;
                }

                // The last crease gets the opposite section's last crease, so its rafter and
                // double-roof views can meet at the ridge.
                if (creaseNum + 1 == mySection.RoofCreases.Count)
                {
                    if (mySection.OppoSection != null)
                    {
                        cr2 = mySection.OppoSection.LastCrease;
                    }
                }

                bool bCrPoly = cr1.CreateRafterView(mySection.MirrorPosition, mySection.Mirroring, crPoly, 0, cr2);
                bool bCentrePolys = cr1.CreatePurlinPolys(mySection.MirrorPosition, mySection.Mirroring, centrePurlinPolys);
                bool bLathing = cr1.Battens.Create(mySection.MirrorPosition, mySection.Mirroring, lathingPolys);
                bool bCrPoly2 = cr1.CreateDoubleRoofView(mySection.MirrorPosition, mySection.Mirroring, cr2Poly, 0, cr2);

                // Polygon 0 of crease 0 is the inferior purlin and uses section.InferiorPurlin's
                // burr type. Every other polygon maps in order to cr1.Purlins[criIdx]. Example:
                // crease 0 with polygons p0, p1 and p2 maps p1 to Purlins[0] and p2 to Purlins[1],
                // while on crease 1, p0 maps to Purlins[0].
                int purIdx = 0;
                int criIdx = 0;
                foreach (Poly2 poly in centrePurlinPolys)
                {
                    if (creaseNum == 0 && purIdx == 0)
                    {
                        if (mySection.InferiorPurlin.BurrType == ePurlinBurrType.InBarge)
                        {
                            // The purlin passed to the hook is read from the Tag of the polygon's
                            // first point.
                            DrawInferiorPurlin(poly, transparent, poly.Points[0].Tag as TemplatePurlin);
                            DrawTemplatePurlinStrap(poly, transparent);
                        }

                        purIdx += 1;
                        continue;
                    }
                    else
                    {
                        if (cr1.Purlins[criIdx].BurrType == ePurlinBurrType.InBarge)
                        {
                            DrawCentrePurlin(poly, transparent, poly.Points[0].Tag as TemplatePurlin);
                            DrawTemplatePurlinStrap(poly, transparent);
                        }

                        criIdx += 1;
                    }

                    purIdx += 1;
                }

                DrawRafter(crPoly, col, transparent, cr1);
                if (cr1.WithDoubleRoof)
                {
                    DrawDoubleRafter(cr2Poly, col, transparent, cr1);
                }

                purIdx = 0;
                criIdx = 0;
                foreach (Poly2 poly in centrePurlinPolys)
                {

                    if (creaseNum == 0 && purIdx == 0)
                    {
                        if (mySection.InferiorPurlin.BurrType == ePurlinBurrType.OutBarge)
                        {
                            DrawInferiorPurlin(poly, transparent, poly.Points[0].Tag as TemplatePurlin);
                            DrawTemplatePurlinStrap(poly, transparent);
                        }

                        purIdx += 1;
                        continue;
                    }
                    else
                    {
                        if (cr1.Purlins[criIdx].BurrType == ePurlinBurrType.OutBarge)
                        {
                            DrawCentrePurlin(poly, transparent, poly.Points[0].Tag as TemplatePurlin);
                            DrawTemplatePurlinStrap(poly, transparent);
                        }

                        criIdx += 1;
                    }

                    purIdx += 1;
                }

                DrawLathing(lathingPolys, transparent, cr1.Battens);
            }
            catch (Exception ex)
            {
                Globals.ShowError(ex);
            }
        }

        protected virtual void DrawRafter(Poly2 rafterPoly, System.Drawing.Color rafterColor, bool transparent, Crease rafter)
        {
            DrawFilledPoints(rafterPoly, rafterColor, transparent);
        }

        protected virtual void DrawDoubleRafter(Poly2 rafterPoly, System.Drawing.Color rafterColor, bool transparent, Crease rafter)
        {
            DrawFilledPoints(rafterPoly, rafterColor, transparent);
        }

        protected virtual void DrawCentrePurlin(Poly2 purlinPoly, bool transparent, TemplatePurlin purlin)
        {
            DrawFilledPoints(purlinPoly, System.Drawing.Color.Orange, transparent);
        }

        /// <summary>
        /// Skips polygons whose absolute area is below 0.00001.
        /// </summary>
        protected virtual void DrawInferiorPurlin(Poly2 purlinPoly, bool transparent, TemplatePurlin purlin)
        {
            if (Brivelin.CyMath.Util.Abs(purlinPoly.Area) >= 0.00001)
            {
                DrawFilledPoints(purlinPoly, System.Drawing.Color.Orange, transparent);
            }
        }

        protected virtual void DrawLathing(Poly2List lathingPolys, bool transparent, Battens lathing)
        {
            foreach (Poly2 poly in lathingPolys)
            {
                DrawFilledPoints(poly, System.Drawing.Color.Orange, transparent);
            }
        }

        /// <summary>
        /// Draws the eaves cap rafter in LightYellow and its battens, only when the eaves cap
        /// crease has CreateEavesCap set.
        /// </summary>
        private void DrawFilledPointsEC(Section section, bool transparent)
        {
            if (!section.EavesCapCrease.CreateEavesCap)
            {
                return;
            }

            Poly2 crPoly = new Poly2();
            Poly2List lathingPolys = new Poly2List();

            bool bCrPoly = section.EavesCapCrease.CreateRafterView(section.MirrorPosition, section.Mirroring, crPoly, 0, null);
            bool bLathing = section.EavesCapCrease.Battens.Create(section.MirrorPosition, section.Mirroring, lathingPolys);

            DrawRafter(crPoly, System.Drawing.Color.LightYellow, transparent, section.EavesCapCrease);
            DrawLathing(lathingPolys, transparent, section.EavesCapCrease.Battens);
        }

        /// <summary>
        /// Draws the ceiling as a rectangle under the x axis. Example: Ceiling 8 and height 0.25
        /// give corners (0, -0.25), (0, 0), (8, 0) and (8, -0.25). A width below 0.00001 draws
        /// nothing.
        /// </summary>
        private void DrawFilledPoints(double Ceiling, double height, bool mirror)
        {
            if (Brivelin.CyMath.Util.Abs(Ceiling) < 0.00001)
            {
                return;
            }

            Poly2 poly = new Poly2();

            int id1 = poly.Points.Add(new Vector2(0, -height));
            int id2 = poly.Points.Add(new Vector2(0, 0));
            int id3 = poly.Points.Add(new Vector2(Ceiling, 0));
            int id4 = poly.Points.Add(new Vector2(Ceiling, -height));

            // The mirror argument is passed on as DrawCeiling's transparent flag: DrawSectionPair
            // passes false and CreateBackSectionForDormer passes true.
            DrawCeiling(poly, mirror, new Vector2(Ceiling, height));
        }

        protected virtual void DrawCeiling(Poly2 ceilingPoly, bool transparent, Vector2 size)
        {
            DrawFilledPoints(ceilingPoly, System.Drawing.Color.LightGray, transparent);
        }

        /// <summary>
        /// Draws the wall beneath the inferior purlin, and for a single verge crease also the gable
        /// rectangle. A negative SuppHeight stops before the wall. eVertical gives a rectangle of
        /// width JambWallDistance and height SuppHeight. eRotatedLocal gives a five-point outline
        /// whose top follows two lines through (GroundDist, SuppHeight). Any other location type
        /// leaves the polygon without points.
        /// </summary>
        private void CreateWalls(Section section, bool transparent)
        {
            if (section == null)
            {
                return;
            }

            if (section.RoofCreases.Count == 1)
            {
                if (section.RoofCreases[0].IsVerge)
                {
                    DrawFilledPoints(section);
                }
            }

            double jambDist = section.JampSillProps.JambWallDistance;
            double inferiorPurlinSupp = section.InferiorPurlin.SuppHeight;
            if (inferiorPurlinSupp < 0)
            {
                return;
            }

            ePurlinLocationType purType = section.InferiorPurlin.LocationType;
            double angleX = section.InferiorPurlin.AngleX;
            double groundDist = (double)section.InferiorPurlin.GroundDist;

            Poly2 poly = new Poly2();

            switch (purType)
            {
                case ePurlinLocationType.eVertical:
                    int need1 = poly.Points.Add(new Vector2(0, 0));
                    int need2 = poly.Points.Add(new Vector2(0, inferiorPurlinSupp));
                    int need3 = poly.Points.Add(new Vector2(jambDist, inferiorPurlinSupp));
                    int need4 = poly.Points.Add(new Vector2(jambDist, 0));
                    break;
                case ePurlinLocationType.eRotatedLocal:
                    double secondRad = angleX;

                    // angleX minus 90 degrees, converted through degrees and back to radians,
                    // gives the direction perpendicular to angleX.
                    double firstRad = Brivelin.CyMath.Util.DegreesToRadians(Brivelin.CyMath.Util.RadiansToDegrees(angleX) - 90);
                    Brivelin.CyMath.Geo2D.Line2 right = new Brivelin.CyMath.Geo2D.Line2(0, 0, 0, 100);
                    Brivelin.CyMath.Geo2D.Line2 left = new Brivelin.CyMath.Geo2D.Line2(jambDist, 0, jambDist, 100);
                    Brivelin.CyMath.Geo2D.Line2 lower = new Brivelin.CyMath.Geo2D.Line2(0, 0, 100, 0);
                    Brivelin.CyMath.Geo2D.Line2 upper = new Brivelin.CyMath.Geo2D.Line2((double)groundDist, (double)inferiorPurlinSupp, (double)groundDist + 100 * Brivelin.CyMath.Util.Cos(secondRad), (double)inferiorPurlinSupp + 100 * Brivelin.CyMath.Util.Sin(secondRad));
                    Brivelin.CyMath.Geo2D.Line2 upper2 = new Brivelin.CyMath.Geo2D.Line2((double)groundDist, (double)inferiorPurlinSupp, (double)groundDist + 100 * Brivelin.CyMath.Util.Cos(firstRad), (double)inferiorPurlinSupp + 100 * Brivelin.CyMath.Util.Sin(firstRad));

                    Brivelin.CyMath.Vector2 intersect = new Brivelin.CyMath.Vector2();
                    Brivelin.CyMath.Collections.Vector2List pointsList = new Brivelin.CyMath.Collections.Vector2List();
                    // Outline order: the support point, then the perpendicular line meeting x =
                    // jambDist, then (jambDist, 0), (0, 0), then the angleX line meeting x = 0.
                    // Example with jambDist 0.3, support (0.1, 2) and angleX 135°: (0.1, 2), (0.3,
                    // 2.2), (0.3, 0), (0, 0), (0, 2.1).
                    int idx1 = pointsList.Add(new Vector2(groundDist, (double)inferiorPurlinSupp));

                    // One vector receives each intersection in turn, so each result is copied into
                    // a new Vector2 before the next call overwrites it.
                    Brivelin.CyMath.Geo2D.Line2.IntersectLineResult result = upper2.IntersectLine(left, intersect);
                    int idx2 = pointsList.Add(new Vector2(intersect));

                    Brivelin.CyMath.Geo2D.Line2.IntersectLineResult result1 = left.IntersectLine(lower, intersect);
                    int idx3 = pointsList.Add(new Vector2(intersect));

                    result = right.IntersectLine(lower, intersect);
                    int idx4 = pointsList.Add(new Vector2(intersect));

                    result = right.IntersectLine(upper, intersect);
                    int idx5 = pointsList.Add(new Vector2(intersect));

                    for (int i = 0; i < 5; i++)
                    {
                        int idx7 = poly.Points.Add(new Vector2((double)pointsList[i].x, (double)pointsList[i].y));
                    }

                    break;
            }

            PairMath.MirroringHor(section.Mirroring, section.MirrorPosition, poly);

            // In dormer mode walls are always drawn transparent, whatever the caller passed.
            if (mDormerWithShed == true)
            {
                transparent = true;
            }

            DrawWall(poly, transparent, jambDist);
        }

        protected virtual void DrawWall(Poly2 wallPoly, bool transparent, double size)
        {
            DrawFilledPoints(wallPoly, System.Drawing.Color.LightGray, transparent);
        }

        /// <summary>
        /// Adds one section's primitives in a fixed order, which also sets their draw order. The
        /// unmirrored section adds the tie pieces of both sides and the ridge strap first. Then
        /// come ridge purlins and the creases, with the highlighted crease added after the others,
        /// followed by the edge, straps, opposite tie pieces, eaves cap and walls. The mirrored
        /// section adds its partner's OutBarge ridge purlin, ridge strap and tie pieces again after
        /// its own creases.
        /// </summary>
        private void DrawSection(Section section, bool transparent, bool setStandards)
        {
            if (section == null)
            {
                return;
            }

            if (section.Mirroring == false)
            {
                DrawTiePieces(section);
                if (section.OppoSection != null)
                {
                    DrawTiePieces(section.OppoSection);
                }
            }

            if (section.Mirroring == false)
            {
                DrawRidgeTiePiece(section);
            }

            // The mSetStandards field adds the ridge purlin here regardless of side. The
            // setStandards parameter separately controls the Middle and OutBarge cases and the
            // strap below.
            if (mSetStandards == true)
            {
                DrawFilledPoints(section, System.Drawing.Color.Orange, transparent);
            }

            // A Middle ridge purlin is added before the creases, from the unmirrored side, and
            // only when the section has a partner.
            if ((section.RidgePurlin.BurrType == ePurlinBurrType.Middle) & (setStandards == true))
            {
                if (section.Mirroring == false)
                {
                    if (section.OppoSection != null)
                    {
                        DrawFilledPoints(section, System.Drawing.Color.Orange, transparent);
                    }
                }
            }

            int highlightIdx = -1;
            if (section.Mirroring == false)
            {
                highlightIdx = mLeftHighlightedIndex;
            }
            else
            {
                highlightIdx = mRightHighlightedIndex;
            }

            for (int i = 0; i < section.RoofCreases.Count; i++)
            {
                if (i != highlightIdx)
                {
                    DrawFilledPoints(section, i, System.Drawing.Color.LightYellow, transparent);
                }
            }

            // The highlighted crease is Yellow in the opaque drawing and LightYellow in the
            // transparent back section.
            if (highlightIdx != -1)
            {
                if (transparent == false)
                {
                    DrawFilledPoints(section, highlightIdx, System.Drawing.Color.Yellow, transparent);
                }
                else
                {
                    DrawFilledPoints(section, highlightIdx, System.Drawing.Color.LightYellow, transparent);
                }
            }

            DrawProjectionEdge(section, transparent);

            if (section.Mirroring)
            {
                if (section.OppoSection != null)
                {
                    if ((section.OppoSection.RidgePurlin.BurrType == ePurlinBurrType.OutBarge) & (setStandards == true))
                    {
                        DrawFilledPoints(section.OppoSection, System.Drawing.Color.Orange, transparent);
                    }
                }
            }

            if (setStandards == true)
            {
                if (section.Mirroring == false)
                {
                    DrawRidgePurlin(section, transparent);
                }
            }

            if (section.Mirroring)
            {
                if (section.OppoSection != null)
                {
                    DrawRidgePurlin(section.OppoSection, transparent);
                }
            }

            DrawOppositeTiePiece(section, transparent);

            if (section.Mirroring == true)
            {
                if (section.OppoSection != null)
                {
                    DrawOppositeTiePiece(section.OppoSection, transparent);
                }
            }

            DrawFilledPointsEC(section, transparent);
            CreateWalls(section, transparent);

        }

        /// <summary>
        /// Draws the ceiling, unless in dormer mode, then the left and right sections, then the
        /// dimensions. Dimensions come last because CreateCreasePitch looks up rafter polygons
        /// already in the sketch. In dormer mode the left section is shifted by DormerOffsetX and
        /// that shift is also the x offset of the dimensions.
        /// </summary>
        protected void DrawSectionPair()
        {
            if (mDormerWithShed == true)
            {
                mSecLeft.DrawOffset = DormerOffsetX;
            }
            else
            {
                DrawFilledPoints(mSecLeft.CeilingWidth, mCeilingHeight, false);
            }

            DrawSection(mSecLeft, false, true);
            DrawSection(mSecRight, false, true);
            CreateConstMeasure(mSecLeft.DrawOffset);
        }

        /// <summary>
        /// True when both sections have the same crease count and every crease pair has LayerHeight
        /// and Pitch within 0.0001. Example: pitches that differ by 0.00005 count as equal; a
        /// difference of 0.001 does not.
        /// </summary>
        private bool SectionsHaveEqualSecStructure(Section section1, Section section2)
        {
            if (section1.RoofCreases.Count != section2.RoofCreases.Count)
            {
                return false;
            }

            for (int i = 0; i < section1.RoofCreases.Count; i++)
            {
                Crease cr1 = section1.RoofCreases[i] as Crease;
                Crease cr2 = section2.RoofCreases[i] as Crease;
                if (Brivelin.CyMath.Util.Abs(cr1.LayerHeight - cr2.LayerHeight) > 0.0001)
                {
                    return false;
                }
                if (Brivelin.CyMath.Util.Abs(cr1.Pitch - cr2.Pitch) > 0.0001)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Rebuilds the referenced section from the roof buffer into a temporary Section and
        /// compares the crease structure. It returns true only when the two differ. Standards mode,
        /// a missing base section, an equal structure or any exception all give false.
        /// </summary>
        private bool NeedComputeSurfaces(Section referencedSection)
        {
            try
            {
                if (mSetStandards)
                {
                    return false;
                }

                BaseRoofSection bs = mTheRoofBuffer.FindRoofSection(referencedSection.BaseObjectReference, true);
                if (bs == null)
                {
                    return false;
                }

                Section fakeSection = new Section(bs.SectionProperties.Data.ReferenceEdge, false);
                bs.CreateAndFillSectionData(ref fakeSection);

                if (SectionsHaveEqualSecStructure(referencedSection, fakeSection))
                {
                    return false;
                }

                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Returns the largest positive distance from the base section's reference edge to any
        /// point of the crease's surfaces. If no such distance exists, or the roof buffer, base
        /// section or matching crease cannot be found, it returns 4.5. As a side effect the crease
        /// receives the CreaseReference of the base crease with the same index, and this happens
        /// before its surfaces are read.
        /// </summary>
        private double GetHipSectionWidth(Crease crease)
        {
            double width = 4.5;
            double myW = -1;

            if (mTheRoofBuffer == null)
            {
                return width;
            }

            try
            {
                BaseRoofSection baseSec = mTheRoofBuffer.FindRoofSection((mSecLeft != null ? mSecLeft : mSecRight).BaseObjectReference);
                if (baseSec == null)
                {
                    return width;
                }

                BaseObjectCollList bocll = baseSec.FindChildren(typeof(BaseRoofCrease), false);
                if (bocll.Count < 1)
                {
                    return width;
                }

                // The crease is matched by position among the base section's BaseRoofCrease
                // children, so an index past their count keeps the default.
                if (crease.CreaseIndex >= bocll.Count)
                {
                    return width;
                }

                BaseRoofCrease brc = (bocll[crease.CreaseIndex]) as BaseRoofCrease;

                crease.CreaseReference = brc.CreaseProperties.Data.CreaseReference;

                Vector2 upVec = new Vector2();
                Brivelin.CyMath.Geo2D.Line2 line = new Brivelin.CyMath.Geo2D.Line2(baseSec.SectionProperties.Data.ReferenceEdge);

                foreach (GarmeZo.GarmeZoSurface surface in crease.GetSurfaces())
                {
                    foreach (GarmeZo.GarmeZoEdge edge in surface.Points)
                    {
                        upVec.x = edge.x;
                        upVec.y = edge.y;
                        double dist = line.GetDistanceTo(upVec);
                        // Example: point distances of 1.2, 3.8 and 0 give 3.8. Points exactly on
                        // the edge line never count.
                        if (dist > 0 && dist > myW)
                        {
                            myW = dist;
                        }
                    }
                }

                if (myW > 0)
                {
                    width = myW;
                }

                return width;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return width;
            }
        }

        /// <summary>
        /// Only in dormer mode with a parent section: clones the parent section and its opposite,
        /// links the clones to each other, and wraps them in a calculator sharing mTheRoofBuffer.
        /// That calculator is computed at once and returned whether ComputeSection succeeded or
        /// not.
        /// </summary>
        protected SectionPairCalculator CreateParentRoofSection()
        {
            if (mDormerWithShed != true)
            {
                return null;
            }

            if (mDormerParentSection == null)
            {
                return null;
            }

            Section parentLeftSection = mDormerParentSection.Clone() as Section;
            Section parentRightSection = null;

            if (parentLeftSection.OppoSection != null)
            {
                parentRightSection = parentLeftSection.OppoSection.Clone() as Section;
                parentLeftSection.OppoSection = parentRightSection;
                parentRightSection.OppoSection = parentLeftSection;
            }

            SectionPairCalculator calc = new SectionPairCalculator(parentLeftSection, parentRightSection, mTheRoofBuffer);
            bool computed = calc.ComputeSection();
            return calc;
        }

        /// <summary>
        /// Draws the parent roof behind the dormer transparently: its ceiling at the parent left
        /// section's width, then its left section only.
        /// </summary>
        protected void CreateBackSectionForDormer(SectionPairCalculator parentRoof)
        {
            if (parentRoof == null)
            {
                return;
            }

            DrawFilledPoints(parentRoof.mSecLeft.SectionWidth, mCeilingHeight, true);
            DrawSection(parentRoof.mSecLeft, true, true);
        }

        /// <summary>
        /// Runs the whole rebuild in a fixed order. The parent calculator must exist before
        /// ComputeSection(parent), which trims the dormer's first crease to the parent rafter. The
        /// parent back section is added before the dormer, so the dormer's primitives come later in
        /// the sketch. Exceptions are logged with their stack trace.
        /// </summary>
        public virtual void CreateSectionPair(int LeftHighlightCreaseIndex, int RightHighlightCreaseIndex)
        {
            try
            {
                sketchDynamic.Clear(false);
                sketchDynamic.DecimalPlaces = 3;
                mLeftHighlightedIndex = LeftHighlightCreaseIndex;
                mRightHighlightedIndex = RightHighlightCreaseIndex;

                SectionPairCalculator parentSectionCalc = CreateParentRoofSection();

                ComputeSection(parentSectionCalc);

                CreateBackSectionForDormer(parentSectionCalc);

                DrawSectionPair();
                sketchDynamic.ZoomAll(20.0);

            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Sizes the creases. With two sections, the last creases' rafter lines are intersected and
        /// the ridge point splits the width when auto width applies, followed by ridge purlins,
        /// straps, battens, eaves heights and eaves caps. With one section, the width may come from
        /// the surfaces and centre purlins and battens are computed. It returns false when there
        /// are no sections, when both last creases are verges, or on an exception.
        /// </summary>
        public bool ComputeSection()
        {
            try
            {
                mNeedComputeSurfaces = true;

                if (mSecLeft == null && mSecRight == null)
                {
                    return false;
                }

                if (mSecLeft != null && mSecRight != null)
                {
                    mSecLeft.SetParents();
                    mSecLeft.CalcCreases();
                    mSecRight.SetParents();
                    mSecRight.CalcCreases();

                    double ceiling = mSecLeft.CeilingWidth;
                    Crease leftCr = mSecLeft.LastCrease;
                    Crease rightCr = mSecRight.LastCrease;
                    // Two verge ends leave no sloped rafters to meet, so no ridge point can be
                    // found.
                    if (leftCr.IsVerge == true)
                    {
                        if (rightCr.IsVerge == true)
                        {
                            return false;
                        }
                    }

                    Brivelin.CyMath.Geo2D.Line2 aLine;
                    Brivelin.CyMath.Geo2D.Line2 rLine;
                    Vector2 puntInter;
                    double roofWidth = 0;
                    double contour1 = 0, contour2 = 0;

                    // A verge rafter line starts at its LayerDistance and is later shifted by
                    // -Overhang. A normal left rafter starts at x = 0.
                    if (leftCr.IsVerge)
                    {
                        contour1 = leftCr.LayerDistance;
                    }

                    aLine = new Brivelin.CyMath.Geo2D.Line2();
                    aLine.p1.y = leftCr.LayerHeight;
                    aLine.p1.x = contour1;
                    aLine.p2.x = aLine.p1.x + 100 * Brivelin.CyMath.Util.Cos(leftCr.Pitch);
                    aLine.p2.y = aLine.p1.y + 100 * Brivelin.CyMath.Util.Sin(leftCr.Pitch);

                    if (leftCr.IsVerge)
                    {
                        aLine.CreateParallel(-leftCr.Overhang, aLine);
                    }

                    if (rightCr.IsVerge)
                    {
                        contour2 = ceiling - rightCr.LayerDistance;
                    }
                    else
                    {
                        contour2 = ceiling;
                    }

                    rLine = new Brivelin.CyMath.Geo2D.Line2();
                    rLine.p1.y = rightCr.LayerHeight;
                    rLine.p1.x = contour2;
                    // The right rafter starts at the ceiling width, or at the ceiling width minus
                    // LayerDistance for a verge, and rises towards smaller x.
                    rLine.p2.x = rLine.p1.x - 100 * Brivelin.CyMath.Util.Cos(rightCr.Pitch);
                    rLine.p2.y = rLine.p1.y + 100 * Brivelin.CyMath.Util.Sin(rightCr.Pitch);

                    if (rightCr.IsVerge)
                    {
                        rLine.CreateParallel(-rightCr.Overhang, rLine);
                    }

                    puntInter = new Vector2();
                    Brivelin.CyMath.Geo2D.Line2.IntersectLineResult result = aLine.IntersectLine(rLine, puntInter);
                    bool compute = false;

                    // rafter section width
                    roofWidth = puntInter.x;
                    if (roofWidth > leftCr.LayerDistance)
                    {
                        if (roofWidth < (ceiling - rightCr.LayerDistance))
                        {
                            if (((Section)leftCr.ParentSection).AutoSectionWidth == true)
                            {
                                compute = true;
                            }
                        }
                    }

                    if (compute)
                    {
                        if (((Section)leftCr.ParentSection).AutoSectionWidth == true)
                        {
                            leftCr.SectionWidth = puntInter.x - leftCr.LayerDistance;
                            rightCr.SectionWidth = ceiling - puntInter.x - rightCr.LayerDistance;
                            leftCr.ComputeHeight();
                            rightCr.ComputeHeight();
                        }
                        else
                        {
                            if (Brivelin.CyMath.Util.Abs(leftCr.SectionWidth) < 0.00001)
                            {
                                if (!leftCr.IsVerge)
                                {
                                    leftCr.SectionWidth = 4;
                                }
                            }

                            if (Brivelin.CyMath.Util.Abs(leftCr.SectionWidth) < 0.00001)
                            {
                                if (!leftCr.IsVerge)
                                {
                                    leftCr.SectionWidth = 4;
                                }
                            }
                        }
                    }

                    // Verge creases are always given a width of 0, whatever the intersection gave.
                    if (leftCr.IsVerge == true)
                    {
                        leftCr.SectionWidth = 0;
                    }

                    if (rightCr.IsVerge == true)
                    {
                        rightCr.SectionWidth = 0;
                    }

                    bool computedRidgePurlin = mSecLeft.ComputeRidgePurlin(false);
                    mSecLeft.RidgeStraps.Compute();

                    bool computedRidgePurlin2 = mSecRight.ComputeRidgePurlin(false);
                    bool computedLeftBattens = leftCr.Battens.Compute();
                    bool computedRightBattens = rightCr.Battens.Compute();

                    leftCr.EavesHeight = leftCr.GetEavesHeight(leftCr.LayerHeight);
                    rightCr.EavesHeight = rightCr.GetEavesHeight(rightCr.LayerHeight);

                    mSecLeft.EavesCapCrease.Compute();
                    mSecRight.EavesCapCrease.Compute();
                }
                else
                {
                    Section referenceSection = null;
                    if (mSecLeft != null)
                    {
                        referenceSection = mSecLeft;
                    }
                    else if (mSecRight != null)
                    {
                        referenceSection = mSecRight;
                    }
                    else
                    {
                        return false;
                    }

                    Crease cr = referenceSection.LastCrease;

                    referenceSection.SetParents();
                    referenceSection.CalcCreases();

                    // The single-section path is the only one that recomputes
                    // mNeedComputeSurfaces.
                    mNeedComputeSurfaces = NeedComputeSurfaces(referenceSection);

                    // hip section
                    if (referenceSection.AutoSectionWidth == true)
                    {
                        if (mGetHipSectionWidthFromSurface == true)
                        {
                            cr.SectionWidth = GetHipSectionWidth(cr);
                        }
                    }

                    // A verge returns here with width 0 and its eaves height. This also skips the
                    // standards ridge purlin recompute below.
                    if (cr.IsVerge)
                    {
                        cr.SectionWidth = 0;
                        cr.EavesHeight = cr.GetEavesHeight();
                        return true;
                    }

                    cr.EavesHeight = cr.GetEavesHeight();
                    cr.ComputeCentrePurlins();
                    bool computedCentreLathing = cr.Battens.Compute();
                    cr.EavesHeight = cr.GetEavesHeight();
                }

                // In standards mode the left ridge purlin is recomputed with argument true and its
                // straps follow.
                if ((mSetStandards == true) & (mSecLeft != null))
                {
                    bool computedRidgePurlin = mSecLeft.ComputeRidgePurlin(true);
                    mSecLeft.RidgeStraps.Compute();
                }

                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Runs ComputeSection. Then, for a dormer over a parent roof, it trims the left section's
        /// first crease so its rafter ends on the parent roof. The rafter line is shifted by
        /// DormerOffsetX into parent coordinates and intersected with the parent's left section. On
        /// a hit the width becomes the hit x minus LayerDistance and offset, at least 0.1. The
        /// crease is then jointed to the parent crease, and creases and battens are recomputed.
        /// </summary>
        public bool ComputeSection(SectionPairCalculator parentRoof)
        {
            try
            {
                bool success = ComputeSection();
                if (success == true)
                {
                    if (parentRoof != null)
                    {
                        Crease vergeCrease = mSecLeft.RoofCreases[0] as Crease;
                        if (vergeCrease.Typ == eCreaseTyp.Dormer)
                        {
                            // Cleared first, so without an intersection the dormer crease stays
                            // unjointed.
                            vergeCrease.JointedCrease = null;
                            Brivelin.CyMath.Vector2 insPoint = new Brivelin.CyMath.Vector2();
                            Brivelin.CyMath.Geo2D.Line2 raftLine = vergeCrease.GetRafterLine();
                            raftLine.p1.x += DormerOffsetX;
                            raftLine.p2.x += DormerOffsetX;
                            Crease intersectCrease = null;
                            intersectCrease = parentRoof.mSecLeft.GetIntersectionPoint(raftLine, insPoint);
                            if(intersectCrease != null)
                            {
                                // Example: offset 2, hit at x 5.5 and LayerDistance 0.5 give 3.0.
                                // A hit at x 2.4 would give -0.1, which is raised to 0.1.
                                vergeCrease.SectionWidth = vergeCrease.FixWidth = Brivelin.CyMath.Util.Max(0.1, insPoint.x - vergeCrease.LayerDistance - DormerOffsetX);
                                vergeCrease.JointedCrease = intersectCrease;
                                this.mSecLeft.CalcCreases();
                                vergeCrease.Battens.Compute();
                            }
                        }
                    }
                }

                return success;
            }
            catch (Exception ex)
            {
                Globals.ShowError(ex);
                return false;
            }
        }

        /// <summary>
        /// Replaces the contents of the given sketch with this sketch's primitives, each with its
        /// own control, and copies the decimal places. It then zooms with the same margin of 20
        /// that CreateSectionPair uses.
        /// </summary>
        public void UpdateSketchDynamic(SketchDynamic sketch)
        {
            sketch.Clear(false);
            sketch.DecimalPlaces = sketchDynamic.DecimalPlaces;

            foreach (SketchItem item in sketchDynamic.GetPrimitives())
            {
                int idx = sketch.AddPrimitive(item.Element, item.Control);
            }

            sketch.ZoomAll(20.0);
        }

        /// <summary>
        /// Builds Section data for a roof section and its opposite, with the first unmirrored and
        /// the opposite mirrored. On a plain roof with both sections, the one with the lower index
        /// in the roof goes to the left and the two are linked as partners. sectionChanged is only
        /// ever set to true, on a swap, never reset. It returns false when the section has neither
        /// a dormer nor a roof parent, or on an exception.
        /// </summary>
        public static bool InitSectionPairData(BaseRoofSection baseSection1, ref Section outLeft, ref Section outRight, ref bool sectionChanged)
        {
            try
            {
                BaseDormerShape dormer = null;
                BaseRoofShape roof = null;
                outLeft = outRight = null;
                BaseRoofSection oppositeSection = baseSection1.OpposideSection;

                dormer = baseSection1.FindParent(typeof(BaseDormerShape)) as BaseDormerShape;
                if (dormer == null)
                {
                    roof = baseSection1.ParentRoofShape;
                    if (roof == null)
                    {
                        return false;
                    }
                }

                if (baseSection1 != null)
                {
                    baseSection1.CreateAndFillSectionData(ref outLeft);
                    outLeft.Mirroring = false;
                }

                if (oppositeSection != null)
                {
                    oppositeSection.CreateAndFillSectionData(ref outRight);
                    outRight.Mirroring = true;
                }

                if (dormer == null && roof != null && outLeft != null && outRight != null)
                {
                    int sectionIndex = roof.FindRoofSectionIndex(baseSection1);
                    // Example: baseSection1 at index 3 and its opposite at index 1 swap, so the
                    // opposite section becomes the left one.
                    if (roof.FindRoofSectionIndex(oppositeSection) < sectionIndex)
                    {
                        Section swap = outLeft;
                        outLeft = outRight;
                        outRight = swap;
                        sectionChanged = true;
                    }

                    outLeft.OppoSection = outRight;
                    outRight.OppoSection = outLeft;
                }

                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Any section type other than eLeft and eRight returns the left section.
        /// </summary>
        public Section GetSection(eSectionType secType)
        {
            switch (secType)
            {
                case eSectionType.eLeft:
                    return mSecLeft;
                case eSectionType.eRight:
                    return mSecRight;
                default:
                    return mSecLeft;
            }
        }

        /// <summary>
        /// The perpendicular distance from the parent reference edge's start point to this left
        /// section's reference edge, or 0 without a parent section. As a distance it is never
        /// negative, and it is used as the dormer's horizontal shift in both drawing and computing.
        /// </summary>
        public double DormerOffsetX
        {
            get
            {
                if (mDormerParentSection == null)
                {
                    return 0;
                }

                Brivelin.CyMath.Geo3D.Line3 referenceEdge = mSecLeft.ReferenceEdge;
                Brivelin.CyMath.Geo3D.Line3 dp = mDormerParentSection.ReferenceEdge;

                Vector3 pp = referenceEdge.PerpendicularPoint(dp.p1);
                double dist = pp.GetDistanceTo(dp.p1);
                return dist;
            }
        }

    }
}
