/*
 * Builds and fits two kinds of end dormer onto a main roof section: one whose side wings use
 * crease type WingTrapezoidal under a front crease of type Shed, and one whose side wings use
 * WingTriangle under a GableEnd front. For each kind, CreateSections sets up a front section and a
 * left and right section in local dormer coordinates. The front edge runs along x from 0 to the
 * dormer width, and each wing edge runs one unit in y from one end of the front edge. Realize
 * later reads the section data held in Inf and fits it against the main roof. The first kind
 * computes its wing geometry itself and adds three sections to the roof style, while the second
 * adjusts wing heights and overhangs and hands over to the base class. Wing and front lines are
 * answered from the stored section data.
 */
using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyAEC.Elements.Roof;

using GarmeZo;

namespace Brivelin.CyAEC.Elements.Roof.DormerCreators
{
    #region concrete classes for end dormers with ref in and ref on
    #region end dormers
    /// <summary>
    /// "Gable End" dormer creator class
    /// </summary>
    internal class GableEndDormerCreator : EndDormerCreatorBase
    {
        public GableEndDormerCreator(DormerBaseProperties properties)
            : base(properties)
        { }

        /// <summary>
        /// Creates the three default sections so that both wing edges meet the front edge at its
        /// ends: the left wing edge runs from (0,1) down to the origin, and the right wing edge
        /// runs from (Width,0) up to (Width,1).
        /// </summary>
        public override void CreateSections()
        {
            _frontSec = new RoofSection(new Line3(0, 0, 0, Inf.Width, 0, 0));
            _frontSec.Type = RoofSectionType.Hipped;
            _frontSec.RoofCreases[0].Typ = eCreaseTyp.Shed;
            _frontSec.RoofCreases[0].Pitch = Util.DegreesToRadians(15);
            _frontSec.RoofCreases[0].Overhang = 0.2;
            _frontSec.RoofCreases[0].Height = 2.4;
            _frontSec.RoofCreases[0].SetComponentUsed(RoofComponentType.CollarBeam, false);
            _frontSec.RoofCreases[0].Purlins.Clear();

            _leftSec = new RoofSection(new Line3(0, 1, 0, 0, 0, 0));
            _leftSec.Type = RoofSectionType.Hipped;
            _leftSec.RoofCreases[0].Typ = eCreaseTyp.WingTrapezoidal;
            _leftSec.RoofCreases[0].Pitch = Util.DegreesToRadians(45);
            _leftSec.RoofCreases[0].Overhang = 0;
            _leftSec.RoofCreases[0].Height = 1;
            _leftSec.RoofCreases[0].Purlins.Clear();
            _rightSec = new RoofSection(new Line3(Inf.Width, 0, 0, Inf.Width, 1, 0));
            _rightSec.Type = RoofSectionType.Hipped;
            _rightSec.RoofCreases[0].Typ = eCreaseTyp.WingTrapezoidal;
            _rightSec.RoofCreases[0].Pitch = Util.DegreesToRadians(45);
            _rightSec.RoofCreases[0].Overhang = 0;
            _rightSec.RoofCreases[0].Height = 1;
            _rightSec.RoofCreases[0].Purlins.Clear();

            ApplyDefaults();

            // These assignments come after ApplyDefaults, so they override anything it sets for
            // the same fields: the wings get no jamb purlin width and no ridge purlin, and their
            // rafters are cut horizontally at one end only.
            _leftSec.JampPurlProps.Purlin.Size.x = 0;
            _leftSec.RidgePurlin.ToCreate = false;
            _leftSec.RoofCreases[0].Rafter.CutType1 = eRafterCutType.eHorizontal;
            _leftSec.RoofCreases[0].Rafter.CutType2 = eRafterCutType.eNothing;
            _rightSec.JampPurlProps.Purlin.Size.x = 0;
            _rightSec.RidgePurlin.ToCreate = false;
            _rightSec.RoofCreases[0].Rafter.CutType1 = eRafterCutType.eHorizontal;
            _rightSec.RoofCreases[0].Rafter.CutType2 = eRafterCutType.eNothing;

        }

        /// <summary>
        /// Maps both end points of a plan line through the matrix, treating them as points at z 0,
        /// and writes the results back into the same Line2, so the caller's line is changed in
        /// place.
        /// </summary>
        private void TransformLine(Line2 line, Matrix34 matrix)
        {
            line.p1 = matrix.MultPointUV(line.p1.x, line.p1.y, 0);
            line.p2 = matrix.MultPointUV(line.p2.x, line.p2.y, 0);
        }

        /// <summary>
        /// Fits the dormer in its local frame, with x along the front reference edge and y running
        /// into the roof. It then moves the results into plan with the reference edge's matrix, and
        /// adds a front section and two wing sections to the style, registered with indices 0, 1
        /// and 2.
        /// </summary>
        public override void Realize(GarmeZoSection roofSection, GarmeZoStyle roofStyle, int sectionIndex)
        {
            C1DormerSection SecFront = new C1DormerSection(Inf.SecFront.ReferenceEdge, roofSection, sectionIndex);
            RoofSection.CopyValuesTo(Inf.SecFront, SecFront);
            Line3 SecRefLineL = Inf.SecFront.ReferenceEdge;
            // A reference edge shorter than 0.0001 counts as degenerate, and the method returns
            // before anything is registered or added to the style.
            if (SecRefLineL.Length < 0.0001) return;

            RoofCrease CreaseFront = Inf.SecFront.RoofCreases[0];
            RoofCrease CreaseLeft = Inf.SecLeft.RoofCreases[0];
            RoofCrease CreaseRight = Inf.SecRight.RoofCreases[0];

            // SectionHeight is the plan distance from the main roof's base line to the dormer's
            // front edge; below it serves as the x position along the main roof's rafter profile.
            double SectionHeight = roofSection.BaseLine.GetDistanceTo(new Vector2(SecRefLineL.p1));
            double SectionWidth = 1;
            double WidthReduction = 0;
            // Shifting the dormer's rafter line by that distance lets its intersection with the
            // main roof profile mark where the two roofs meet. SectionWidth is the horizontal run
            // from the front to that point; with no intersection it stays 1 and no width reduction
            // applies.
            Line2 RefSec = SecFront.GetCrease(0).GetRafterLine();
            RefSec.p1.x += SectionHeight;
            RefSec.p2.x += SectionHeight;
            Vector2 IntP = new Vector2();
            if (roofSection.GetIntersectionPoint(RefSec, IntP) != null)
            {
                SectionWidth = IntP.x - SectionHeight;
                if (Inf.WithWidthTop)
                {
                    if (Inf.WidthTop < Inf.Width)
                    {
                        // Each side is drawn in by half the difference, e.g. Width 3 and WidthTop
                        // 2 give 0.5 per side, so the top edge spans x 0.5 to 2.5.
                        WidthReduction = 0.5 * (Inf.Width - Inf.WidthTop);
                    }
                }
            }

            // Rise of the dormer roof over its run, e.g. a run of 2 at 15° gives about 0.536.
            double SectionMaxHeight = SectionWidth * Util.Tan(CreaseFront.Pitch);

            // Unit directions from each front corner to the matching, possibly drawn-in, top
            // corner of the dormer roof.
            Vector3 nl = Vector3.Normalize(
                new Vector3(WidthReduction, SectionWidth, SectionMaxHeight));

            Vector3 nr = Vector3.Normalize(
                new Vector3(-WidthReduction, SectionWidth, SectionMaxHeight));


            Vector2 SectionMaxSize = new Vector2();
            // A vertical line at the dormer's position through the main roof profile puts the main
            // roof's height there into SectionMaxSize.y, and L2 is the crease it hits.
            RefSec = new Line2(SectionHeight, -100, SectionHeight, 100);
            GarmeZoCreaseBase L2 = roofSection.GetIntersectionPoint(RefSec, SectionMaxSize) as GarmeZoCreaseBase;

            // CreaseLeftHeight, used for both wings, is the main roof's drop over the front
            // overhang, e.g. 0.2 × tan 30° ≈ 0.115. height is how far the front crease rises above
            // the main roof at the dormer's front.
            double CreaseLeftHeight = CreaseFront.Overhang * Util.Tan(L2.Pitch);
            double height = CreaseFront.Height - SectionMaxSize.y;

            // Wing plan widths start from the stored FixWidth. Only a pitch strictly between 1°
            // and 89° replaces it with height / tan(pitch), e.g. height 1.2 at 45° gives 1.2, so
            // the division never uses a tangent near zero.
            double FixWidthL = CreaseLeft.FixWidth;
            double FixWidthR = CreaseRight.FixWidth;
            double slPitch = CreaseLeft.Pitch;
            double srPitch = CreaseRight.Pitch;

            double lPitchD = Util.RadiansToDegrees(CreaseLeft.Pitch);
            if (lPitchD > 1 && lPitchD < 89)
            {
                FixWidthL = height / Util.Tan(CreaseLeft.Pitch);
            }
            double rPitchD = Util.RadiansToDegrees(CreaseRight.Pitch);
            if (rPitchD > 1 && rPitchD < 89)
            {
                FixWidthR = height / Util.Tan(CreaseRight.Pitch);
            }
            // znl and znr point from each outer wing foot up to the front crease height in the xz
            // plane. Combining each with the matching roof direction gives znl1 and znr1, and the
            // angle of these from vertical (atan2 of horizontal length over z) becomes the wing
            // pitch.
            Vector3 znl = Vector3.Normalize(
                new Vector3(FixWidthL, 0, height));
            Vector3 znr = Vector3.Normalize(
                new Vector3(-FixWidthR, 0, height));
            Vector3 znl1 = znl * nl;
            Vector3 znr1 = nr * znr;
            Vector2 nln = new Vector2(znl1.x, znl1.y);
            double slPitch90 = Util.Atan2(nln.Length, znl1.z);
            // The plan part of that vector is turned a quarter turn, rightward for the left wing
            // and leftward for the right, then normalized to give each wing edge's plan direction.
            Vector2 lv = new Vector2(nln.y, -nln.x);
            double l = lv.Normalize();
            Vector2 nrn = new Vector2(znr1.x, znr1.y);
            double srPitch90 = Util.Atan2(nrn.Length, znr1.z);
            Vector2 rv = new Vector2(-nrn.y, nrn.x);
            double r = rv.Normalize();
            // The front line is extended past both corners by the wing plan widths. Each wing line
            // is one unit long and meets the matching end of that front line.
            Line2 frontLifted = new Line2(-FixWidthL, 0,
                Inf.Width + FixWidthR, 0);
            Line2 leftLifted = new Line2(frontLifted.p1.x + lv.x * 1, frontLifted.p1.y + lv.y * 1,
                frontLifted.p1.x, frontLifted.p1.y);
            Line2 rightLifted = new Line2(frontLifted.p2.x, frontLifted.p2.y,
                frontLifted.p2.x + rv.x * 1, frontLifted.p2.y + rv.y * (1));
            // mt is the wing slope, height over plan width, and -CreaseLeftHeight / mt is the
            // horizontal move that drops the wing by CreaseLeftHeight. The right slope is
            // negative, so its xb is positive and both feet move outward; e.g. slope 1 and drop
            // 0.115 put the left foot at -FixWidthL - 0.115.
            double mt = znl.z / znl.x;
            double xb = -CreaseLeftHeight / mt;
            Matrix34 MaL = Matrix34.Translation(xb, 0, 0);
            TransformLine(leftLifted, MaL);
            frontLifted.p1.x += xb;
            mt = znr.z / znr.x;
            xb = -CreaseLeftHeight / mt;
            MaL = Matrix34.Translation(xb, 0, 0);
            TransformLine(rightLifted, MaL);
            frontLifted.p2.x += xb;
            // po and pw are the top corners of the dormer roof; their distances from the wing
            // lines become the wings' FixWidth values.
            Vector2 po = new Vector2(WidthReduction, SectionWidth);
            Vector2 pw = new Vector2(Inf.Width - WidthReduction, SectionWidth);
            double ll = leftLifted.GetDistanceTo(po);
            double lr = rightLifted.GetDistanceTo(pw);

            // All lines so far are in the local frame; the matrix built from the reference edge's
            // two points carries them into the main roof's plan.
            Matrix34 mrt = Matrix34.FromTwoPoints(SecRefLineL.p1, SecRefLineL.p2);
            TransformLine(frontLifted, mrt);
            TransformLine(leftLifted, mrt);
            TransformLine(rightLifted, mrt);

            SecFront.BaseLine.p1 = frontLifted.p1;
            SecFront.BaseLine.p2 = frontLifted.p2;
            SecFront.GetCrease(0).Width = SectionWidth;

            Line3 finalLeftCreaseLine = new Line3(
                new Vector3(leftLifted.p1),
                new Vector3(leftLifted.p2));
            // The wing creases in Inf are overwritten before CopyValuesTo so the new sections
            // receive the fitted type, overhang, pitch and width. The wing height is the main roof
            // height minus the overhang drop.
            CreaseLeft.Typ = eCreaseTyp.WingTrapezoidal;
            CreaseLeft.Overhang = 0;
            CreaseLeft.Height = SectionMaxSize.y - CreaseLeftHeight;
            CreaseLeft.Pitch = Util.Atan2(nln.Length, znl1.z);
            CreaseLeft.FixWidth = ll;
            C1DormerSection secFLeft = new C1DormerSection(finalLeftCreaseLine, roofSection, sectionIndex);
            RoofSection.CopyValuesTo(Inf.SecLeft, secFLeft);
            secFLeft.GetCrease(0).WingSupported = Inf.CappedWing;
            Line3 finalRightCreaseLine = new Line3(
                new Vector3(rightLifted.p1),
                new Vector3(rightLifted.p2));
            CreaseRight.Typ = eCreaseTyp.WingTrapezoidal;
            CreaseRight.Overhang = 0;
            CreaseRight.Height = SectionMaxSize.y - CreaseLeftHeight;
            CreaseRight.Pitch = srPitch90;
            CreaseRight.FixWidth = lr;
            C1DormerSection secFRight = new C1DormerSection(finalRightCreaseLine, roofSection, sectionIndex);
            RoofSection.CopyValuesTo(Inf.SecRight, secFRight);
            secFRight.GetCrease(0).WingSupported = Inf.CappedWing;
            RegisterSection(Inf.SecFront, SecFront, 0);
            RegisterSection(Inf.SecLeft, secFLeft, 1);
            RegisterSection(Inf.SecRight, secFRight, 2);
            roofStyle.AddSection(SecFront);
            roofStyle.AddSection(secFLeft);
            roofStyle.AddSection(secFRight);
            // After the sections are added, only FixWidth and Pitch are written back. Pitch gets
            // its value from before the call, and FixWidth gets FixWidthL/R, which is the
            // pitch-derived width where the pitch was between 1° and 89°. Typ, Overhang and Height
            // keep the fitted values, and GetFrontLine reads these FixWidth values.
            CreaseLeft.FixWidth = FixWidthL;
            CreaseRight.FixWidth = FixWidthR;
            CreaseLeft.Pitch = slPitch;
            CreaseRight.Pitch = srPitch;
        }

        /// <summary>
        /// Without a capped wing there is no left wing line; otherwise the base class supplies it.
        /// </summary>
        public override Line3 GetLeftWingLine(PlanePN plane)
        {
            if (!Inf.CappedWing)
                return null;
            return base.GetLeftWingLine(plane);
        }

        public override Line3 GetRightWingLine(PlanePN plane)
        {
            if (!Inf.CappedWing)
                return null;
            return base.GetRightWingLine(plane);
        }

        /// <summary>
        /// Extends the front reference edge by the left wing's FixWidth before its start and the
        /// right wing's after its end, e.g. an edge from 0 to 3 with widths 0.5 and 0.4 becomes
        /// -0.5 to 3.4.
        /// </summary>
        public override Line3 GetFrontLine(PlanePN plane)
        {
            try
            {
                Line3 SecRefLineL = Inf.SecFront.ReferenceEdge.Clone() as Line3;
                Vector3 SecRefDir = Vector3.Normalize(SecRefLineL.p2 - SecRefLineL.p1);
                double leftOverhang = Inf.SecLeft.RoofCreases[0].FixWidth;
                double rightOverhang = Inf.SecRight.RoofCreases[0].FixWidth;
                SecRefLineL.p1 -= SecRefDir * leftOverhang;
                SecRefLineL.p2 += SecRefDir * rightOverhang;
                return SecRefLineL;
            }
            catch (Exception ex)
            {
                Brivelin.PrilaZo.Logging.Log(this, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }
    }

    /// <summary>
    /// "Half-Hipped" dormer creator class
    /// </summary>
    internal class HalfHippedDormerCreator : EndDormerCreatorBase
    {
        public HalfHippedDormerCreator(DormerBaseProperties properties)
            : base(properties)
        { }

        /// <summary>
        /// Uses the same local layout as the other creator: the front edge spans 0 to Width along
        /// x, and wing edges one unit long start at its ends. Only the front overhang is set here
        /// on a front section of type GableEnd.
        /// </summary>
        public override void CreateSections()
        {
            _frontSec = new RoofSection(new Line3(0, 0, 0, Inf.Width, 0, 0));
            _frontSec.Type = RoofSectionType.GableEnd;
            _frontSec.RoofCreases[0].Overhang = 0.2;
            _leftSec = new RoofSection(new Line3(0, 1, 0, 0, 0, 0));
            _leftSec.Type = RoofSectionType.Hipped;
            _leftSec.RoofCreases[0].Typ = eCreaseTyp.WingTriangle;
            _leftSec.RoofCreases[0].Pitch = Util.DegreesToRadians(45);
            _leftSec.RoofCreases[0].Overhang = 0;
            _leftSec.RoofCreases[0].Height = 1;
            _leftSec.RoofCreases[0].Purlins.Clear();
            _rightSec = new RoofSection(new Line3(Inf.Width, 0, 0, Inf.Width, 1, 0));
            _rightSec.Type = RoofSectionType.Hipped;
            _rightSec.RoofCreases[0].Typ = eCreaseTyp.WingTriangle;
            _rightSec.RoofCreases[0].Pitch = Util.DegreesToRadians(45);
            _rightSec.RoofCreases[0].Overhang = 0;
            _rightSec.RoofCreases[0].Height = 1;
            _rightSec.RoofCreases[0].Purlins.Clear();

            ApplyDefaults();

            // These are set after ApplyDefaults as in the other creator; here the ridge purlin
            // keeps whatever ApplyDefaults gives it.
            _leftSec.JampPurlProps.Purlin.Size.x = 0;
            _leftSec.RoofCreases[0].Rafter.CutType1 = eRafterCutType.eHorizontal;
            _leftSec.RoofCreases[0].Rafter.CutType2 = eRafterCutType.eNothing;
            _rightSec.JampPurlProps.Purlin.Size.x = 0;
            _rightSec.RoofCreases[0].Rafter.CutType1 = eRafterCutType.eHorizontal;
            _rightSec.RoofCreases[0].Rafter.CutType2 = eRafterCutType.eNothing;
        }

        /// <summary>
        /// Sets both wing creases' height to the main roof's height at the dormer's front edge, as
        /// found by ComputeHeightInDistance, and then lets the base class build the sections. These
        /// values are written into Inf's creases and remain there after the call.
        /// </summary>
        public override void Realize(GarmeZoSection roofSection, GarmeZoStyle roofStyle, int sectionIndex)
        {
            Vector3 refLineBegin = Inf.SecFront.ReferenceEdge.p1;
            double SectionHeight = roofSection.BaseLine.GetDistanceTo(new Vector2(refLineBegin));
            DoubleObject HeightAtBaseLine = new DoubleObject();
            bool res = roofSection.ComputeHeightInDistance(SectionHeight, HeightAtBaseLine);

            RoofCrease CreaseFront = Inf.SecFront.RoofCreases[0];
            RoofCrease CreaseLeft = Inf.SecLeft.RoofCreases[0];
            RoofCrease CreaseRight = Inf.SecRight.RoofCreases[0];

            CreaseLeft.Height = HeightAtBaseLine.Value;
            CreaseRight.Height = HeightAtBaseLine.Value;
            // The drop over the front overhang at the main roof pitch becomes the horizontal
            // overhang of each wing at its own pitch. A flat wing keeps its stored overhang.
            double defoffset = CreaseFront.Overhang * Util.Tan(roofSection.GetCrease(0).Pitch);
            // e.g. a 0.2 front overhang under a 30° main roof gives a drop of about 0.115, and a
            // 45° wing then gets an overhang of about 0.115.
            double tanLeft = Util.Tan(CreaseLeft.Pitch);
            double tanRight = Util.Tan(CreaseRight.Pitch);
            if (tanLeft != 0) CreaseLeft.Overhang = defoffset / tanLeft;
            if (tanRight != 0) CreaseRight.Overhang = defoffset / tanRight;
            base.Realize(roofSection, roofStyle, sectionIndex);
        }

        /// <summary>
        /// This kind has no lateral offset for any length.
        /// </summary>
        internal override double GetLateralOffset(double Length)
        {
            return 0;
        }

        /// <summary>
        /// Base wall setup runs first, and the wing walls are switched off after it, so these
        /// settings are the ones that remain.
        /// </summary>
        public override void SetupWalls()
        {
            base.SetupWalls();
            _leftSec.WallInfo.Create = false;
            _rightSec.WallInfo.Create = false;
        }

        /// <summary>
        /// This kind never supplies a wing line on either side.
        /// </summary>
        public override Line3 GetLeftWingLine(PlanePN plane)
        {
            return null;
        }

        public override Line3 GetRightWingLine(PlanePN plane)
        {
            return null;
        }
    }
    #endregion
    #endregion
}
