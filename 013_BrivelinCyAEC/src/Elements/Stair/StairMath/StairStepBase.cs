/*
 * Represents one stair step by its index and owning staircase, and derives the step's plan outline
 * from a left and a right stair curve. The outline takes the points each curve yields from the
 * step's start distance to start plus going. The right points are appended in reverse, so the
 * polygon runs along the left side and back along the right. A nonzero overhang shifts the closing
 * edge, between the first and last points, parallel to itself and trims both side edges to it.
 */
using System;
using System.Collections.Generic;
using System.Collections;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CyMath.Collections;
using Brivelin.CySolid.Collections;

namespace Brivelin.CyAEC.Elements.Stair.StairMath
{
/// <summary>
/// Beschreibt eine Treppenstufe
/// </summary>
public class StairStepBase {
   /// <summary>
   /// With a null parent, BorderLeft, BorderRight and GetPoly2(overhang) throw, while ZLevel
   /// catches the failure and returns 0.
   /// </summary>
   private StaircaseBase m_parent;
   

   internal object tag=null;
   /// <summary>
   /// Index into each curve's Stairs list and the base of ZLevel.
   /// </summary>
   int m_stufenNr = -1;

   //Konstruktoren, default
   public StairStepBase(StaircaseBase parent, int item) {
      m_parent = parent;
      m_stufenNr = item;
   }

   /// <summary>
   /// erstellt eine neue Stufe
   /// </summary>
   /// <param name="parent"></param>
   /// <param name="item"></param>
   /// <returns></returns>
   public virtual StairStepBase newStep(StaircaseBase parent, int item){
      return new StairStepBase(parent, item);
   }

   #region Funktionen
   /// <summary>
   /// Ermittelt die Umrissgeometrie auf Höhe der Trittoberkante
   /// </summary>
   /// <returns></returns>
   public Poly2 GetPoly2() {
      return GetPoly2(0.0);
   }

   /// <summary>
   /// Ermittelt die Umrissgeometrie auf Höhe des Abstrichniveaus
   /// </summary>
   /// <param name="overhang"></param>
   /// <returns></returns>
   public Poly2 GetPoly2(double overhang) {
      StairCurve left = this.m_parent.CurveBorderLeft;
      StairCurve right = this.m_parent.CurveBorderRight;
      return GetPoly2(overhang, left, right);
   }

   /// <summary>
   /// Ermittelt die Umrissgeometrie auf Höhe des Abstrichniveaus
   /// </summary>
   /// <param name="overhang">Das niveau in dem die Geometrie ermittelt wird</param>
   /// <returns></returns>
   public static Poly2 GetPoly2(double overhang, double dStartPosLeft, double dEndDistanceLeft, StairCurve left, double dStartPosRight, double dEndDistanceRight, StairCurve right) {
      try {
         // Each start/end pair is put in ascending order, so the interval is walked forward
         // whichever way round it was given.
         A.StairGeometry.SortAscending(ref dStartPosLeft, ref dEndDistanceLeft);
         A.StairGeometry.SortAscending(ref dStartPosRight, ref dEndDistanceRight);
         Poly2 polyleft = new Poly2();
         Vector2 pt=null;
         Poly2 polyright;
         #region Eckpunkte auf der linken Seite ermitteln
         double kor;
         int num;
         for(int ii = 0; left.GetPointEqualInterval(ii, dStartPosLeft, dEndDistanceLeft, ref pt); ii++) {
            polyleft.Points.Add(pt);
         }
         #endregion
         polyright = new Poly2();
         for(int ii = 0; right.GetPointEqualInterval(ii, dStartPosRight, dEndDistanceRight, ref pt); ii++) {
             int ir = polyright.Points.Add(pt);
         }

         #region die rechte Seite an die linke ausrichten
         // The right points are appended from last to first, which closes the loop back toward the
         // left start.
         for(int ii = polyright.Points.Count - 1; ii >= 0; ii--) {
            int num2 = polyleft.Points.Add(polyright.Points[ii]);
         }
         #endregion

         // The shift sign follows the winding: a negated shoulder of −0.03 on an outline with
         // negative area is applied as +0.03.
         kor = overhang;
         if(polyleft.SignedArea < 0.0) {
            kor *= -1;
         }

         num = polyleft.Points.Count - 1;

         // With fewer than two points there is no outline. Identical first and last points are
         // rejected as well, since the closing edge would then have no direction.
         if(num <= 0) {
            return null;
         }

         #region wenn erster und letzter Punkt identisch
         if(polyleft.Points[0].NearEqual(polyleft.Points[num], 0.0001)) {
            return null;
         }
         #endregion

         #region Abstrich rechnen
         if(Util.Abs(overhang) > 0.0001) {
            #region Geraden des Abstrichs berechnen
            // The closing-edge line is built from copies, so overwriting the end points later does
            // not move it.
            Line2 stieg = new Line2(polyleft.Points[0].Clone() as Vector2, polyleft.Points[num].Clone() as Vector2);
            stieg.CreateParallel(kor, stieg);

            // A zero-length side edge has no line to intersect, so the step gets no outline.
            if (polyleft.Points[0].NearEqual(polyleft.Points[1], 0.0001)) {
               return null;
            }
            if (polyleft.Points[num].NearEqual(polyleft.Points[num - 1], 0.0001)) {
               return null;
            }

            Line2 untenLinks = new Line2(polyleft.Points[0], polyleft.Points[1]);

            Line2 untenRechts = new Line2(polyleft.Points[num], polyleft.Points[num - 1]);

            const double Teta = 1E-12;
            Vector2 schnitt1 = new Vector2();
            Vector2 schnitt2 = new Vector2();
            // The crossings of the shifted line with each side edge's line overwrite the existing
            // first and last point objects.
            Line2.IntersectLineResult result1 = stieg.IntersectLine(untenLinks, Teta, schnitt1);
            Line2.IntersectLineResult result2 = stieg.IntersectLine(untenRechts, Teta, schnitt2);
            polyleft.Points[0].CopyValuesFrom(schnitt1);
            polyleft.Points[num].CopyValuesFrom(schnitt2);
            #endregion
         }
         #endregion

         #region doppelte Punkte entfernen
         // Trimming can make neighbouring points coincide, so duplicates are removed.
         polyleft.RemoveDuplicates();
         #endregion
         return polyleft;
      } catch(Exception exc) {
         Logging.Log(null, exc.StackTrace, LoggingType.Error);
         return null;
      }
   }
   #endregion

   /// <summary>
   /// Uses this step's distance and going on each curve as the interval: distance 1.20 and going
   /// 0.26 give 1.20 to 1.46. An index outside Stairs is logged and yields null.
   /// </summary>
   public Poly2 GetPoly2(double overhang, StairCurve left, StairCurve right) {
      try {
         StepPoint Stiegenleft = left.Stairs[m_stufenNr];
         StepPoint Stiegenright = right.Stairs[m_stufenNr];
         double dStartPosLeft = Stiegenleft.mDistance;
         double dEndDistanceLeft = dStartPosLeft + Stiegenleft.mGoing;
         double dStartPosRight = Stiegenright.mDistance;
         double dEndDistanceRight = dStartPosRight + Stiegenright.mGoing;
         return GetPoly2(overhang, dStartPosLeft, dEndDistanceLeft, left, dStartPosRight, dEndDistanceRight, right);
      } catch (Exception exc) {
         Logging.Log(this, exc.StackTrace, LoggingType.Error);
         return null;
      }
   }

   public double ZLevel {
      get {
         try {
         // Step n has its top at StepHeight × (n + 1): with a height of 0.18, index 0 sits at 0.18
         // and index 2 at 0.54.
         return m_parent.mProps.StepHeight * (m_stufenNr + 1);
         } catch (Exception exc) {
            Logging.Log(this, exc.StackTrace, LoggingType.Error);
            return 0;
         }
      }
   }

   public StairCurve BorderLeft {
      get {
         return m_parent.CurveBorderLeft;
      }
   }

   public StairCurve BorderRight {
      get {
         return m_parent.CurveBorderRight;
      }
   }

   public StaircaseBase Parent {
      get {
         try {
         return m_parent;
         } catch (Exception exc) {
            Logging.Log(this, exc.StackTrace, LoggingType.Error);
            return null;
         }
      }
   }
}

/// <summary>
/// Alle Stufen der Treppe
/// </summary>
public class StairStepBaseCollection : System.Collections.CollectionBase {
   #region ctor
   public StairStepBaseCollection() { }
   #endregion

   #region Methoden
   internal int Add(StairStepBase pt) {
      return base.List.Add(pt);
   }

   internal void AddRange(StairStepBaseCollection collection) {
      foreach (StairStepBase item in collection) {
         int num = base.List.Add(item);
      }
   }
   #endregion

   #region Eigeschaften
   /// <summary>
   /// Eine Treppenstufe
   /// </summary>
   internal StairStepBase this[int index] {
      get {
         return ((StairStepBase)(List[index]));
      }
      set {
         List[index] = value;
      }
   }
   #endregion
}
}
