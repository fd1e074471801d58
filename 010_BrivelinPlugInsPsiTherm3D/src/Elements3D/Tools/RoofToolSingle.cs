/*
 * Drives an interactive tool for a single-slope roof, taking up to four clicked points. While the
 * cursor moves, CursorCreateGroundPoly turns the placed points plus the cursor into a rectangular
 * ground outline. SetCustomRoofSections keeps the default crease only on the first section and
 * makes every other section vertical. SetStatusbarText prompts for the next point based on Count.
 * TransferPoint ends the tool once four points are in.
 */
using System;
using System.Linq;
using System.Text;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;
using Brivelin.CyMath;
using WindingRule = Brivelin.CyMath.Util.WindingRule;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools
{
    public class RoofToolSingle : RoofToolBase
    {
        /// <summary>
        /// Turns off the working-plane restriction and clears any reference plane, then resets the
        /// tool so it starts with no points.
        /// </summary>
        public RoofToolSingle(Document doc, BFoil foil, string undoText)
            : base(doc, foil, 0, undoText)
        {
            restrictToWorkingPlane = false;
            referencePlane = null;
            Tool.Result result = ResetTool();
        }

        public override void SetStatusbarText()
        {
            // The base text is replaced whenever Count is 0 to 3. The right-click hint is added
            // only after the first or second point.
            base.SetStatusbarText();
            if (Count == 0)
            {
                Application.StatusbarText = ResourceHelper.GetString("Roof.SelectCreaseToEdit");
            }
            else if (Count == 1)
            {
                Application.StatusbarText = ResourceHelper.GetString("Roof.InsertSecondPoint");
            }
            else if (Count == 2)
            {
                Application.StatusbarText = ResourceHelper.GetString("Roof.InsertThirdPoint");
            }
            else if (Count == 3)
            {
                Application.StatusbarText = ResourceHelper.GetString("Roof.InsertFourthPoint");
            }

            if (Count >= 1)
            {
                if (Count < 3)
                {
                    Application.StatusbarText += ResourceHelper.GetString("Main.InsertAnotherPointRightClick");
                }
            }
        }
        /// <summary>
        /// Works on copies of the placed points, because the three-point branch swaps vertices in
        /// place and must not change Poly.
        /// </summary>
        protected override Poly3 CursorCreateGroundPoly()
        {
            Poly3 poly3 = new Poly3();
            foreach (Vector3 vertex in Poly.Points)
            {
                poly3.Points.Add(new Vector3(vertex));
            }

            // The cursor is added only when it is more than 0.01 from the last placed point, so
            // resting on that point does not create a duplicate vertex.
            if (Poly.Points[Poly.Points.Count - 1].GetDistanceTo(this.TargetPoint) > 0.01)
                poly3.Points.Add(new Vector3(this.TargetPoint));

            if (poly3.Points.Count < 2)
                return poly3;

            // With two points, the eave runs from point 0 to point 1, and the rectangle is built
            // one unit deep to its left. Example: (0,0),(4,0) gives direction (1,0) and
            // perpendicular (0,1), which adds (4,1) and (0,1).
            if (poly3.Points.Count == 2)
            {
                Vector3 delta1 = poly3.Points[1] - poly3.Points[0];
                delta1.Normalize();
                Vector3 delta2 = new Vector3(-delta1.y, delta1.x, 0);
                poly3.Points.Add(poly3.Points[1] + (delta2 * 1.0));
                int num;
                num = poly3.Points.Add(poly3.Points[0] + (delta2 * 1.0));

            }
            else if (poly3.Points.Count == 3)
            {
                // The third point's distance from the eave line sets the depth, and the code
                // treats that distance as signed.
                Line3 eaveLine = new Line3(poly3.Points[0], poly3.Points[1]);
                double eaveLengthNeg = eaveLine.GetDistanceTo(poly3.Points[2]);
                // A negative distance means the third point is on the right. Swapping the first
                // two points reverses the eave, so the left-hand perpendicular then points toward
                // it.
                if (eaveLengthNeg < -1e-6)
                {
                    Vector3 help = new Vector3(poly3.Points[0]);
                    poly3.Points[0].CopyValuesFrom(poly3.Points[1]);
                    poly3.Points[1].CopyValuesFrom(help);
                    eaveLengthNeg = Math.Abs(eaveLengthNeg);
                }
                // A depth under 0.001 becomes 1 so the rectangle never collapses. After that the
                // third point is dropped, and it lives on only as the depth. Example:
                // (0,0),(4,0),(2,3) gives depth 3 and the corners (4,3),(0,3).
                if (Math.Abs(eaveLengthNeg) < 0.001) eaveLengthNeg = 1.0;
                poly3.Points.RemoveAt(2);

                Vector3 delta1 = poly3.Points[1] - poly3.Points[0];
                double orig_sz;
                orig_sz = delta1.Normalize();

                Vector3 delta2 = new Vector3(-delta1.y, delta1.x, 0);
                poly3.Points.Add(poly3.Points[1] + (delta2 * eaveLengthNeg));
                int num;
                num = poly3.Points.Add(poly3.Points[0] + (delta2 * eaveLengthNeg));
            }
            poly3.Winding = WindingRule.CounterClockwise;

            return poly3;
        }

        /// <summary>
        /// Applies only when there are at least two sections.
        /// </summary>
        protected override void SetCustomRoofSections(RoofStyleBaseProperties roofStypeProps)
        {
            // simple roof
            if (roofStypeProps.RoofSections.Count > 1)
            {
                for (int i = 0; i < 1; i++)
                    roofStypeProps.RoofSections[i].RoofCreases[0].CopyValuesFrom(roofStypeProps.DefaultSection.RoofCreases[0]);

                for (int i = 1; i < roofStypeProps.RoofSections.Count; i++)
                {
                    // A pitch of pi/2 (90 degrees) with zero overhang turns each section after the
                    // first into a vertical face, so only the first section slopes.
                    roofStypeProps.RoofSections[i].RoofCreases[0].Pitch = Math.PI / 2.0;
                    roofStypeProps.RoofSections[i].RoofCreases[0].Overhang = 0.0;
                }
            }
        }
        public override Tool.Result TransferPoint()
        {
            Tool.Result result = base.TransferPoint();
            // Count is checked after the base call, so the tool finishes right after the fourth
            // point is taken.
            if (Count >= 4)
            {
                return Tool.Result.Finished;
            }
            return result;
        }
    }
}
