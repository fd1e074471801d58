using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Printing;
using Brivelin.CyCore.Tools;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

using Brivelin.PrilaZo;

using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
   /// <summary>
   /// Verschiebt Punkte von Elementen eines Details: der 1. Klick waehlt den Punkt, der 2. Klick legt die Zielposition fest.
   /// </summary>
   public class ExtendPsiDetailToolPoint : Brivelin.CyCore.Tools.ToolNPoints
   {
      /// <summary>
      /// Zeigt das Optionen-Control an
      /// </summary>
      private readonly bool IsVisualizingOptionControl;
      /// <summary>
      /// Die Rastergröße
      /// </summary>
      private double m_dRasterGrdHelp;
      /// <summary>
      /// Die Extend-Type
      /// </summary>
      private ePsiDetailExtendType m_psiDetailExtendType = ePsiDetailExtendType.pointFree;
      /// <summary>
      /// Das Details
      /// </summary>
      private PsiDetailElement m_psiDetailElement;

      public enum ePsiDetailExtendType
      {
         pointFree = 0,
      };
      /// <summary>
      /// Enthaelt alle Objekte die mit der Maus getroffen wurden
      /// </summary>
      private BaseObjectCollList m_hittedObjects = new BaseObjectCollList();
      /// <summary>
      /// Der Mouse ausschnitt
      /// </summary>
      private Poly3 m_hittingRect = new Poly3();
      /// <summary>
      /// Das Verschieben
      /// </summary>
      private Vector3 m_translate = new Vector3();
      /// <summary>
      /// Die erlaubten typen
      /// </summary>
      private TypeList m_allowTypesList = new TypeList();
      /// <summary>
      /// Die Maus Position
      /// </summary>
      private Vector2 m_mousePositionUsedToZoomTool = new Vector2();
      /// <summary>
      /// Die Polygone in 2D, die gefunden wurden
      /// </summary>
      private Poly2List m_psiDetailPoly2List = new Poly2List();



      public enum ePsiDetailHandleType
      {
         all = 0,
         boundaryAndUValues = 1,
     };

      /// <summary>
      /// Liefert ExtendPsiDetailToolPoint, 
      /// </summary>
      /// <param name="viewMap">Bestimt den geltungsbereich der Messung.</param>
      /// <param name="doc">Das dokument.</param>
      /// <param name="foil">Die Foile in der sich der Messpunkt befindet.</param>
      /// <param name="undoText">Der Text, erscheint gekennzeichnet im in Undo-Schaltfläche sobald Elements erstellt wird.</param>
      /// <param name="cursor">Der Cursor.</param>
      /// <param name="exclusiveMode"></param>
      /// <param name="nPoints"></param>
      /// <param name="showOptionsControl">Zeigt das indtzierung- Geomatri-Bereich</param>
      public ExtendPsiDetailToolPoint(IViewMap viewMap, Document doc, BFoil foil, string undoText, CyCore.Cursors.Cursor cursor, Tool.ExclusiveMode exclusiveMode, int nPoints,
         bool showOptionsControl, ePsiDetailHandleType typeOfTypes)
         : base(doc, foil, undoText, cursor, exclusiveMode, nPoints)
      {
         // Whatever mode the caller passes, the UI is always disabled while this tool runs.
         exclusivityMode = Tool.ExclusiveMode.DisableUI;

         // The area elements SuperElementPoly and SuperElementRect may be edited only in the "all"
         // mode. Boundary and section elements are always allowed.
         if (typeOfTypes == ePsiDetailHandleType.all)
         {
            int iindex = m_allowTypesList.Add(typeof(SuperElementPoly));
            int iindex2 = m_allowTypesList.Add(typeof(SuperElementRect));
            int iindex3 = m_allowTypesList.Add(typeof(BoundaryElement));
            int iindex4 = m_allowTypesList.Add(typeof(UValueSectionElement));
         }
         else
         {
            int iindex3 = m_allowTypesList.Add(typeof(BoundaryElement));
            int iindex4 = m_allowTypesList.Add(typeof(UValueSectionElement));
         }


         IsVisualizingOptionControl = showOptionsControl;

         startViewMap = viewMap;

         bool doFalse = false;
         ViewMan2D psiView = startViewMap.ViewMan as ViewMan2D;
         if (psiView != null)
         {
            doFalse = psiView.PrefersViewSpecific;
         }

         // A view that prefers its own foil looks up the detail from the current view's foil, not
         // from the foil passed in.
         if (doFalse)
         {
            m_psiDetailElement = PsiDetailElement.Find(currentViewMap.ViewFoil as BFoil);
         }
         else
         {
            m_psiDetailElement = PsiDetailElement.Find(foil);
         }

         // List mit den richtigen Objekten füllen
         FillStartedList();

         if (cursor == null)
            SetCursor();
      }


      /// <summary>
      /// Standard-Statuszeile für die punktsammlung.
      /// </summary>
      public override void SetStatusbarText()
      {
         if (Count < 1)
         {
            CyCore.Application.StatusbarText = String.Format(RS.F("ExtendPsiDetailsTool.CyGni_Str001"),
                   ResourceHelper.GetString(RS.F("CyGni_Str067")),
                   Util.Round(CurrentPoint.x, 2), Util.Round(CurrentPoint.y, 2), Util.Round(CurrentPoint.z, 2));
         }
         else
         {
            CyCore.Application.StatusbarText = String.Format(RS.F("ExtendPsiDetailsTool.CyGni_Str001"),
                ResourceHelper.GetString(RS.F("CyGni_Str068")),
                Util.Round(CurrentPoint.x, 2), Util.Round(CurrentPoint.y, 2), Util.Round(CurrentPoint.z, 2));
         }
      }


      /// <summary>
      /// Zieht den aktuellen Punkt auf den naechsten Punkt der Polygone des Details.
      /// </summary>
      /// <param name="viewMap"></param>
      public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
      {
         try
         {
            if (CurrentPoint != null)
            {
               try
               {
                  // Snapping errors are swallowed, so a failed lookup leaves the cursor where it
                  // is instead of breaking mouse tracking.
                  Vector2 _point = LocationHelper.GetClosetPointByMultiplePoly2List_InViewMapC(startViewMap, m_psiDetailElement, m_psiDetailPoly2List, CurrentPoint);
                  if (_point != null)
                  {
                     CurrentPoint.x = _point.x;
                     CurrentPoint.y = _point.y;
                  }
               }
               catch
               {
               }
            }
         }
         catch 
         {
         }
         base.ModifyCursorOnReplace(viewMap);
      }



      public override Brivelin.CyCore.Tools.Tool.Result OnMouseDown(object sender, MouseEventArgs e, Brivelin.CyCore.IViewMapGeo viewMap)
      {
         // The position is reset to null first, so a failed conversion never leaves the previous
         // click's position in place.
         m_mousePositionUsedToZoomTool = null;
         try
         {
            ViewMap2D psiViewMap = viewMap as ViewMap2D;
            if (psiViewMap != null)
            {
               int dX = e.X;
               int dY = e.Y;
               Point _mausPosInDc = new Point(dX, dY);
               m_mousePositionUsedToZoomTool = psiViewMap.DCtoViewManC(_mausPosInDc);
            }
         }
         catch
         {
         }

         return base.OnMouseDown(sender, e, viewMap); 
      }



      /// <summary>
      /// Setzt das Auswahlrechteck um den ersten Punkt
      /// </summary>
      protected void SetChooseRect()
      {
         if (Count > 0)
         {
            // The choose rectangle has a half-width of at most 0.005 model units. In a zoomed view
            // it shrinks to the model length of 10 pixels, so near vertices of small elements are
            // not both caught.
            double dMargin = 0.005;

            ViewMap2D pMap2D = CurrentViewMap as ViewMap2D;
            if (pMap2D != null)
            {
               Vector2 pt1 = pMap2D.DCtoViewManC(new Point(0, 0));
               Vector2 pt2 = pMap2D.DCtoViewManC(new Point(10, 0));

               dMargin = Math.Min(dMargin, pt1.GetDistanceTo(pt2));
            }

            // The rectangle is built around a copy of the first point, at the first point's z, as
            // a closed square of four corners.
            Vector3 _point = new Vector3(Points[0]);

            m_hittingRect.Points.Clear();
            m_hittingRect.Points.Add(new Vector3(_point.x - dMargin, _point.y - dMargin, _point.z));
            int idx = m_hittingRect.Points.Add(new Vector3(_point.x + dMargin, _point.y - dMargin, _point.z));
            int idx2 = m_hittingRect.Points.Add(new Vector3(_point.x + dMargin, _point.y + dMargin, _point.z));
            m_hittingRect.Points.Add(new Vector3(_point.x - dMargin, _point.y + dMargin, _point.z));
         }
      }



      /// <summary>
      /// Uebernimmt einen gesetzten Punkt.
      /// </summary>
      /// <param name="point">Is a Vector3 point</param>
      /// <returns></returns>
      protected override Tool.Result TransferPoint(Vector3 point)
      {
         // The tool works only in graphics views. In any other view each click is refused before
         // the base class stores the point.
         if (!(startViewMap.ViewMan is ViewManGraphics))
            return Tool.Result.Error;

         Tool.Result toolResult = base.TransferPoint(point);

         try
         {
            if (m_psiDetailExtendType == ePsiDetailExtendType.pointFree)
            {
               //
               // 1. Klick -> Rechteck aufziehen
               //
               if (Count == 1)
               {
                  //
                  // Auswahlrechteck aufzeichnen 
                  //
                  SetChooseRect();
                  // Result.Error is returned on purpose after the first click. It keeps the base
                  // tool from finishing, and the tool goes on collecting the second point.
                  toolResult = Tool.Result.Error;

                  //
                  // Getroffene Elemente ermitteln
                  //
                  HitElements();

                  //
                  // Anzahl der gefundenen Elemente
                  //
                  if (m_hittedObjects.Count == 0)
                  {
                     // With no element hit, the click is still counted. The second click then
                     // moves nothing, because HitElements left the selection empty.
                     toolResult = Tool.Result.Error;
                     DeActivateElements();
                     return toolResult;
                  }

                  //
                  // Wenn mehr als ein Objekt getroffen wurde, wird das nächste Objekt gesucht und verwendet.
                  //
                  if (m_hittedObjects.Count > 1)
                  {
                     //
                     // Finden der nächsten Kante, des Objektes
                     //
                     double _minimalDistance = double.MaxValue;
                     // Zu setzender an der naehsten Stelle
                     Vector3 _nextPoint = null;
                     // Das gewaehlte Objekt
                     BaseObject _newBaseNode = null;

                     Vector2 _mausInMeter = new Vector2(point);
                     double _distanceMouse = 0;
                     if (m_mousePositionUsedToZoomTool != null)
                     {
                        _distanceMouse = _mausInMeter.GetDistanceTo(m_mousePositionUsedToZoomTool);
                     }


                     int _temp=0;                     
                     BaseObjectCollList _baseObjectList1 = new BaseObjectCollList();
                     foreach (BaseObject _baseGeo in m_hittedObjects)
                     {
                        if (_baseGeo is IResizableObject)
                        {
                           IResizableObject element = _baseGeo as IResizableObject;
                           if (element.CanDoModification(ResizeModifications.Move))
                           {

                              IGeo3D geo3D = element.ResizeData;
                              if (geo3D != null)
                              {
                                 Poly3 poly3 = geo3D as Poly3;
                                 if (poly3 != null)
                                 {
                                    // The inside test uses the mouse position taken in
                                    // OnMouseDown, not the point from the base class. If
                                    // OnMouseDown could not set that position, it is null here.
                                    if (new Poly2(poly3).IsPointInside(m_mousePositionUsedToZoomTool))
                                    {
                                       // Counts how many candidate polygons contain the mouse.
                                       // Only an unambiguous hit, where exactly one polygon
                                       // contains it, is kept.
                                       _temp++;

                                       _newBaseNode = _baseGeo;

                                       // The minimum is reset for each containing polygon, so the
                                       // snapped vertex always belongs to the last polygon that
                                       // passed the test.
                                       _minimalDistance = double.MaxValue;
                                       foreach (Vector3 _vector in poly3.Points)
                                       {
                                          double _dist = point.GetDistanceTo(_vector);
                                          if (_dist < _minimalDistance)
                                          {
                                             _minimalDistance = _dist;
                                             _nextPoint = _vector;
                                          }
                                       }
                                    }
                                 }
                              }
                           }
                        }
                     }

                     // If the mouse is inside none or several of the polygons, this choice is
                     // dropped and the fallback below takes the nearest vertex over all hit
                     // elements.
                     if (_temp!=1)
                     {
                        _newBaseNode = null;
                     }

                     if (_newBaseNode == null)
                     {
                        _minimalDistance = double.MaxValue;
                        _baseObjectList1 = new BaseObjectCollList();
                        foreach (BaseObject _baseGeo in m_hittedObjects)
                        {
                           if (_baseGeo is IResizableObject)
                           {
                              IResizableObject element = _baseGeo as IResizableObject;
                              if (element.CanDoModification(ResizeModifications.Move))
                              {

                                 IGeo3D geo3D = element.ResizeData;
                                 if (geo3D != null)
                                 {
                                    Poly3 poly3 = geo3D as Poly3;
                                    if (poly3 != null)
                                    {
                                       foreach (Vector3 _vector in poly3.Points)
                                       {
                                          double _dist = point.GetDistanceTo(_vector);
                                          if (_dist < _minimalDistance)
                                          {
                                             _minimalDistance = _dist;
                                             _nextPoint = _vector;
                                             _newBaseNode = _baseGeo;
                                          }
                                       }
                                    }
                                 }
                              }
                           }
                        }
                     }                     


                     if (_newBaseNode != null)
                     {
                        // Only the chosen element stays selected. Both the click point and the
                        // first stored point are moved onto its vertex, so the later offset is
                        // measured from an exact element point and the choose rectangle still
                        // contains it.
                        m_hittedObjects.Clear();
                        // 
                        // Den Vector wird auf das Flachenelemenet gesetzt.
                        // Dadurch wird, sofern man Verschiebt, auch einer der Element-Punkt getriggert.
                        // 
                        point.x = _nextPoint.x;
                        point.y = _nextPoint.y;
                        Points[0].x = _nextPoint.x;
                        Points[0].y = _nextPoint.y;
                        m_hittedObjects.Add(_newBaseNode);
                     }

                  }


                  //
                  // Die getroffenen Elemente werden hervorgehoben.
                  //
                  ActivateElements(true);

                  //
                  // Cursor fuer das Verschieben setzen.
                  //
                  SetExtendPsiDetailsCursor();

                  //
                  // Startpunkt der Verschiebung merken
                  //
                  m_translate.CopyValuesFrom(point);
               }


               //
               // 2. Klick -> Verschiebeelemente erstellen.
               //
               if (Count == 2)
               {

                  // 
                  // Bestimme Vertex am besten passenden Vertex.
                  // 
                  Vector3 _point3D = point;
                  if (_point3D != null)
                  {
                     // The target is snapped to the nearest point of the detail's polygons before
                     // CreateActions, so the moved vertex lands on existing geometry.
                     Vector2 _point = LocationHelper.GetClosetPointByMultiplePoly2List_InViewMapC(startViewMap, m_psiDetailElement, m_psiDetailPoly2List, point);

                     if (_point != null)
                     {
                        point.x = _point.x;
                        point.y = _point.y;
                     }
                  }

                  CreateActions();
                  DeActivateElements();

                  // CreateActions has already applied the resize and reset the tool, so Error
                  // keeps the base class from running its own finish.
                  toolResult = Tool.Result.Error;
               }
            }
         }
         catch (Brivelin.PrilaZo.BaseException e)
         {
         }
         catch (Exception e)
         {
            Logging.Log(this, RS.F("strLoggingToolPoint1"), e, LoggingType.XDebug);
         }

         return toolResult;
      }


      /// <summary>
      /// Aktualisiert die Verschiebung beim Bewegen der Maus.
      /// </summary>
      /// <param name="sender"></param>
      /// <param name="e"></param>
      /// <param name="viewMap"></param>
      /// <returns></returns>
      public override Tool.Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
      {
         Tool.Result baseResult = base.OnMouseMove(sender, e, viewMap);
         if (m_psiDetailExtendType == ePsiDetailExtendType.pointFree)
         {
            // Until the first point is set, there is no offset to show.
            if (Count <= 0 || Points[0] == null)
               return baseResult;

            //
            // Verschiebung // Offset einfügen
            //
            UpdateTranslation(CurrentPoint);

            // Werte im Optionen-Control aktualisieren
            if (optionsControl != null)
            {
               ExtendPsiDetailOptionsControl _eof = optionsControl as ExtendPsiDetailOptionsControl;
               if (_eof != null)
               {
                  _eof.CurrentDX = m_translate.x;
                  _eof.CurrentDY = m_translate.y;
                  _eof.CurrentDZ = m_translate.z;
               }
            }
         }
         else
         {
            // The branch for other extend types measures the offset from the fourth point. With
            // only pointFree defined, this branch never runs.
            if (Count <= 3 || Points[3] == null)
               return baseResult;


            //
            // Verschiebung // Offset einfügen
            //
            UpdateTranslation(CurrentPoint);

            // Werte im Optionen-Control aktualisieren
            if (optionsControl != null)
            {
               ExtendPsiDetailOptionsControl _eof = optionsControl as ExtendPsiDetailOptionsControl;
               if (_eof != null)
               {
                  _eof.CurrentDX = m_translate.x;
                  _eof.CurrentDY = m_translate.y;
                  _eof.CurrentDZ = m_translate.z;
               }
            }
         }
         return baseResult;
      }


      /// <summary>
      /// Beendet das Werkzeug. Bei Erfolg wird die Verschiebung ausgefuehrt, bei Abbruch die Hervorhebung aufgehoben.
      /// </summary>
      /// <param name="aborted">Wenn true, wurde das Werkzeug abgebrochen</param>
      /// <returns>Das Ergebnis</returns>
      public override Tool.Result Finish(bool aborted)
      {
         Tool.Result result = base.Finish(aborted);

         //
         // Das Verschieben vollziehen.
         //
         if (!aborted)
         {
            // Only a finished base result fires the move. Aborting instead removes the highlight
            // but keeps the collected points.
            if (result == Tool.Result.FiredAction)
            {
               CreateActions();
            }
         }
         
         if (aborted)
         {
            // 
            // Wenn man wärend des Auswählens abbricht, wird alles deaktiviert.
            // 
            ActivateElements(false);
         }
         return result;
      }


      #region "Hilfsfunktionen"


      /// <summary>
      /// Fuellt die Polygonliste mit den Objekten des Details.
      /// </summary>
      internal void FillStartedList()
      {
         // The detail's foil is assumed to be a BGroup. A missing detail makes this throw in the
         // constructor.
         m_psiDetailPoly2List.Clear();
         LocationHelper.ToPoly2List(m_psiDetailPoly2List, ((BGroup)m_psiDetailElement.Foil).BaseObjectList);
      }


      /// <summary>
      /// Setzt den entsprechenden Cursor
      /// </summary>
      private void SetCursor()
      {
         Cursor = new CursorStandard(this, CursorStandard.CursorType.MoveObject);
      }


      /// <summary>
      /// Verschiebt die Gelände
      /// </summary>
      /// <param name="base_Object">Das zu verändernde Objekt</param>
      /// <param name="p3Ori">Das originale Modell - UopsectionElement referenz</param>
      /// <param name="p3New">Das gewünschte Modell - wird als Rückgabe verwendet</param>
      /// <returns></returns>
      internal bool DefinePoly3Safely(BaseObject base_Object, ref Poly3 p3Ori, ref Poly3 p3New)
      {
         IResizableObject resizeObject = base_Object as IResizableObject;
         if (resizeObject == null)
            return false;

         IGeo3D resizeData = resizeObject.ResizeData;
         if (resizeData == null)
            return false;

         if (!(resizeData is Poly3))
            return false;


         //
         // Solution for resizeData, be Poly3
         //
         if (base_Object is UValueSectionElement)
         {
            // Section elements are not moved vertex by vertex. The picked vertex only decides
            // which end of the line moves, and the whole arrow polygon is rebuilt from the new
            // line.
            p3Ori = new Poly3(resizeData as Poly3);

            //
            // Get reference point
            //
            Vector3 _point = null;
            int _lopPoint = 0;
            // Only the first vertex inside the choose rectangle counts. If no vertex is inside,
            // the element is left out of the resize.
            for (_lopPoint = 0; _lopPoint < p3Ori.PointCount; _lopPoint++)
            {
               Vector3 _point2 = p3Ori.Points[_lopPoint];
               if (m_hittingRect.IsPointInside(_point2, true, true))
               {
                  _point = new Vector3(p3Ori.Points[_lopPoint]);
                  break;
               }
            }

            // Punkt nicht in der Liste gefunden.
            if (_point == null)
               return false;



            //
            // Für Details - Schleifenliniensymbol
            //

            // Instanz speichern
            UValueSectionElement element = (UValueSectionElement)base_Object;
            double plumbPoint = 0;
            double distance = 0;
            // distanz ermitteln
            if (Vector3.PlumbPoint(_point, element.StartPoint, element.EndPoint, ref distance) == null)
               return false;

            // Vorzeichen umkehren
            plumbPoint = distance * -1;
           
            // Vector absatnd ermitteln
            Vector3 _vector = element.EndPoint - element.StartPoint;

            // Länge ermitteln
            double _lenth = _vector.Length;


            // Wenn das Objekt zu Kurz ausfällt brich ab.
            if (_lenth < 0.001)
               return false;

            // Normalisieren
            _vector *= (1 / (_lenth));

            // Vectorlänge mit Darstellungsgröße multpliziern

            Vector3 _vectorOk = _vector * element.UValProps.Offs;

            Vector3 newPoint1 = new Vector3(element.StartPoint);
            Vector3 newPoint2 = new Vector3(element.EndPoint);

            //
            // Lage des Punkts wird beachtet
            //

            //
            // PlumbPoint-Eigenschaft ist of Interesse
            //
            if (plumbPoint < 0.0001)
            {
               // Strecke punktweise verschieben.
               newPoint1.Translate(m_translate);

               // Strecke-Versatz in Referenz zur Offset beachten und subtrahieren
               newPoint1 -= _vectorOk;

               // Ermittelt neu den Startpunkt
               Vector3 _vec = Vector3.PlumbPoint(newPoint1, element.StartPoint, element.EndPoint, ref plumbPoint);
               if (_vec == null)
                  return false;

               // 2.Punkt ermitteln.
               Vector3 _p2 = newPoint2 - _vec;

               // 2.Punkttemlocation exakte Positionierung setzen
               newPoint2 = newPoint1 + _p2;
            }

            //
            // PlumbPoint-Eigenschaft ist nicht relevant
            //
            else
            {
               // Strecke punktweise verschieben.
               newPoint2.Translate(m_translate);

               // Strecke-Versatz in Referenz zur Offset beachten und addieren
               newPoint2 += _vectorOk;

               // Ermittelt neu den Endpunkt
               Vector3 _vec = Vector3.PlumbPoint(newPoint2, element.StartPoint, element.EndPoint, ref plumbPoint);
               if (_vec == null)
                  return false;

               // 1.Punkt ermitteln.
               Vector3 _p1 = newPoint1 - _vec;

               // 2.Punkttemlocation exakte Positionierung setzen
               newPoint1 = newPoint2 + _p1;
            }

            // A section line shorter than 0.01 is rejected, so a drag that folds the line onto
            // itself produces no resize at all.
            double value = newPoint1.GetDistanceTo(newPoint2);
            if (value < 0.01)
               return false;

            // The arrow is built at the origin for the new length and then placed by a frame
            // through the two new end points. A line of length 2 from (1,0) to (3,0) gets an arrow
            // two units long, shifted to start at (1,0).
            Matrix4 m = new Matrix4(Matrix34.FromTwoPoints(newPoint1, newPoint2));
            Poly2 _arrowArt = element.UValProps.GetArrowPolyLocationZero(value);
            _arrowArt.Transform(m);

            // Das neue Polygon
            p3New = new Poly3(_arrowArt);
            // The new arrow polygon carries the moved line ends in the Tag of its first two
            // points, and the original copy carries the old StartPoint and EndPoint the same way,
            // so a resize handler can recover the section line apart from the arrow outline.
            p3New.Points[0].Tag = newPoint1;
            p3New.Points[1].Tag = newPoint2;
            // The original points are tagged with copies, so later changes to the element's
            // StartPoint or EndPoint do not alter what the undo step holds.
            p3Ori.Points[0].Tag = new Vector3(element.StartPoint);
            p3Ori.Points[1].Tag = new Vector3(element.EndPoint);
         }
         else
         {
            //
            // Alle Punkte innerhalb des Auswahlrechtecks werden verschoben.
            //
            p3Ori = new Poly3(resizeData as Poly3);
            // For area and boundary elements, every vertex inside the choose rectangle moves by
            // the same offset, and all other vertices stay put. If two vertices fall inside the
            // small rectangle, both move together.
            p3New = new Poly3(p3Ori);

            int index = 0;
            while (index < p3Ori.PointCount)
            {
               Vector3 _point = p3Ori.Points[index];
               if (m_hittingRect.IsPointInside(_point, true, true))
               {
                  p3New.Points[index].Translate(m_translate);
               }
               index++;
            }
         }

         return true;
      }


      /// <summary>
      /// Erstellt die Verschiebeaktion
      /// </summary>
      private void CreateActions()
      {
         // While another undo entry is still open, no resize is created. The tool only clears its
         // selection and points and starts over, so two edits never nest.
         if (document.DocUndoManager.CurrentEntry != null)
         {
            ActivateElements(false);
            m_hittedObjects.Clear();
            Points.Clear();
            Count = 0;
            SetCursor();

            return;
         }

         // Views are switched off during the resize and switched on again in the finally block.
         // They are re-enabled only if this call was the one that switched them off, so an outer
         // disable stays in place.
         bool _bEnabled = document.DisableAllViewMans(ViewManEnableToggleFlags.Computing);
         try
         {
            BaseObjectCollList objOri = new BaseObjectCollList();
            List<BaseObjectEventDataResized> objNew = new List<BaseObjectEventDataResized>();


            foreach (BaseObject _base_object in m_hittedObjects)
            {
               Poly3 pOri = null;
               Poly3 pNew = null;
               // Elements whose geometry cannot be rebuilt are skipped. The two lists stay the
               // same length and pair up by index.
               if (DefinePoly3Safely(_base_object, ref pOri, ref pNew) == false)
                  continue;

               objOri.Add(_base_object);
               objNew.Add(new BaseObjectEventDataResized(pOri, pNew));
            }

            // Every element goes into one ResizeObjects call, so the whole move is a single undo
            // step.
            document.ResizeObjects(objOri, objNew, true);

            // Snap polygons follow the moved geometry.
            FillStartedList();

         }
         finally
         {
            // The finally block resets the tool even when the resize throws. The highlight is
            // removed, the points are cleared and Count is set back to 0, so the next click starts
            // a fresh selection.
            ActivateElements(false);
            m_hittedObjects.Clear();
            Points.Clear();
            Count = 0;
            SetCursor();
            //
            // Vor dieser Operation wurden alle anderen Ansichten auf ebenfalls auf off gestzt, werden diese Views wieder aktiv geschaltet.
            //
            if (_bEnabled)
            {
               document.EnableAllViewMans(true);
            }
         }

      }


      /// <summary>
      /// Sammelt die erlaubten Objekte, von denen ein Punkt im Auswahlrechteck liegt.
      /// </summary>
      private void HitElements()
      {
         // 
         // Es wird verlangt, dass das rechteck aufgezogen wird.
         // 
         if (m_hittingRect == null || m_hittingRect.PointCount <= 2)
            return;
         // 
         // Liste der getroffenen Objekte leeren
         // 
         m_hittedObjects.Clear();

         // 
         // Foile durchsuchen.
         foreach (BaseObject _base_objectGeo in ((BGroup)startViewMap.ViewFoil).BaseObjectList)
         {
            // Exact types are compared, so subclasses of the allowed types are not hit.
            if (m_allowTypesList.Contains(_base_objectGeo.GetType()))
            {
               IResizableObject element = _base_objectGeo as IResizableObject;
               if (element != null && element.CanDoModification(ResizeModifications.Move))
               {

                  IGeo3D geo3D = element.ResizeData;
                  if (geo3D != null)
                  {
                     Poly3 poly3 = geo3D as Poly3;
                     if (poly3 != null)
                     {
                        foreach (Vector3 _vector in poly3.Points)
                        {
                           if (m_hittingRect.IsPointInside(_vector, true, true))
                           {
                              // An element is added once at most, even if several of its vertices
                              // lie in the rectangle.
                              m_hittedObjects.Add(_base_objectGeo);
                              break;
                           }
                        }
                     }
                  }
               }
            }
         }
      }


      /// <summary>
      /// Triggert die ausgewählten Objekte, indem es selektiert wird, so dass man die Auswahl, die man getroffen hat, sieht
      /// </summary>
      private void ActivateElements(bool doSetCursor)
      {
         bool _bEnabled = document.DisableAllViewMans(ViewManEnableToggleFlags.Computing);
         try
         {
            //
            // ActivateBaseElements  -> aktivieren     deaktivieren
            // 
            foreach (BaseObject _object in m_hittedObjects)
            {
               BConstructionalElement _element = _object as BConstructionalElement;
               if (_element != null)
               {
                  // The element is taken out of the view and put back, so the new transparency is
                  // drawn. The flag is true to highlight and false to restore.
                  document.ViewManRemove(_object, false); 
                  _element.TransparentVisualization = doSetCursor;
                  document.ViewManInsert(_object, false);
               }
            }
         }
         finally
         {
            if (_bEnabled)
            {
               document.EnableAllViewMans(true);
            }
         }
      }


      private void DeActivateElements()
      {
      }


      /// <summary>
      /// Setzt den Verschiebe-Cursor, sofern Objekte getroffen wurden, sonst den Standard-Cursor.
      /// </summary>
      private void SetExtendPsiDetailsCursor()
      {
         if (m_psiDetailExtendType == ePsiDetailExtendType.pointFree)
         {
            if (Points.Count <= 0 || m_hittedObjects == null || m_hittedObjects.Count <= 0)
            {
               SetCursor();
               return;
            }

            // The old cursor is cleared before the new one is drawn, so no copy of it is left in
            // the views.
            UpdateAllViews(ViewUpdateReason.RemoveCursor);
            ExtendPsiDetailCursor extendCursor = new ExtendPsiDetailCursor(this, Points[0], m_dRasterGrdHelp);
            cursor = extendCursor;
            UpdateAllViews(ViewUpdateReason.DrawCursor);
         }
      }


      /// <summary>
      /// Berechnet die Verschiebung vom Startpunkt zum aktuellen Punkt.
      /// </summary>
      /// <param name="curPoint">Der aktuelle Punkt</param>
      public void UpdateTranslation(Vector3 curPoint)
      {
         if (m_psiDetailExtendType == ePsiDetailExtendType.pointFree)
         {
            if (m_hittingRect == null || (Points.Count <= 0 || Points[0] == null))
               return;


            // Distanz zwischen Punkt 1 und dem aktuellen Punkt
            Vector3 _v3 = (curPoint - Points[0] + ToggleOffset);

            m_translate.CopyValuesFrom(_v3);

            // Z aufheben
            m_translate.z = 0;
         }
         else
         {
            if (m_hittingRect == null || (Points.Count <= 2 || Points[3] == null))
               return;


            // Distanz zwischen Punkt 4 und dem aktuellen Punkt
            Vector3 _v3 = (curPoint - Points[3] + ToggleOffset);

            m_translate.CopyValuesFrom(_v3);

            // Z aufheben
            m_translate.z = 0;
         }
      }

      #endregion


      /// <summary>
      /// Die Extend-Type
      /// </summary>
      public ePsiDetailExtendType ExtendType
      {
         get { return m_psiDetailExtendType; }
      }

      /// <summary>
      /// Die getroffenen Objekte
      /// </summary>
      public BaseObjectCollList HittedObjects
      {
         get { return m_hittedObjects; }
      }

      /// <summary>
      /// Das Auswahlrechteck
      /// </summary>
      public Poly3 ChooseRect
      {
         get { return m_hittingRect; }
      }

      /// <summary>
      /// Die Verschiebung
      /// </summary>
      public Vector3 Translation
      {
         get { return m_translate; }
      }
   }
}
