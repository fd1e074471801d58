/*
 * Builds the solids of a wooden stair flight on top of StaircaseBase. Compute runs the base
 * computation and then derives two step curves from the border distances, each shifted by the
 * stringboard thickness. CreateSolids reads those curves when it builds the treads, so Compute has
 * to run before it. CreateSolids sweeps a stringboard along each border curve, adds tread slabs,
 * adds rails, staves and newels for each side whose handrail is enabled, and lifts everything to
 * the start level. Any exception there is logged and gives a null result.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Materials;
using Brivelin.CyMath.Collections;
using Brivelin.CySolid.Collections;
using Brivelin.CyAEC.Elements.Stair.StairMath;
using ResourceHelper = Brivelin.CyAEC.ResourceHelper;

namespace A
{
   internal class WoodenFlight: StaircaseBase {

      public const double AngleTolerance = 1e-06;
      public const double IntersectionTolerance = 1e-12;
      public const double PointTolerance = 0.0001;

      /// <summary>
      /// Step curves lying inside the stringboards. They stay unset until CreateStepCurves runs,
      /// and CreateTreadPolygons reads them.
      /// </summary>
      private StairCurve m_stepCurveLeft;
      private StairCurve m_stepCurveRight;

      public WoodenFlight(Brivelin.CyAEC.Elements.Stair.BaseStairProperties prop): base(prop) { 
      }

      #region Funktionen
      /// <summary>
      /// Subtracts the stringboard thickness from the left border distance and adds it to the right
      /// one: with a thickness of 0.04, a left distance of 0.10 gives 0.06 and a right distance of
      /// 0.10 gives 0.14. A failed curve throws a BaseArgumentException with a localized message,
      /// so the method either returns true or throws.
      /// </summary>
      internal bool CreateStepCurves() {
         double litzenabAbstand = this.mBorderDistanceLeft - mProps.StringboardThickness;
         double litzenauAbstand = this.mBorderDistanceRight + mProps.StringboardThickness;

         if (!CreateBorderCurve(litzenabAbstand, out m_stepCurveLeft)) {
            throw new BaseArgumentException(ResourceHelper.GetString(PP.L(53018)));
         }
         if (!CreateBorderCurve(litzenauAbstand, out m_stepCurveRight)) {
            throw new BaseArgumentException(ResourceHelper.GetString(PP.L(53018)));
         }
         return true;
      }

      /// <summary>
      /// The base result is ignored; the method returns true whenever it does not throw.
      /// </summary>
      public override bool Compute() {
         base.Compute();
         this.CreateStepCurves();
         return true;
      }

      /// <summary>
      /// Collects one 3D tread outline per step that GetSteps yields along the step curves. Each
      /// outline is taken with the negated step shoulder as overhang. It is placed at the step's
      /// ZLevel minus the step thickness, which is its underside, because CreateSolids sweeps it
      /// upward by that same thickness: step 2 with height 0.18 and thickness 0.04 sits at 0.54 −
      /// 0.04 = 0.50. Null outlines and outlines with fewer than three points are skipped.
      /// </summary>
      private Poly3List CreateTreadPolygons() {
         try {
            Poly3List pl = new Poly3List();

            foreach (StairStepBase stufe in this.GetSteps(new StairStepBase(null, 0), this.m_stepCurveLeft, this.m_stepCurveRight)) {
               Poly2 treppenOben2D = stufe.GetPoly2(mProps.StepShoulder * -1, this.m_stepCurveLeft, this.m_stepCurveRight);
               if (treppenOben2D != null) {
                  if (treppenOben2D.Points.Count > 2) {
                     Poly3 treppenOben = new Poly3(treppenOben2D, stufe.ZLevel - this.mProps.StepThickness);
                     // Outlines with a negative signed area are reversed, so every tread has the
                     // same winding before it is swept.
                     if (treppenOben2D.SignedArea < 0)
                        treppenOben.Revert();
                     int num3 = pl.Add(treppenOben);
                  }
               }
            }
            return pl;
         } catch {
            throw;
         }
      }

      /// <summary>
      /// Builds one handrail as an NcTree beam. The side is chosen by reference equality with
      /// CurveBorderLeft, and any other curve counts as the right side. The argument then gets
      /// replaced by a handrail curve made from that border. Any failure, including an empty point
      /// list, is rethrown as a BaseArgumentException.
      /// </summary>
      private SolidCollList CreateHandrail(StairCurve m_KurveIn2D) {
         try {
            NcTree tr = new NcTree();
            bool lbHandlaufIstLinks = false;
            #region Links oder Rechts festlegen
            if (m_KurveIn2D == this.CurveBorderLeft) {
               lbHandlaufIstLinks = true;
            }
            #endregion

            #region Handlaufebne festlegen
            StairCurve linksHandlaufkurve = this.CreateHandrailCurve(0, 0.1, this.CurveBorderLeft);
            StairCurve rechtsHandlaufkurve = this.CreateHandrailCurve(0, 0.1, this.CurveBorderRight);
            bool hlEbene = this.mWinderDistributor.ProjectSteps(true, linksHandlaufkurve, rechtsHandlaufkurve);
            #endregion

            if (lbHandlaufIstLinks) {
               m_KurveIn2D = linksHandlaufkurve;
            } else {
               m_KurveIn2D = rechtsHandlaufkurve;
            }
            
            SolidCollList handrail = new SolidCollList();

            double dOffset = 0-mProps.DistanceStepToStringboard;
            Vector2List m_Module2D = m_KurveIn2D.CreateSpline(dOffset, true);
            Vector3List module3D = new Vector3List();
            Poly2 hQuerschnitt = StaircaseBase.CreateCrossSection(mProps.StringboardThickness / 2, mProps.FlightpanelThickness / 2, 0);
            // Each element contributes the rail parts that its own range cuts from the shared
            // offset spline, lifted to 3D. Elements with null parts, or whose end positions cannot
            // be found, add nothing.
            foreach (CurveBaseEle ele in m_KurveIn2D.Elements) {
               Vector2List HL = ele.CreateRailSplineParts(m_Module2D);
               if (HL != null) {
                  Vector2 ptA = new Vector2();
                  Vector2 ptE = new Vector2();
                  if (ele.GetPositionXY(ele.StartX, ref ptA)) {
                     if (ele.GetPositionXY(ele.EndX, ref ptE)) {
                        Vector3List model = ele.ProfileTo3D(HL);
                        if (ele is ArcStairCurve) {
                           foreach (Vector3 item in model) {
                              item.Tag = PP.L(53067);
                           }
                        }
                        module3D.AddRange(model);
                     }
                  }
               }
            }

            //Koordinaten des Anfangs und des Ende
            Vector3 p1 = module3D[0];
            // The first and last collected points set the beam direction. With no points, the
            // indexing throws and ends in the catch.
            Vector3 p2 = module3D[module3D.Count - 1];
            
            RayXYZ rayXYZ = new RayXYZ(p1.x, p1.y, p2.x -p1.x, p2.y-p1.y);

            NcNode comp = tr.Root.CreateBeamNode(true,PP.L(52231),rayXYZ,module3D,hQuerschnitt,mProps.mMatHandrailID);
            // Only each item's mCySolid is kept; a null result from the tree yields an empty list.
            SolidObjCollection handrailgeladet = tr.CreateSolids(null);
            if (handrailgeladet != null) {
               foreach (SolidObj item in handrailgeladet) {
                  Solid sobj = item.mCySolid;
                  handrail.Add(sobj);
               }
            }
            return handrail;
         } catch {
            throw new BaseArgumentException(ResourceHelper.GetString(PP.L(53074)));
         }
      }

      /// <summary>
      /// Builds the stringboard along one border curve. Two offset splines bound the board outline:
      /// one at minus DistanceStepToStringboard and one at plus FlightpanelThickness. For each
      /// curve element, both splines are clipped to the element and joined into a closed outline.
      /// The outline is then mapped into 3D along the element's start-to-end line and swept
      /// sideways by the board thickness. Any failure is rethrown as a BaseArgumentException.
      /// </summary>
      private SolidCollList CreateStringboard(StairCurve m_KurveIn2D) {
         try {
            bool lbHandlaufIstLinks = false;
            #region Links oder Rechts festlegen
            if (m_KurveIn2D == this.CurveBorderLeft) {
               lbHandlaufIstLinks = true;
            }

            #endregion
            SolidCollList stringboard = new SolidCollList();
            double dOffset = 0 - mProps.DistanceStepToStringboard;
            Vector2List m_Module2D = m_KurveIn2D.CreateSpline(dOffset, true);
            Vector2List übersetzung = m_KurveIn2D.CreateSpline(+mProps.FlightpanelThickness, true);
            m_Module2D.RemoveDuplicates(false);
            übersetzung.RemoveDuplicates(false);
            int num = m_Module2D.Count;
            // Each end point is pushed 2 units outward along its end segment, so the board
            // overshoots both ends. For points (0,0) and (1,0) the direction is (−1,0), and the
            // first point moves to (−2,0). Each spline needs at least two points after
            // de-duplication, otherwise the indexing throws.
            Vector2 vektor = m_Module2D[0] - m_Module2D[1];
            double laenge = vektor.Normalize();
            Vector2 vektor2 = m_Module2D[num - 1] - m_Module2D[num - 2];
            double laenge2 = vektor2.Normalize();
            m_Module2D[0].x += vektor.x * 2;
            m_Module2D[0].y += vektor.y * 2;
            m_Module2D[num - 1].x += vektor2.x * 2;
            m_Module2D[num - 1].y += vektor2.y * 2;
            #region Übersetzungsliste
            num = übersetzung.Count;
            vektor = übersetzung[0] - übersetzung[1];
            laenge = vektor.Normalize();
            vektor2 = übersetzung[num - 1] - übersetzung[num - 2];
            laenge2 = vektor2.Normalize();
            übersetzung[0].x += vektor.x * 2;
            übersetzung[0].y += vektor.y * 2;
            übersetzung[num - 1].x += vektor2.x * 2;
            übersetzung[num - 1].y += vektor2.y * 2;
            #endregion
            double han;
            // han is +1 on the left and −1 on the right. It sets the sign of the sweep depth and
            // of the block depth, and the side of the shift in ElementsIntersectInside.
            if (lbHandlaufIstLinks) {
               han = 1;
            } else {
               han = -1;
            }
            foreach (CurveBaseEle ele in m_KurveIn2D.Elements) {
               Vector2List m_Module2DEle = new Vector2List();
               Vector2List m_Module2DEle2 = ele.ClippSpline(m_Module2D);
               Vector2List m_Module2DEle2Ümgebungslinie = ele.ClippSpline(übersetzung);
               // An element is skipped when either spline has no part inside it.
               if (m_Module2DEle2 != null && m_Module2DEle2Ümgebungslinie != null) {
                  Vector3 p1 = new Vector3(m_Module2DEle2[0]);
                  Vector3 p2 = new Vector3(m_Module2DEle2[m_Module2DEle2.Count - 1]);
                  foreach (Vector2 pt in m_Module2DEle2) {
                     m_Module2DEle.Add(pt);
                  }
                  // Appending the second clip backwards turns the two edges into one loop: out
                  // along the first edge, back along the second.
                  for (int i = m_Module2DEle2Ümgebungslinie.Count - 1; i >= 0; i--) {
                     int num2 = m_Module2DEle.Add(m_Module2DEle2Ümgebungslinie[i]);
                  }
                  Vector2 ptA = new Vector2();
                  Vector2 ptE = new Vector2();
                  if (ele.GetPositionXY(ele.StartX, ref ptA)) {
                     if (ele.GetPositionXY(ele.EndX, ref ptE)) {
                        // The outline is in the element's local coordinates, where x starts at
                        // StartX. The product moves x to zero, applies the rotation and places the
                        // result on the line from the element's start point to its end point.
                        Matrix34 mt = Matrix34.Translation(0 - ele.StartX, 0, 0)
                                    * Matrix34.RotationX(0, -1)
                                    * Matrix34.FromTwoPoints(new Vector3(ptA), new Vector3(ptE));

                        Matrix4 mtd = new Matrix4(mt);
                        Poly2 pols = new Poly2(m_Module2DEle, true);
                        Poly3 s1d = new Poly3();
                        foreach (Vector2 pt in pols.Points) {
                           int i = s1d.Points.Add(mt.MultPoint(pt.x, pt.y, 0));
                        }

                        Solid tread = new Solid();
                        // The depth is the board thickness along local z, with its sign set by
                        // han. It is transformed without normalizing, so the sweep length follows
                        // the matrix.
                        Vector3 extr = mt.MultNormalNotNormalize(new Vector3(0.0, 0.0, mProps.StringboardThickness * han));
                        // The reversal is tied to the left side, where the sweep direction is
                        // positive.
                        if (lbHandlaufIstLinks) {
                           s1d.Revert();
                        }
                        tread.Sweep(s1d, extr, mProps.mMatStringboardID, mProps.mMatStringboardID, mProps.mMatStringboardID);

                        // The texture runs between the first and last points of the first-edge
                        // clip, mapped with the same matrix.
                        p1 = mt.MultPoint(p1);
                        p2 = mt.MultPoint(p2);
                        tread.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(p1, p2);

                        stringboard.Add(tread);
                        // Every element except the last gets a joint block; the last element is
                        // identified by reference.
                        int letztes = m_KurveIn2D.Elements.Count - 1;
                        if (ele != m_KurveIn2D.Elements[letztes]) {
                           #region Block erzeugen
                           int numpos = m_KurveIn2D.Elements.IndexOf(ele);
                           CurveBaseEle eins = ele;
                           CurveBaseEle zwei = (CurveBaseEle)m_KurveIn2D.Elements[numpos + 1];
                           Vector2List polyla = eins.ClippSpline(übersetzung);
                           Vector3 polylaende = new Vector3(polyla[polyla.Count - 1]);
                           Vector3 m_p1b = new Vector3(zwei.ClippSpline(m_Module2D)[0]);
                           // vd is the y gap between the end of this element's second-edge clip
                           // and the start of the next element's first-edge clip: ends at y 0.30
                           // and −0.05 give vd −0.35. The box sits at that end point and is mapped
                           // with this element's matrix.
                           double zD = mProps.StringboardThickness;
                           double vd = m_p1b.y - polylaende.y;
                           Solid beton = new Solid();
                           beton.Box(new Vector3(zD, vd, zD * han), mProps.mMatStringboardID, mProps.mMatStringboardID, mProps.mMatStringboardID);
                           // A negative depth inverts the box, so it is reverted.
                           if (zD * han < 0) {
                              beton.Revert();
                           }
                           beton.Translate(new Vector3(polylaende.x, polylaende.y, polylaende.z));
                           beton.Transform(mtd);
                           // The block is left out when the offset chords of the two elements
                           // cross inside the first one.
                           if (!this.ElementsIntersectInside(han, eins, zwei)) {
                              stringboard.Add(beton);
                           }
                           #endregion
                        }
                     }
                  }
               }
            }
            return stringboard;
         } catch {
            throw new BaseArgumentException(ResourceHelper.GetString(PP.L(53074)));
         }
      }

      /// <summary>
      /// Reduces each element to the straight line from its start to its end, shifts both lines
      /// sideways by 0.05·han, and intersects them. It returns true only for a LambdaA between 1e-5
      /// and 0.99999, such as 0.5. Lines that meet at the first line's end (LambdaA near 1) or do
      /// not intersect return false. A failed position lookup returns true, and an exception
      /// returns false.
      /// </summary>
      private bool ElementsIntersectInside(double han, CurveBaseEle eins, CurveBaseEle zwei) {
         try {
            const double Teta = 0.00001;
            Line2 line1 = new Line2();
            if (!eins.GetPositionXY(eins.StartX, ref line1.p1)) {
               return true;
            }
            if (!eins.GetPositionXY(eins.EndX, ref line1.p2)) {
               return true;
            }
            Line2 line2 = new Line2();
            if (!zwei.GetPositionXY(zwei.StartX, ref line2.p1)) {
               return true;
            }
            if (!zwei.GetPositionXY(zwei.EndX, ref line2.p2)) {
               return true;
            }
            line1 = line1.CreateParallel(han * 0.05);
            line2 = line2.CreateParallel(han * 0.05);
            IntersectionResult hatt = line1.Intersection(line2);
            if (hatt.IsIntersecting) {
               if (hatt.LambdaA >Teta) {
                  if (hatt.LambdaA < 0.99999) {
                     return true;
                  }
               }
            }
            return false;
         } catch {
            return false;
         }
      }

      /// <summary>
      /// Material IDs are loaded only when this is not a landing flight. A failed edge projection
      /// throws, and the catch logs it and returns null, as it does for every other failure here.
      /// </summary>
      public override SolidCollList CreateSolids() {
         try {
            if (!mIsLandingFlight) {
               mProps.GetMaterialsIDs();
            }
            SolidCollList sl = new SolidCollList();

            if (!this.ProjectingTheDisorationEdgesToTheBorder()) {
               throw new BaseArgumentException(ResourceHelper.GetString(PP.L(10504)));
            }

            sl.AddRange(this.CreateStringboard(CurveBorderLeft));
            sl.AddRange(this.CreateStringboard(CurveBorderRight));

            Poly3List pl = this.CreateTreadPolygons();

            // Each outline lies at the tread's underside and is closed and swept upward by the
            // step thickness. Its texture runs from its first point to its last point.
            Vector3 dir = new Vector3(0.0, 0.0, this.mProps.StepThickness);
            foreach (Poly3 stufe in pl) {
               Vector3 start = new Vector3(stufe.Points[0]);
               Vector3 end = new Vector3(stufe.Points[stufe.Points.Count - 1]);
               Solid solidn = new Solid();
               stufe.Closed = true;
               solidn.Sweep(stufe, dir, mProps.mMatStepsID, mProps.mMatStepsID, mProps.mMatStepsID);
               solidn.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(start, end);
               int num = sl.Add(solidn);
            }

            // These assignments write into the shared handrail properties, so they remain set
            // after this call. Staves and newels are appended only when non-empty.
            if (mProps.HandrailLeft.CreateHandrail) {
               mProps.HandrailLeft.Foodrail = false;
               mProps.HandrailLeft.WoodenHandrail = true;
               if (mProps.HandrailLeft.Handrail) {
                  sl.AddRange(BuildRail(mProps.HandrailLeft, true, mProps.HandrailLeft.HandrailHeight));
               }
               if (mProps.HandrailLeft.Foodrail) {
                  sl.AddRange(BuildRail(mProps.HandrailLeft, false, mProps.HandrailLeft.FoodrailHeight));
               }
               SolidCollList haelter = base.BuildStaves(mProps.HandrailLeft);
               if (haelter.Count > 0) {
                  sl.AddRange(haelter);
               }
               SolidCollList seile = base.BuildNewels(mProps.HandrailLeft);
               if (seile.Count > 0) {
                  sl.AddRange(seile);
               }
            }
            if (mProps.HandrailRight.CreateHandrail) {
               mProps.HandrailRight.Foodrail = false;
               mProps.HandrailRight.WoodenHandrail = true;
               if (mProps.HandrailRight.Handrail) {
                  sl.AddRange(BuildRail(mProps.HandrailRight, true, mProps.HandrailRight.HandrailHeight));
               }
               if (mProps.HandrailRight.Foodrail) {
                  sl.AddRange(BuildRail(mProps.HandrailRight, false, mProps.HandrailRight.FoodrailHeight));
               }
               SolidCollList haelter = base.BuildStaves(mProps.HandrailRight);
               if (haelter.Count > 0) {
                  sl.AddRange(haelter);
               }
               SolidCollList seile = base.BuildNewels(mProps.HandrailRight);
               if (seile.Count > 0) {
                  sl.AddRange(seile);
               }
            }
            //alle Körper vertikal an ihre richtige Position verschieben
            double num5 = mProps.LevelStart;
            // All parts were built with the flight starting at height zero. Each solid is lifted
            // by LevelStart: with LevelStart 2.80, a tread underside at 0.50 ends at 3.30.
            foreach (Solid solidn in sl) {
               solidn.Translate(0.0, 0.0, num5);
            }
            return sl;
         } catch (Exception exc) {
            Logging.Log(this, exc.ToString(), LoggingType.Error);
            return null;
         }
      }
      #endregion

   }
}
