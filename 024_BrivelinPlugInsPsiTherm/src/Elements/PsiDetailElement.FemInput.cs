/*
 * Turns the objects drawn on this detail's foil into input for a 2D finite-element mesh.
 * PrepareFemInput first breaks exact BSymbol objects into their parts and removes doubled
 * elements. It then sorts the zone outlines by drawing priority and clips them so that higher or
 * equal priority zones take any overlap. From the trimmed pieces it builds the outer contour, the
 * mesh zones and the boundary lines with their surface resistances, including heat-source edges
 * for the f-value. It also calculates the U-value sections and reverses each boundary polyline
 * whose first snapped segment runs against its matching line, using OutputHeatFlow and
 * SetDuplicationElementDirection.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Collections;
using Brivelin.DalraVel;
using Brivelin.CyAEC.Elements;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.Properties;
using Brivelin.PlugIns.PsiTherm.V2D;
using Brivelin.PlugIns.PsiTherm.Mesh;
using A;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
    public partial class PsiDetailElement : AECElement, ICloneable, ISerializable, IPsiThermElement, IPsiDetailElement
    {

        #region Berechnungsausgabe

        /// <summary>
        /// Returns true when the mesh input was built. It returns false when there are no zones,
        /// when some zone is completely covered by others, or when an exception was logged. A null
        /// femInput is replaced by a new local Mesh2D, and the caller's reference is not updated.
        /// </summary>
        internal bool PrepareFemInput(Mesh2D femInput, IView view)
        {
            bool hasDoublePolys = false;

            try
            {
                if (femInput == null)
                {
                    femInput = new Mesh2D(this);
                }

                // Progress message for the user before the boundary and construction data are
                // gathered.
                femInput.SendMeshInfo("psi_lab_PartBoundConstructions", null);

                BaseObjectCollList toVisualisate = new BaseObjectCollList();
                // Symbols are first collected and only separated afterwards, so the foil list is
                // not walked while SeparateToBaseObjects runs. The exact type test leaves out
                // subclasses of BSymbol.
                foreach (BaseObject obj in this.Foil.BaseObjectList)
                {
                    if (obj.GetType() == typeof(BSymbol))
                    {
                        BSymbol symbol = obj as BSymbol;
                        if (symbol != null)
                        {
                            int index = toVisualisate.Add(symbol);
                        }
                    }
                }
                if (toVisualisate.Count > 0)
                {
                    foreach (BSymbol symbol in toVisualisate)
                    {
                        // Before a symbol is separated, each of its super-element polygons loses
                        // its module flag and its fixed elements.
                        foreach (object v2DObj in symbol.V2DObjects)
                        {
                            V2DSuperElementPoly v2dSuperEl = v2DObj as V2DSuperElementPoly;
                            if (v2dSuperEl != null)
                            {
                                v2dSuperEl.SuperProps.IsModule = false;
                                v2dSuperEl.SuperProps.FixElements = null;
                            }
                        }
                        symbol.SeparateToBaseObjects(view.ViewMap, view.ViewMap.ViewMan as ViewMan2D, false);
                    }
                }

                BaseObjectCollList elements = this.Foil.BaseObjectList;

                #region Ueberlappende Elemente loeschen
                this.DeleteDoubledElements(elements);
                #endregion

                BaseObjectCollList superElements = new BaseObjectCollList();
                BaseObjectCollList boundElements = new BaseObjectCollList();
                PsiDetailElement.SplitObjects(elements, superElements, boundElements);
                // The module symbols returned here keep their own clippedBounds lists, which are
                // cut to the border further down. The same boundary elements also sit in
                // boundElements.
                List<PsiModuleSymbol> psiModuleSymbols = PsiDetailElement.ConvertModuleSymbols(elements, superElements, boundElements, view);

                // Without at least one zone nothing can be meshed, so the user is told and the
                // method stops before anything on the mesh is changed.
                if (superElements.Count < 1)
                {
                    MessageBox.Show(ResourceHelper.GetString("psi_msg_noPolysInDetailElement"));
                    return false;
                }

                // Gets one polygon per zone, whose Tag points back to the owning element. Later
                // steps find the owner of every piece through that Tag.
                Poly2ExList clipContures = new Poly2ExList(); /*die neu erstellten Polygone => diese werden am Stueck abgespeichert*/
                IIBaseObjectEnumerator eSupEl = superElements.GetEnumerator();
                while (eSupEl.MoveNext())
                {
                    BaseObject supElement = eSupEl.Current as BaseObject;
                    Poly2Ex supEl = null;

                    #region Superelement des Typs SuperElementPoly
                    // The IsDoublePoly flag and the old BoundPolys are reset here and rebuilt
                    // below. Holes get priority 8 and other polygons keep their own
                    // DrawingPriority, so holes rank by that fixed value in the clipping that
                    // follows.
                    if ((supElement as SuperElementPoly) != null)
                    {
                        (supElement as SuperElementPoly).IsDoublePoly = false;
                        (supElement as SuperElementPoly).BoundPolys.Clear();

                        /*Loecher unterdruecken und das Drawing Priority der Loecher herabsetzen => somit koennen die groesseren Blaetter davorgesetzt werden*/
                        if ((supElement as SuperElementPoly).SuperProps.IsHole)
                        {
                            (supElement as SuperElementPoly).SuperProps.DrawingPriority = 8;
                        }
                        else
                        {
                            (supElement as SuperElementPoly).SuperProps.DrawingPriority = (supElement as SuperElementPoly).DrawingPriority;
                        }

                        supEl = new Poly2Ex(new Poly2((supElement as SuperElementPoly).Polygon));
                        supEl.Tag = (supElement as SuperElementPoly);

                        int supElIndex = clipContures.Add(supEl);
                    }
                    #endregion

                    #region SuperElement des Typs SuperElementRect
                    // Same preparation as for SuperElementPoly, but the outline comes from
                    // GetPoly2D.
                    SuperElementRect rectSuperEl = supElement as SuperElementRect;
                    if (rectSuperEl != null)
                    {
                        rectSuperEl.IsDoublePoly = false;
                        rectSuperEl.BoundPolys.Clear();

                        /*Loecher unterdruecken und das Drawing Priority der Loecher herabsetzen => somit koennen die groesseren Blaetter davorgesetzt werden*/
                        if (rectSuperEl.SuperProps.IsHole)
                        {
                            rectSuperEl.SuperProps.DrawingPriority = 8;
                        }
                        else
                        {
                            rectSuperEl.SuperProps.DrawingPriority = rectSuperEl.DrawingPriority;
                        }

                        supEl = new Poly2Ex(rectSuperEl.GetPoly2D());
                        supEl.Tag = rectSuperEl;

                        int supElIndex = clipContures.Add(supEl);
                    }
                    #endregion

                    #region Superelement des Typs PsiModuleElement
                    // A module is always given priority 9 and is represented only by the first
                    // contour of its first BoundContur entry. If reading it throws, the empty
                    // catch skips the module, so it adds no polygon.
                    PsiModuleElement moduleEl = supElement as PsiModuleElement;
                    if (moduleEl != null)
                    {
                        try
                        {
                            moduleEl.IsDoublePoly = false;
                            moduleEl.SuperProps.DrawingPriority = 9;

                            supEl = new Poly2Ex(moduleEl.BoundContur[0].Contours[0]);
                            supEl.Tag = moduleEl;
                            int supElIndex = clipContures.Add(supEl);

                            moduleEl.BoundPolys.Clear();
                        }
                        catch
                        { }
                    }
                    #endregion Superelement des Typs PsiModuleElement

                    #region Ueberschreiben der Ergebnisse bei Heizquellen
                    HeatSourceElement heatSource = supElement as HeatSourceElement;
                    if (heatSource != null)
                    {
                        // -1 marks the heat source as not yet numbered. It is renumbered from 1
                        // once the clipped pieces are assigned.
                        heatSource.HeatSourceProps.UsedNumber = -1;
                    }
                    #endregion
                }

                // Shell sort of clipContures by ascending drawing priority, with gaps n/2, n/4
                // down to 1. With n = 5 the gaps are 2 then 1. Afterwards the lowest priorities
                // come first, which the clipping loop below relies on.
                int n = clipContures.Count;
                /*Zunächst den größeren Abstand einstellen*/
                for (int intv = n / 2; intv > 0; intv /= 2)
                {
                    for (int i = intv; i < n; i++)
                    {
                        int j = i - intv;
                        // A strict greater-than comparison means elements with equal priority are
                        // only swapped when a larger value lies between them.
                        while ((j >= 0) && ((GetDrawingPriority(clipContures[j]) > GetDrawingPriority(clipContures[j + intv]))))
                        {
                            int z = j + intv;
                            Poly2Ex vektort = clipContures[j];
                            clipContures[j] = clipContures[z];
                            clipContures[z] = vektort;
                            j -= intv;
                        }
                    }
                }

                // Takes the second and later pieces when a difference splits a zone into several
                // parts. They are added to clipContures only after the clipping loop has finished.
                Poly2ExList restPolys = new Poly2ExList();

                // Each polygon is cut against every other polygon of equal or higher priority that
                // intersects it. Polygons are trimmed in place in sorted order, so a later polygon
                // is tested against already trimmed earlier ones. For equal priorities, the first
                // one loses the shared area and the second then finds no overlap and keeps it.
                foreach (Poly2Ex poly in clipContures)
                {
                    List<Poly2Ex> clippedList = new List<Poly2Ex>();

                    foreach (Poly2Ex clipPoly in clipContures)
                    {
                        if (!poly.Equals(clipPoly))
                        {
                            if (GetDrawingPriority(clipPoly) >= GetDrawingPriority(poly))
                            {
                                List<Poly2Ex> clippedPolys = Poly2Ex.ClipPoly2Ex(Poly2Clipper.OperationType.Intersection, poly, clipPoly);
                                if (clippedPolys != null && clippedPolys.Count > 0)
                                {
                                    // The whole overlapping polygon is cloned, not just the
                                    // intersection. Subtracting the union of these clones gives
                                    // the same result.
                                    clippedList.Add(clipPoly.Clone() as Poly2Ex);
                                }
                            }
                        }
                    }

                    List<Poly2Ex> unionList = Poly2Ex.Union(clippedList);
                    Poly2Ex unionPoly = new Poly2Ex();
                    foreach (Poly2Ex part in unionList)
                    {
                        // Only the first contour of each union part is added, so holes inside the
                        // union parts are not subtracted.
                        unionPoly.AddPoly(part.Contours[0]);
                    }

                    // The first remaining piece replaces the polygon's contours. The Tag is set on
                    // that piece before its values are copied in, so the owner stays the same.
                    // Extra pieces go to restPolys with the same Tag.
                    List<Poly2Ex> restPoly = Poly2Ex.ClipPoly2Ex(Poly2Clipper.OperationType.Difference, poly, unionPoly);
                    if (restPoly != null && restPoly.Count > 0)
                    {
                        poly.Contours.Clear();

                        restPoly[0].Tag = poly.Tag;
                        poly.CopyValuesFrom(restPoly[0]);

                        for (int restIndex = 1; restIndex < restPoly.Count; restIndex++)
                        {
                            Poly2Ex pk = restPoly[restIndex];
                            pk.Tag = poly.Tag;
                            int mu = restPolys.Add(pk);
                        }
                    }
                    else if (unionPoly.Contours.Count > 0)
                    {
                        double areaOfPoly = Math.Abs(poly.Area);
                        List<Poly2Ex> clippedPolys = Poly2Ex.ClipPoly2Ex(Poly2Clipper.OperationType.Intersection, poly, unionPoly);
                        if (clippedPolys != null)
                        {
                            if (clippedPolys.Count > 0)
                            {
                                double areaOfClippedPolys = Math.Abs(clippedPolys[0].Area);
                                int clippedPolysCount = 1;
                                while (clippedPolysCount < clippedPolys.Count)
                                {
                                    areaOfClippedPolys += Math.Abs(clippedPolys[clippedPolysCount].Area);
                                    clippedPolysCount++;
                                }

                                if (Math.Abs(areaOfClippedPolys - areaOfPoly) < 0.00001)
                                {
                                    hasDoublePolys = true;

                                    ISuperElement currentSupEl = poly.Tag as ISuperElement;
                                    if (currentSupEl != null)
                                    {
                                        currentSupEl.IsDoublePoly = true;
                                    }
                                }
                            }
                        }
                    }
                }

                // Appending here, after the loop, keeps clipContures from growing while it is
                // being walked.
                foreach (Poly2Ex restPoly in restPolys)
                {
                    int oi = clipContures.Add(restPoly);
                }

                // Every piece, including split-off ones, is stored in its owner's BoundPolys. A
                // heat source gets the running number of each of its pieces, so with several
                // pieces the last number assigned wins.
                int proc = 1;
                foreach (Poly2Ex poly in clipContures)
                {
                    if (poly.Tag is SuperElementRect)
                    {
                        int ki = (poly.Tag as SuperElementRect).BoundPolys.Add(poly);
                    }
                    else if (poly.Tag is SuperElementPoly)
                    {
                        int bi = (poly.Tag as SuperElementPoly).BoundPolys.Add(poly);
                    }
                    else if (poly.Tag is PsiModuleElement)
                    {
                        int li = (poly.Tag as PsiModuleElement).BoundPolys.Add(poly);
                    }

                    // Not part of the else-if chain, because a heat source can also be one of the
                    // tagged zone types above.
                    if (poly.Tag is HeatSourceElement)
                    {
                        (poly.Tag as HeatSourceElement).HeatSourceProps.UsedNumber = proc++;
                    }
                }

                // Non-hole pieces are merged into boundContur, the outer contour of the detail.
                // Pieces whose Tag is none of the three zone types, and hole pieces, are left out.
                Poly2ExList polysForClipping = new Poly2ExList();

                foreach (Poly2Ex poly in clipContures)
                {
                    SuperElementBaseProperties supProps = null;
                    if (poly.Tag is SuperElementRect)
                    {
                        supProps = (poly.Tag as SuperElementRect).SuperProps;
                    }
                    else if (poly.Tag is SuperElementPoly)
                    {
                        supProps = (poly.Tag as SuperElementPoly).SuperProps;
                    }
                    else if (poly.Tag is PsiModuleElement)
                    {
                        supProps = (poly.Tag as PsiModuleElement).SuperProps;
                    }

                    if (supProps != null)
                    {
                        if (!supProps.IsHole)
                        {
                            int pushIndex = polysForClipping.Add(poly);
                        }
                    }
                }

                this.boundContur = Poly2Ex.Union(polysForClipping);

                #region Initialisierung der HdrRay - Objekte fuer die Elementanismeldungen
                if (femInput != null)
                {
                    // The zone list is rebuilt from scratch each run, so earlier zones do not pile
                    // up.
                    femInput.Modules.Clear();

                    foreach (BaseObject supElement in superElements)
                    {
                        #region Fuer die SuperElements des Typs SuperElementPoly
                        SuperElementPoly supPolyElement = supElement as SuperElementPoly;
                        if (supPolyElement != null)
                        {
                            MeshZone femSuperEl = new MeshZone(supPolyElement.SuperProps, supPolyElement.BoundPolys, supPolyElement, this.mesh2D);
                            femInput.Modules.Add(femSuperEl);
                        }
                        #endregion

                        #region Fuer die SuperElements des Typs SuperElementRect
                        SuperElementRect supRectElement = supElement as SuperElementRect;
                        if (supRectElement != null)
                        {
                            MeshZone femSuperEl = new MeshZone(supRectElement.SuperProps, supRectElement.BoundPolys, supRectElement, this.mesh2D);
                            femInput.Modules.Add(femSuperEl);
                        }
                        #endregion

                        #region Fuer die SuperElements des Typs PsiModuleElement
                        PsiModuleElement psiModuleElement = supElement as PsiModuleElement;
                        if (psiModuleElement != null)
                        {
                            // Each sub-polygon of a module gets copies of the module's whole
                            // BoundContur as its bound polygons, not the trimmed piece, plus its
                            // own untrimmed outline as a separate polygon.
                            foreach (SuperElementPoly subPoly in psiModuleElement.SuperElements)
                            {
                                subPoly.BoundPolys.Clear();
                                foreach (Poly2Ex polyPart in psiModuleElement.BoundContur)
                                {
                                    int subPolyIndex = subPoly.BoundPolys.Add(polyPart.Clone() as Poly2Ex);
                                }
                                Poly2Ex originalPoly = new Poly2Ex(new Poly2(subPoly.Polygon));
                                MeshZone moduleEl = new MeshZone(subPoly.SuperProps, subPoly.BoundPolys, originalPoly, subPoly, this.mesh2D);
                                femInput.Modules.Add(moduleEl);
                            }
                        }
                        #endregion
                    }

                    // In module mode every zone just created is flagged as a module.
                    if (this.PsiProps.Modus == ePsiThermModus.psiTherm_Module)
                    {
                        foreach (MeshZone superEl in femInput.Modules)
                        {
                            superEl.SuperProps.IsModule = true;
                        }
                    }
                }
                #endregion

                // Also serves as the shift distance for boundary points and, times 1.5, as the
                // shortest boundary segment kept: 0.00075.
                double sens175 = 0.0005; /*der Mindestabstand zweier Punkte*/
                if (psiModuleSymbols.Count > 0)
                {
                    foreach (PsiModuleSymbol moduleSymb in psiModuleSymbols)
                    {
                        List<BoundaryElement> toDeleteBoundElements = new List<BoundaryElement>();
                        BaseObjectCollList newBoundElements = new BaseObjectCollList();

                        // Each clipped boundary of a module symbol is cut to the border. No
                        // resulting lines removes it, one line turns it into a two-point segment,
                        // and several lines keep the first in place and add clones for the rest. A
                        // null result leaves the boundary unchanged.
                        foreach (BoundaryElement clippedBoundElement in moduleSymb.clippedBounds)
                        {
                            List<Line2> lines = this.ClipPolygonToBorder(clippedBoundElement.Polygon, sens175);
                            if (lines != null)
                            {
                                if (lines.Count == 0)
                                {
                                    toDeleteBoundElements.Add(clippedBoundElement);
                                }
                                else if (lines.Count == 1)
                                {
                                    clippedBoundElement.Polygon.Points.Clear();
                                    int firstIndex = clippedBoundElement.Polygon.Points.Add(new Vector3(lines[0].p1));
                                    int secondIndex = clippedBoundElement.Polygon.Points.Add(new Vector3(lines[0].p2));
                                }
                                else if (lines.Count > 1)
                                {
                                    clippedBoundElement.Polygon.Points.Clear();
                                    int firstIndex = clippedBoundElement.Polygon.Points.Add(new Vector3(lines[0].p1));
                                    int secondIndex = clippedBoundElement.Polygon.Points.Add(new Vector3(lines[0].p2));

                                    int lineCount = 1;
                                    while (lineCount < lines.Count)
                                    {
                                        BoundaryElement boundPart = clippedBoundElement.Clone() as BoundaryElement;
                                        boundPart.Polygon.Points.Clear();
                                        int firstInd = boundPart.Polygon.Points.Add(new Vector3(lines[lineCount].p1));
                                        int secondInd = boundPart.Polygon.Points.Add(new Vector3(lines[lineCount].p2));

                                        int newBoundIndex = newBoundElements.Add(boundPart);
                                        lineCount++;
                                    }
                                }

                            }
                        }
                        // New parts are added to both the symbol's list and boundElements only
                        // after the loop over clippedBounds has finished.
                        if (newBoundElements.Count > 0)
                        {
                            IIBaseObjectEnumerator iBoundElement = newBoundElements.GetEnumerator();
                            while (iBoundElement.MoveNext())
                            {
                                IBaseObject boElement = iBoundElement.Current;
                                moduleSymb.clippedBounds.Add(boElement as BoundaryElement);
                            }
                            boundElements.AddRange(newBoundElements);
                        }
                        // Removals are collected first and applied after the loop, so
                        // clippedBounds is not changed while it is being walked.
                        if (toDeleteBoundElements.Count > 0)
                        {
                            foreach (BoundaryElement toDeleteBound in toDeleteBoundElements)
                            {
                                bool deleteResult = moduleSymb.clippedBounds.Remove(toDeleteBound);
                                boundElements.Remove(toDeleteBound);
                            }
                        }
                    }
                }

                #region Initialisierung der FemBoundaryObjekte fuer die HDRAY-Uebergabe
                if (femInput != null)
                {
                    femInput.Boundaries.Clear();
                    femInput.SubBoundaries.Clear();

                    foreach (BaseObject boundaryObj in boundElements)
                    {
                        BoundaryElement boundEl = boundaryObj as BoundaryElement;
                        if (boundEl != null)
                        {
                            // Adiabatic boundaries keep these defaults: type 2, zero resistance
                            // and zero temperature. Otherwise the psi values and the f-value
                            // values are filled through the ref parameters.
                            int i_RS = 2;
                            int i_T = 2;
                            double R_S = 0.0;
                            double R_S_Akt = 0.0;
                            double T_A = 0.0;
                            double T_A_Akt = 0.0;

                            Boundary4108Entry dataSet = boundEl.BoundProps.Data;
                            boundEl.InitHeatFlows();

                            if (dataSet.type != BoundaryType.adiabat)
                            {
                                this.CalculateSurfaceResistance(this.PsiProps.CalcType, dataSet.psiRs, dataSet.psiTemp, ref i_RS, ref R_S, ref T_A);
                                this.CalculateSurfaceResistance(this.PsiProps.CalcType, dataSet.fRs, dataSet.fTemp, ref i_T, ref R_S_Akt, ref T_A_Akt);
                            }

                            // The boundary is treated as an open polyline, with segments from
                            // point i-1 to point i and no closing segment. A segment of length
                            // 0.0006 is skipped, since it is not longer than 0.00075.
                            for (int i = 1; i < boundEl.Polygon.Points.Count; i++)
                            {
                                int preIndex = i - 1;
                                Vector2 boundP1 = new Vector2(boundEl.Polygon.Points[preIndex]);
                                Vector2 boundP2 = new Vector2(boundEl.Polygon.Points[i]);
                                if (boundP1.GetDistanceTo(boundP2) > 1.5 * sens175)
                                {
                                    // A point is moved only when CalculateShiftedPoint returns a
                                    // point. Segments whose ends coincide after shifting, within
                                    // 0.00001, are dropped.
                                    Vector2 pr1 = this.CalculateShiftedPoint(boundP1, sens175);
                                    if (pr1 != (Vector2)null)
                                    {
                                        boundP1.CopyValuesFrom(pr1);
                                    }

                                    Vector2 pr2 = this.CalculateShiftedPoint(boundP2, sens175);
                                    if (pr2 != (Vector2)null)
                                    {
                                        boundP2.CopyValuesFrom(pr2);
                                    }

                                    if (boundP1.GetDistanceTo(boundP2) < 0.00001)
                                    {
                                        continue;
                                    }

                                    // Boundaries and SubBoundaries always get one line each for
                                    // the same segment, so entry k of one list belongs to entry k
                                    // of the other.
                                    femInput.Boundaries.Add(new BoundaryLine(new Line2(boundP1, boundP2), i_RS, R_S, T_A, boundEl));
                                    /*die effektiven Waerme- und Bezugstemperaturen*/
                                    femInput.SubBoundaries.Add(new BoundaryLine(new Line2(boundP1, boundP2), i_T, R_S_Akt, T_A_Akt, boundEl));

                                }
                            }
                        }
                    }

                    #region Wiederherstellung der Daten beim F-Wert
                    // For the f-value each heat-source outline is also turned into boundary lines.
                    // Boundaries get type 3 with resistance 1000 and the source temperature.
                    // SubBoundaries get type 1 with the temperature as first value and 0 as
                    // second.
                    if (this.PsiProps.CalcType == ePsiThermTypeOfCalculation.fValue)
                    {
                        List<HeatSourceElement> elementsWithHeatSource = new List<HeatSourceElement>();
                        foreach (BaseObject element in superElements)
                        {
                            if (element is HeatSourceElement)
                            {
                                elementsWithHeatSource.Add(element as HeatSourceElement);
                            }
                        }

                        foreach (HeatSourceElement heatSourceElement in elementsWithHeatSource)
                        {
                            int i_RSInt = 3;
                            int i_RSExt = 1;
                            double R_SInt = 1000;
                            double R_SIntAkt = heatSourceElement.HeatSourceProps.Temperature;
                            double R_SExtAkt = heatSourceElement.HeatSourceProps.Temperature;
                            double T_AAkt = 0.0;

                            int polyPtsCount = heatSourceElement.Polygon.Points.Count;
                            for (int j = 0; j < polyPtsCount; j++)
                            {
                                // The modulo closes the outline, so four points give four edges,
                                // the last running from point 3 back to point 0.
                                int k = (j + 1) % polyPtsCount;
                                Vector2 p1 = new Vector2(heatSourceElement.Polygon.Points[j]);
                                Vector2 p2 = new Vector2(heatSourceElement.Polygon.Points[k]);

                                if (p1.GetDistanceTo(p2) > 1.5 * sens175)
                                {
                                    Vector2 pr1 = this.CalculateShiftedPoint(p1, sens175);
                                    if (pr1 != (Vector2)null)
                                    {
                                        p1.CopyValuesFrom(pr1);
                                    }

                                    Vector2 pr2 = this.CalculateShiftedPoint(p2, sens175);
                                    if (pr2 != (Vector2)null)
                                    {
                                        p2.CopyValuesFrom(pr2);
                                    }

                                    if (p1.GetDistanceTo(p2) < 0.00001)
                                    {
                                        continue;
                                    }

                                    femInput.Boundaries.Add(new BoundaryLine(new Line2(p1, p2), i_RSInt, R_SInt, R_SIntAkt, heatSourceElement));
                                    /*die effektiven Waerme- und Bezugstemperaturen*/
                                    femInput.SubBoundaries.Add(new BoundaryLine(new Line2(p1, p2), i_RSExt, R_SExtAkt, T_AAkt, heatSourceElement));
                                }
                            }
                        }
                    }
                    #endregion Wiederherstellung der Daten beim F-Wert
                }
                #endregion Initialisierung der FemBoundaryObjekte fuer die HDRAY-Uebergabe

                // U-value sections are numbered from 1 in list order before each one is
                // calculated; the result of Calc is not used.
                femInput.SendMeshInfo("psi_lab_CalculateU", null);
                BaseObjectCollList uSections = this.GetUValSectionElements();

                for (int i = 0; i < uSections.Count; i++)
                {
                    UValueSectionElement currentSection = uSections[i] as UValueSectionElement;
                    currentSection.UValProps.SetLettering2(i + 1);
                    /*sets the lettering in the UValue parameters*/
                    bool resultOfCalc = currentSection.Calc(currentSection.UValProps);
                }

                // Reverses each boundary polyline whose first snapped segment runs against its
                // matching line.
                foreach (BoundaryElement boundElement in boundElements)
                {
                    this.OutputHeatFlow(boundElement);
                }

                // Fully covered zones are reported only after the whole mesh input is built. The
                // view is then refreshed by removing and reinserting all objects, and false tells
                // the caller not to go on.
                if (hasDoublePolys)
                {
                    DialogResult res = MessageBox.Show(ResourceHelper.GetString("psi_msg_thinElements"));
                    view.ViewMap.ViewMan.RemoveAllObjects(true);
                    view.ViewMap.ViewMan.InsertAllObjects();
                    return false;
                }

                return true;
            }
            catch (Exception ex)
            {
                // Any failure is logged with its stack trace only, and false is returned.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /*sets the direction for the boundary conditions*/
        private void OutputHeatFlow(BoundaryElement boundaryObj)
        {
            // Walks consecutive point pairs and stops at the first pair for which FindSnapLine
            // returns a line. If no pair matches, the polygon keeps its order.
            int i = 0;
            while (i < boundaryObj.Polygon.Points.Count - 1)
            {
                int nextPoint = i + 1;
                Vector2 boundaryP1 = new Vector2(boundaryObj.Polygon[i]);
                Vector2 boundaryP2 = new Vector2(boundaryObj.Polygon[nextPoint]);

                Line2 line = FindSnapLine(this, boundaryP1, boundaryP2);
                if (line != (Line2)null)
                {
                    SetDuplicationElementDirection(boundaryP1, boundaryP2, boundaryObj.Polygon, line);
                    return;
                }

                i++;
            }
        }

        /// <summary>
        /// Reverses the point order of elPoly unless the direction p1 to p2 is nearly the same as
        /// that of matchingLine. The dot product of the unit vectors must be within 0.1 of 1, which
        /// means an angle of about 25.8 degrees or less. Parallel lines, with a dot product of 1,
        /// are kept. Opposite lines (-1) and perpendicular lines (0) are both reversed.
        /// </summary>
        internal static void SetDuplicationElementDirection(Vector2 p1, Vector2 p2, Poly3 elPoly, Line2 matchingLine)
        {
            Vector2 normalizedAbsLine = Vector2.Normalize(p2 - p1);
            Vector2 normalizedMoveLine = Vector2.Normalize(matchingLine.p2 - matchingLine.p1);
            if (Math.Abs((normalizedAbsLine.DotProduct(normalizedMoveLine)) - 1) > 0.1)
            {
                // The copy is needed because the points are overwritten in place. Reading from
                // elPoly itself would mirror the first half onto the second.
                Poly3 oldPoly = new Poly3(elPoly);
                for (int i = 0; i < elPoly.Points.Count; i++)
                {
                    elPoly.Points[i].CopyValuesFrom(oldPoly.Points[oldPoly.Points.Count - i - 1]);
                }
            }
        }

        #endregion
    }
}
