/*
 * Draws a roof element into 2D plan views: the covering surfaces as fills, pitch lines and
 * outlines, optionally split at a cut height with the edges of the split-off parts drawn once, and
 * isobaric height lines on an internal cladding layer. InsertFullRoof2D leads to
 * DrawCoveringRafters, which gathers each roof section's surfaces through GetRoofSufaces and calls
 * DrawCoveringPitchLines per surface. InsertTimberParts2D leads to DrawRoofIsobaire, which cuts
 * the cladding polygons through the two GetIsoBaricLevel overloads. Every drawing method catches
 * its own exceptions and logs the stack trace against the roof element, so a failure ends that
 * method's drawing without reaching the caller.
 */
using System;
using System.Collections.Generic;

using System.Drawing;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;

using Brivelin.CySolid;


using Brivelin.AECPlus.GeoTools;

namespace Brivelin.AECPlus.Elements.Roof
{    
    /// <summary>
    /// Holds one roof element and inserts its plan graphics into a ViewMan2D; every inserted object
    /// is registered against that element.
    /// </summary>
    public class RoofReplacementDraw
    {
        /// <summary>
        /// The roof whose sections, creases and cladding are drawn; set once in the constructor and
        /// passed as owner of every inserted line or polygon and of every logged exception.
        /// </summary>
        private AECRoofElement aElem;
        
        #region Constructors
        
        public RoofReplacementDraw(AECRoofElement roof)
        {
            aElem = roof;
        }

        #endregion

        /// <summary>
        /// Searches aIlp in order and returns the first ray that RayXYZ.LineAboutLine matches to
        /// aRay within a tolerance of 0.0001, or null when none matches, which tells the caller the
        /// edge is new; every new edge scans the whole array, so the cost grows with the number of
        /// collected edges.
        /// </summary>
        private static RayXYZ GetInterlock(RayXYZ aRay, RayXYZArray aIlp)
        {
            System.Collections.IEnumerator aIterator = aIlp.Rays.GetEnumerator();
            while (aIterator.MoveNext())
            {
                RayXYZ aCurrent = (RayXYZ)aIterator.Current;
                if (RayXYZ.LineAboutLine(aCurrent, aRay, 0.0001))
                {
                    return aCurrent;
                }
            }

            return null;
        }

        /// <summary>
        /// Collects the surface elements to draw for one section: a crease with WithDoubleRoof set
        /// and a non-null DoubleRoofCrease contributes the double roof's surfaces instead of its
        /// own, and any other crease, including one whose double-roof crease is null, contributes
        /// its own, so no crease contributes both.
        /// </summary>
        private BaseObjectCollList GetRoofSufaces(BaseRoofSection aSect)
        {
            BaseObjectCollList aSurfacesList = new BaseObjectCollList();
            IIBaseObjectEnumerator aCrease = aSect.FindChildren(typeof(BaseRoofCrease), true, typeof(BaseDormerShape)).GetEnumerator();
            while (aCrease.MoveNext())
            {
                BaseRoofCrease aRf = (BaseRoofCrease)aCrease.Current;
                if (aRf.CreaseProperties.Data.WithDoubleRoof)
                {
                    BaseRoofCrease aRc = aRf.DoubleRoofCrease;
                    if (aRc != null)
                    {
                        aSurfacesList.AddRange(aRc.ChildSurfaceElements(true));
                        continue;
                    }
                }
                //Roof Only
                aSurfacesList.AddRange(aRf.ChildSurfaceElements(true));
            }
            return aSurfacesList;
        }

        /// <summary>
        /// aIlp is created once outside the section loop, so the cut edges of all sections are
        /// merged into one set and drawn together after the loop. With RoofsCutDraw each surface is
        /// split at RoofsCutHeight, only the first output list of InterVertical is drawn, and the
        /// edges of the second list feed aIlp; without it each whole surface is drawn. Each section
        /// is drawn as fill, then pitch lines, then outline rendered to front, so outlines stay
        /// above fills.
        /// </summary>
        internal void DrawCoveringRafters(ViewMan2D aVM, ViewAECProperties aProp)
        {
            try
            {
                BaseObjectCollList oList = this.aElem.FindChildren(typeof(BaseRoofSection), true, typeof(BaseDormer));
                RayXYZArray aIlp = new RayXYZArray();
                if (oList != null)
                {
                    IIBaseObjectEnumerator ioIt = oList.GetEnumerator();
                    while (ioIt.MoveNext())
                    {
                        BaseRoofSection sect = (BaseRoofSection)ioIt.Current;
                        //Sections Surfaces
                        Poly3ExList Surfaces = new Poly3ExList();
                        Poly3ExList aSnAdsReplace = new Poly3ExList();
                        Line3 p = sect.SectionProperties.Data.ReferenceEdge;
                        Matrix34 aTransposer = Matrix34.Invert(Matrix34.FromTwoPoints(p.p1, p.p2));
                        BaseObjectCollList surfaceList = this.GetRoofSufaces(sect);
                        if (aProp.RoofsCutDraw)
                        {
                            Poly3ExList aSnAdsUnReplace = new Poly3ExList();
                            IIBaseObjectEnumerator aIte = surfaceList.GetEnumerator();
                            while (aIte.MoveNext())
                            {
                                BaseRoofSurface aRs = (BaseRoofSurface)aIte.Current;
                                Poly3ExList aUnReplace = null;
                                Poly3ExList aReplace = null;
                                // A surface for which InterVertical returns false adds nothing in
                                // this mode, neither drawn parts nor cut edges.
                                if (aRs.InterVertical(aProp.RoofsCutHeight, out aUnReplace, out aReplace))
                                {
                                    aSnAdsUnReplace.AddRange(aUnReplace);
                                    aSnAdsReplace.AddRange(aReplace);
                                    //Get the LineSegments of the Replaceable Surfaces
                                    foreach (Poly3Ex aSe in aReplace)
                                    {
                                        foreach (Poly3 aPly in aSe.Contours)
                                        {
                                            // Each contour is treated as closed: the last point
                                            // pairs with index 0, so 4 points give the edges 0-1,
                                            // 1-2, 2-3 and 3-0.
                                            for (int i = 0; i < aPly.Points.Count; i++)
                                            {
                                                int EndIndex = i + 1;
                                                if (EndIndex >= aPly.Points.Count)
                                                {
                                                    EndIndex = 0;
                                                }
                                                RayXYZ aLine = new RayXYZ(true, aPly.Points[i], aPly.Points[EndIndex]);
                                                // An edge matched by GetInterlock is not added
                                                // again, so an edge shared by neighbouring surfaces
                                                // or sections ends up as one ray.
                                                RayXYZ aLine2 = RoofReplacementDraw.GetInterlock(aLine, aIlp);
                                                if (aLine2 == null)
                                                {
                                                    aIlp.Add(aLine);
                                                    continue;
                                                }
                                                double AA = aLine.Org.GetDistanceTo(aLine.End);
                                                double AB = aLine2.Org.GetDistanceTo(aLine2.End);
                                                // Of two matching edges the longer is kept by
                                                // overwriting the stored ray in place: a stored edge
                                                // of length 2 and a new one of length 3 leave the
                                                // stored ray with the new endpoints, while a new
                                                // edge of length 1 changes nothing.
                                                if (AA > AB)
                                                {
                                                    aLine2.CopyValuesFrom(aLine);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            // Only the parts from the first output of InterVertical become this
                            // section's drawn surfaces.
                            Surfaces = aSnAdsUnReplace;
                        }
                        else
                        {
                            IIBaseObjectEnumerator aIte = surfaceList.GetEnumerator();
                            while (aIte.MoveNext())
                            {
                                BaseRoofSurface aRs = (BaseRoofSurface)aIte.Current;
                                // Surfaces that ConvertC1Surface turns into null are skipped.
                                Poly3Ex aPoly = BaseRoofSurface.ConvertC1Surface(aRs.RoofSurface);
                                if (aPoly != null)
                                {
                                    // The tag links the polygon back to its roof surface;
                                    // DrawCoveringPitchLines reads it to find the section's
                                    // reference edge and returns without drawing when it is not a
                                    // BaseRoofSurface.
                                    aPoly.Tag = aRs;
                                    Surfaces.Add(aPoly);
                                }
                            }
                        }
                        if (Surfaces.Count > 0)
                        {
                            //Fill surfaces
                            foreach (Poly3Ex aSnAd in Surfaces)
                            {
                                // Fill pass, using RoofSurfaceFillProps for the fill and a line
                                // style of LineStyle.CustomeStyle.
                                aVM.InsertPoly3Ex(this.aElem, aSnAd, new LineProperties(LineStyle.CustomeStyle), aProp.RoofSurfaceFillProps, V2DObjectBehaviorFlags.All);
                            }
                        }

                        //Pitch lines
                        if (aProp.WithLinesInRoofPitch)
                        {
                            foreach (Poly3Ex aSnAd in Surfaces)
                            {
                                this.DrawCoveringPitchLines(aVM, aProp, aSnAd);
                            }
                        }

                        //Outline
                        foreach (Poly3Ex aSnAd in Surfaces)
                        {
                            // Outline pass with no fill and RenderToFront, inserted after the
                            // fills and pitch lines of this section.
                            aVM.InsertPoly3Ex(this.aElem, aSnAd, aProp.RoofSurfaceLineProps, new FillProperties(FillStyle.NoFill, Color.White), V2DObjectBehaviorFlags.RenderToFront);
                        }
                    }
                    #region draw RoofAcoutCuts

                    // Runs once after all sections; aIlp is only filled in the RoofsCutDraw
                    // branch, so without that option nothing is drawn here.
                    if (aProp.RoofEdgesAboutCutDraw)
                    {
                        System.Collections.IEnumerator aIie = aIlp.Rays.GetEnumerator();
                        while (aIie.MoveNext())
                        {
                            RayXYZ Line = (RayXYZ)aIie.Current;
                            aVM.InsertLineSegment(this.aElem, Line.Org, Line.End, aProp.RoofEdgesAboutCutLineProps, V2DObjectBehaviorFlags.All);
                        }
                    }

                    #endregion
                }
            }
            catch (Exception aEx)
            {
                // An exception ends the drawing of the whole roof; objects already inserted stay
                // in the view and only the stack trace is logged.
                Logging.Log(this.aElem, aEx.StackTrace, LoggingType.ExceptionCaught);
            }
        }

        /// <summary>
        /// Hatches one surface with lines perpendicular in plan to its section's reference edge,
        /// spaced RoofPitchLineDistance apart along that edge and clipped to the surface's outer
        /// contour minus its holes.
        /// </summary>
        private void DrawCoveringPitchLines(ViewMan2D aVM, ViewAECProperties aProp, Poly3Ex aSnAd)
        {
            try
            {
                BaseRoofSurface aRoofSurface = aSnAd.Tag as BaseRoofSurface;
                if (aRoofSurface == null)
                {
                    return;
                }
                //Build plumblines
                Line3 aLbLn = (aRoofSurface.FindParent(typeof(BaseRoofSection)) as BaseRoofSection).SectionProperties.Data.ReferenceEdge;
                RayXYZ aPlumbRay = new RayXYZ(true, aLbLn.p1, aLbLn.p2);

                Vector3 aDir = Vector3.Normalize(aPlumbRay.Dir);
                // Rotating the unit edge direction by 90 degrees in the XY plane gives the hatch
                // direction; its z is 0, so the hatch lines are horizontal.
                Vector3 aYDir = new Vector3(-aDir.y, aDir.x, 0.0);
                double aFirst = 1E+99, aLast = -1E+99, aDist = 0.0;
                // Only the outer contour's vertices set the range, as their positions along the
                // reference edge.
                foreach (Vector3 aPt in aSnAd.Contours[0].Points)
                {
                    aDist = RayXYZ.GetLambdaPlumb(aPlumbRay, aPt);

                    if (aDist < aFirst)
                    {
                        aFirst = aDist;
                    }

                    if (aDist > aLast)
                    {
                        aLast = aDist;
                    }
                }
                // The first line sits one spacing past the lowest position and the range stops
                // 0.01 short of the highest, so no line lands on either end: positions 0 to 5 with
                // spacing 1 give aFirst 1 and aLast 4.99, hence lines at 1, 2, 3 and 4.
                aFirst = aFirst + aProp.RoofPitchLineDistance;
                aLast = aLast - 0.01;
                RayXYZArray aPlumbLines = new RayXYZArray();
                for (double aXl = aFirst; aXl < aLast; aXl = aXl + aProp.RoofPitchLineDistance)
                {
                    // Each line starts at the edge origin plus the normalized direction scaled by
                    // the position.
                    Vector3 aPoint = aPlumbRay.Org + aDir * aXl;
                    RayXYZ aNewLine = new RayXYZ(false, aPoint, aYDir);
                    aPlumbLines.Add(aNewLine);
                }

                //Cut the plumbing lines
                Poly3 aOuter = aSnAd.Contours[0];
                Poly3List aHoles = new Poly3List();
                // Contour 0 is taken as the outer boundary and every further contour as a hole.
                if (aSnAd.Contours.Count > 1)
                {
                    for (int i = 1; i < aSnAd.Contours.Count; i++)
                    {
                        aHoles.Add(aSnAd.Contours[i]);
                    }
                }

                // A null result from the clipping draws nothing for this surface.
                RayXYZArray aCutLines = AxisClipping.ClippAxisList(aPlumbLines, aOuter, aHoles);
                if (aCutLines != null)
                {
                    foreach (RayXYZ aLine in aCutLines.Rays)
                    {
                        aVM.InsertLineSegment(this.aElem, aLine.Org, aLine.End, aProp.RoofPitchLineProps, V2DObjectBehaviorFlags.Selectable);
                    }
                }
            }
            catch (Exception aEx)
            {
                Logging.Log(this.aElem, aEx.StackTrace, LoggingType.ExceptionCaught);
            }
        }

        /// <summary>
        /// Draws isobaric lines at RoofIsobaricHeight1 and RoofIsobaricHeight2, each with its own
        /// line properties, on every polygon of the roof's internal cladding layer.
        /// </summary>
        internal void DrawRoofIsobaire(ViewMan2D aVM, ViewAECProperties aViewAEC)
        {
            try
            {

                // Drawing ParLines
                if (aViewAEC.RoofIsobaricDraw)
                {
                    GarmeZo.GarmeZoStyle aRoofStyle = null;
                    BaseRoofShape aThis = this.aElem as BaseRoofShape;
                    // The cladding layer is built on first use and cached in roofInternalCladding,
                    // so later draws reuse it while that field stays set; it is built with the
                    // default crease's construction thickness, as a non-cladding layer with wall
                    // distances.
                    if (aThis != null && aThis.roofInternalCladding == null)
                    {
                        double ConstrThiknes = this.aElem.RoofProps.DefaultCrease.ConstructionThickness;
                        GarmeZo.GarmeZoLayerProperties aProp = new GarmeZo.GarmeZoLayerProperties();
                        aProp.claddingLayer = false;
                        aProp.withWallDistances = true;
                        RoofSolidHelpElement aInfo = new RoofSolidHelpElement(eRoofSolidTyp.POLE_LYRCLAD, null, aProp, ConstrThiknes, true);
                        aRoofStyle = this.aElem.CreateLayer(aInfo);
                        aThis.roofInternalCladding = aRoofStyle;
                    }
                    else
                    {
                        aRoofStyle = aThis.roofInternalCladding;
                    }
                    
                    if (aRoofStyle != null)
                    {
                        IPoly3Enumerator aRpIt = aRoofStyle.GetRoofPolygons().GetEnumerator();
                        while (aRpIt.MoveNext())
                        {
                            GarmeZo.GarmeZoSurface aRp = (GarmeZo.GarmeZoSurface)aRpIt.Current;
                            // Both heights are cut on the same polygon, and a null result for
                            // either height is skipped on its own.
                            RayXYZArray aXls = this.GetIsoBaricLevel(aRp, aViewAEC.RoofIsobaricHeight1);
                            if (aXls != null)
                            {
                                foreach (RayXYZ aLine in aXls.Rays)
                                {
                                    aVM.InsertLineSegment(this.aElem, aLine.Org, aLine.End, aViewAEC.RoofIsobaricLineProps1, V2DObjectBehaviorFlags.All);
                                }
                            }
                            
                            RayXYZArray aXls2 = GetIsoBaricLevel(aRp, aViewAEC.RoofIsobaricHeight2);
                            if (aXls2 != null)
                            {
                                foreach (RayXYZ aLine in aXls2.Rays)
                                {
                                    aVM.InsertLineSegment(this.aElem, aLine.Org, aLine.End, aViewAEC.RoofIsobaricLineProps2, V2DObjectBehaviorFlags.All);
                                }
                            }                            
                            
                        }
                    }
                }
            }
            catch (Exception aEx)
            {
                Logging.Log(this.aElem, aEx.StackTrace, LoggingType.ExceptionCaught);
            }
        }

        /// <summary>
        /// Schneidet die Surface auf dieser Isobaren Höhe, Holes berücksichtigt
        /// </summary>
        /// <param name="surface">Die GarmeZo Surface</param>
        /// <param name="height">Die zu schneidende Lothöhe</param>
        /// <returns>Schnittlinien</returns>
        private RayXYZArray GetIsoBaricLevel(GarmeZo.GarmeZoSurface surface, double height)
        {
            try
            {
                Plane aPl = surface.GetPolygonPlane();
                PlanePN aFdp = new PlanePN(new Vector3(0.0, 0.0, height), Vector3.unitZ);
                if (surface.Rungs != null)
                {
                    RayXYZArray aRp = new RayXYZArray();
                    IPoly3Enumerator aReIt = surface.Rungs.GetEnumerator();
                    while (aReIt.MoveNext())
                    {
                        GarmeZo.GarmeZoSurface aThis = aReIt.Current as GarmeZo.GarmeZoSurface;
                        // The plane computed before the loop is replaced by each rung's own plane.
                        aPl = aThis.GetPolygonPlane();
                        PlanePN aInPl = new PlanePN(aThis.Points[0], aPl.Normal);
                        RayXYZArray aXl = this.GetIsoBaricLevel(aThis, aInPl, aFdp);
                        if (aXl != null)
                        {
                            aRp.AddRange(aXl);
                        }
                    }
                    return aRp;
                }
                else
                {
                    PlanePN aInPl = new PlanePN(surface.Points[0], aPl.Normal);
                    RayXYZArray aXl = this.GetIsoBaricLevel(surface, aInPl, aFdp);
                    return aXl;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Schneidet die Surface mit der Schnittgeraden beider Ebenen, Holes berücksichtigt
        /// </summary>
        /// <param name="surface">Die GarmeZo Surface</param>
        /// <param name="surfacePlane">Die Ebene der Surface</param>
        /// <param name="levelPlane">Die Ebene der Isobaren Höhe</param>
        /// <returns>Schnittlinien</returns>
        private RayXYZArray GetIsoBaricLevel(GarmeZo.GarmeZoSurface surface, PlanePN surfacePlane, PlanePN levelPlane)
        {
            try
            {
                RayXYZ aIrp = RayXYZ.GetInterRay(surfacePlane, levelPlane);
                if (aIrp == null)
                {
                    return null;
                }

                RayXYZArray aXl = new RayXYZArray();
                aXl.Add(aIrp);
                return AxisClipping.ClippAxisList(aXl, surface, surface.Holes);
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// The roof covering in plan: fills, pitch lines, outlines and the edges above the cut.
        /// </summary>
        internal void InsertFullRoof2D(ViewMan2D aVM, ViewAECProperties aProp)
        {
            DrawCoveringRafters(aVM, aProp);
        }

        /// <summary>
        /// The timber side of the roof in plan: the beams draw themselves, so here only the
        /// isobaric lines on the internal cladding below the rafters.
        /// </summary>
        internal void InsertTimberParts2D(ViewMan2D aVM, ViewAECProperties aProp)
        {
            DrawRoofIsobaire(aVM, aProp);
        }

        internal void DrawRidgeDistances(ViewManSection aVM)
        {
        }

      
    }
}
