/*
 * Drives an interactive tool for a valley roof, which passes 1 where the single-slope tool passes
 * 0. CursorCreateGroundPoly fills out the placed points plus the cursor into a six-vertex L-shaped
 * ground outline for two, three or four points. SetCustomRoofSections keeps the default crease on
 * the first two sections and makes the rest vertical. SetStatusbarText prompts for up to six
 * points.
 */
using System;
using System.Linq;
using System.Text;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;
using Brivelin.CyMath;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools
{
    public class RoofToolValleyRafter : RoofToolBase
    {
        /// <summary>
        /// Same setup as the single-slope tool: no working-plane restriction, no reference plane,
        /// and a reset to an empty state.
        /// </summary>
        public RoofToolValleyRafter(Document doc, BFoil foil, string undoText)
            : base(doc, foil, 1, undoText)
        {
            restrictToWorkingPlane = false;
            referencePlane = null;
            Tool.Result result = ResetTool();
        }

        public override void SetStatusbarText()
        {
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
            else if (Count == 4)
            {
                Application.StatusbarText = ResourceHelper.GetString("Roof.InsertFifthPoint");
            }
            else if (Count == 5)
            {
                Application.StatusbarText = ResourceHelper.GetString("Roof.InsertSixthPoint");
            }

            if (Count >= 1)
            {
                // The right-click hint is shown only after the first, second or third point.
                if (Count < 4)
                {
                    Application.StatusbarText += ResourceHelper.GetString("Main.InsertAnotherPointRightClick");
                }
            }
        }
        protected override Poly3 CursorCreateGroundPoly()
        {
            Poly3 poly3 = new Poly3();
            foreach (Vector3 vertex in Poly.Points)
            {
                // Unlike the single-slope tool, the placed vectors themselves are added rather
                // than copies. This branch only adds points and never changes existing ones.
                int index = poly3.Points.Add(vertex);
            }

            if (Poly.Points[Poly.Points.Count - 1].GetDistanceTo(this.TargetPoint) > 0.01)
                poly3.Points.Add(new Vector3(this.TargetPoint));

            if (poly3.Points.Count < 2)
                return poly3;

            // If the first two points are less than 0.001 apart, the outline is returned as it is,
            // because the edge has no usable direction.
            if (poly3.Points[0].GetDistanceTo(poly3.Points[1]) < 1e-3)
                return poly3;

            // The offsets are not normalized, so the first edge's length sets every size. Example:
            // (0,0),(2,0) gives delinc (2,0) and delperp (0,2), which adds
            // (2,-2),(4,-2),(4,2),(0,2) and forms an L-shaped hexagon.
            if (poly3.Points.Count == 2)
            {
                Vector3 delinc = poly3.Points[1] - poly3.Points[0];
                Vector3 delperp = new Vector3(-delinc.y, delinc.x, 0);

                //additional points for ridge
                int index = poly3.Points.Add(poly3.Points[1] - delperp);
                index = poly3.Points.Add(poly3.Points[2] + delinc);

                //additional points for eaves
                index = poly3.Points.Add(poly3.Points[3] + delperp * 2.0);
                index = poly3.Points.Add(poly3.Points[4] - delinc * 2.0);
            }
            else if (poly3.Points.Count == 3)
            {
                Line3 eaveLine = new Line3(poly3.Points[0], poly3.Points[1]);
                double eaveLengthNeg = eaveLine.GetDistanceTo(poly3.Points[2]);
                // A third point more than 1e-4 on the left of the first edge gives an empty
                // outline, so only points on or to the right of that edge are accepted.
                if(eaveLengthNeg > 1e-4)
                {
                    return new Poly3();
                }

                // Continues from the third point using the second edge. Example:
                // (0,0),(2,0),(2,-2) gives delinc2 (0,-2) and delperp2 (2,0), which adds
                // (4,-2),(4,2),(0,2), the same hexagon as the two-point case.
                Vector3 delinc = poly3.Points[1] - poly3.Points[0];
                Vector3 delperp = new Vector3(-delinc.y, delinc.x, 0);
                Vector3 delinc2 = poly3.Points[2] - poly3.Points[1];
                Vector3 delperp2 = new Vector3(-delinc2.y, delinc2.x, 0);

                //additional points for ridge
                int index = poly3.Points.Add(poly3.Points[2] + delperp2);
                index = poly3.Points.Add(poly3.Points[3] - delinc2 * 2.0);

                //additional points for eaves
                index = poly3.Points.Add(poly3.Points[0] + delperp);
            }
            else if (poly3.Points.Count == 4)
            {
                Line3 eaveLine = new Line3(poly3.Points[0], poly3.Points[1]);
                double eaveLengthNeg = eaveLine.GetDistanceTo(poly3.Points[2]);
                // Uses the same side check as the three-point case. Here point 3 is user-placed,
                // so only the last ridge point and the closing eave point are derived.
                if (eaveLengthNeg > 1e-4)
                {
                    return new Poly3();
                }

                Vector3 delinc = poly3.Points[1] - poly3.Points[0];
                Vector3 delperp = new Vector3(-delinc.y, delinc.x, 0);
                Vector3 delinc2 = poly3.Points[2] - poly3.Points[1];
                Vector3 delperp2 = new Vector3(-delinc2.y, delinc2.x, 0);

                //additional points for ridge
                int index = poly3.Points.Add(poly3.Points[3] - delinc2 * 2.0);

                //additional points for eaves
                index = poly3.Points.Add(poly3.Points[0] + delperp);
            }

            return poly3;
        }

        protected override void SetCustomRoofSections(RoofStyleBaseProperties roofStypeProps)
        {
            // valley roof
            if (roofStypeProps.RoofSections.Count > 2)
            {
                for (int i = 0; i < 2; i++)
                    roofStypeProps.RoofSections[i].RoofCreases[0].CopyValuesFrom(roofStypeProps.DefaultSection.RoofCreases[0]);

                for (int i = 2; i < roofStypeProps.RoofSections.Count; i++)
                {
                    // Sections after the first two become vertical faces with zero overhang.
                    roofStypeProps.RoofSections[i].RoofCreases[0].Pitch = Math.PI / 2.0;
                    roofStypeProps.RoofSections[i].RoofCreases[0].Overhang = 0.0;
                }
            }
        }
    }
}
