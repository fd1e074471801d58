/*
 * Draws a stair's 2D replacement view into a ViewMan2D: the walking line, the contour lines and an
 * arrowhead at the end of the walking line, each split at a cut line according to the stair's
 * replacement view type. DrawReplacement drives the flow. GetDoors builds up to two clipping
 * polygons from the left and right border curves, bounded by cut lines offset to both sides of a
 * cutting line. GetAllSides draws the walking line, and SetLines clips the given contour polygons
 * against those polygons and draws the de-duplicated edges. The cut position comes from CutHeight,
 * which turns a height into a length along the walking line. Line, fill and size settings come
 * from view properties looked up once in the constructor, with hard-coded defaults in every method
 * when none are found.
 */
#region usings
using System;
using System.Collections.Generic;
using System.Linq;

using Brivelin.CyCore;

using Brivelin.PrilaZo;

using Brivelin.CyCore.V2D;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Base;

using Brivelin.MeltaBex;
using Brivelin.CyNcStruct.Lib3D;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Stair;
using Brivelin.CyAEC.Elements.Stair.StairMath;
using GarmeZo;

#endregion

namespace Brivelin.CyAEC.Elements.Stair.StairMath
{
    /// <summary>
    /// Holds one stair, its geometric model and the target view manager; every inserted line and
    /// polygon is passed Stair as its owner object.
    /// </summary>
    public class StairReplacementDraw
    {
        #region private variables

        /// <summary>
        /// Owner object handed to every InsertLineSegment and InsertPoly3 call; its StairProps also
        /// supply the view type and the start and end levels used by CutHeight.
        /// </summary>
        BaseStair Stair;
        /// <summary>
        /// Source of all geometry: the walking line curve and the left and right border curves.
        /// </summary>
        StaircaseBase StairModell;

        /// <summary>
        /// Stays null when no ViewAECProperties were found; each reader then falls back to its
        /// local default values.
        /// </summary>
        ViewAECProperties StairViewProperties = null;
        /// <summary>
        /// Receives all drawn geometry and is scanned once in the constructor for a view map.
        /// </summary>
        ViewMan2D Viewm;

        #endregion

        #region constructor

        /// <summary>
        /// The properties lookup order is: first the first non-null view map in viewMan, otherwise
        /// the application's active view map; if neither yields ViewAECProperties,
        /// StairViewProperties keeps null.
        /// </summary>
        public StairReplacementDraw(ViewMan2D viewMan, BaseStair stair, StaircaseBase stairModel)
        {
            Viewm = viewMan;

            // Default ViewProperties laden (wenn etwas schief gehen sollte, sind die default werte gesetzt)

            ViewMap2D viewMap = null;

            // Only the first non-null entry is used; later view maps are ignored.
            foreach (ViewMap2D view in viewMan)
            {
                if (view != null)
                {
                    viewMap = view;
                    break;
                }
            }

            Stair = stair;
            StairModell = stairModel;

            ViewAECProperties viewProperties = null;
            // The active view map is consulted only when viewMan held no usable view map, not when
            // the first map simply lacks the typed properties.
            if (viewMap != null)
            { viewProperties = viewMap.ViewFoil.Properties.GetTypedObject(typeof(ViewAECProperties)) as ViewAECProperties; }
            else
            {
                if (Brivelin.CyCore.Application.ActiveViewMap != null)
                    viewProperties = Brivelin.CyCore.Application.ActiveViewMap.ViewFoil.Properties.GetTypedObject(typeof(ViewAECProperties)) as ViewAECProperties;
            }

            if (viewProperties != null) StairViewProperties = viewProperties;
        }

        #endregion

        // Methode zum Draw: manuell zunächst
        internal void DrawReplacement(Poly3List drawParts)
        {
            try
            {
                // The view type selects the branch in GetDoors, SetLines, GetAllSides and the
                // arrow switch below, so all four agree on one mode per draw.
                eReplacementViewType rType = Stair.StairProps.ReplacementViewType;

                // GetDoors has to run before SetLines, because its result (index 0 for the solid
                // part, index 1 for the arrow part) is what the contour lines are clipped against.
                Poly3List doors = GetDoors(rType);

                // Draws the walking line itself; it does not depend on the door polygons.
                GetAllSides(rType, StairModell.CurveWalkingLine);

                SetLines(rType, drawParts, doors);

                // LineProperties

                LineProperties lineSolid = LineProperties.Default;
                // A fresh object is filled via CopyValuesFrom, so forcing the dashed pen style
                // below does not alter the shared invisible-edge properties.
                LineProperties lineDash = new LineProperties();

                // Fill Props

                FillProperties Arrow = new FillProperties();
                // White solid fill is the arrowhead default when no view properties exist.
                Arrow.FillStyle = FillStyle.Solid;
                Arrow.FillColor = System.Drawing.Color.White;
                Arrow.BackColor = System.Drawing.Color.White;

                if (StairViewProperties != null)
                {
                    lineSolid = StairViewProperties.StairWalkinglineVisibleLineProps;
                    lineDash.CopyValuesFrom(StairViewProperties.StairInvisibleEdgesLineProps);
                    // Uses the properties' fill object itself, not a copy.
                    Arrow = StairViewProperties.StairArrowFillProps;
                }

                // Applied after the copy, so the arrow outline in half-half mode is always dashed,
                // whatever pen style the invisible-edge properties carry.
                lineDash.PenStyle = PenStyle.Dashed;

                switch (rType)
                {
                    case eReplacementViewType.viewDefault:
                        {
                            // The arrowhead polygon is built from the last two walking line points
                            // by GetPoly3.
                            Viewm.InsertPoly3(Stair, GetPoly3(StairModell), lineSolid, Arrow, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                            break;
                        }
                    case eReplacementViewType.viewHalfHalf:
                        {
                            // In half-half mode the arrowhead lies in the part drawn dashed, so it
                            // gets the dashed outline.
                            Viewm.InsertPoly3(Stair, GetPoly3(StairModell), lineDash, Arrow, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                            break;
                        }
                    // Only-half mode draws no arrowhead at all.
                    case eReplacementViewType.viewOnlyHalf:
                        break;
                    case eReplacementViewType.viewWithPartingLines:
                        {
                            Viewm.InsertPoly3(Stair, GetPoly3(StairModell), lineSolid, Arrow, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                            break;
                        }
                    default:
                        {
                            Viewm.InsertPoly3(Stair, GetPoly3(StairModell), lineSolid, Arrow, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                            break;
                        }
                }
            }
            catch (Exception e)
            {
                // Any failure in this method is logged and the draw simply stops; the helper
                // methods log their own failures and return empty results.
                Logging.Log(this, Messages.nStairReplacemendCalc, e, LoggingType.Error);
            }
        }

        // alle relevanten Linien holen.
        private void SetLines(eReplacementViewType rType, Poly3List linesBefore, Poly3List doors)
        {
            // Contour polygons are sorted into a solid list and a dashed list per view type,
            // converted into individual edge segments and inserted.
            try
            {
                Poly3List signList = new Poly3List();
                Poly3List signListDash = new Poly3List();

                switch (rType)
                {
                    case eReplacementViewType.viewDefault:
                        {
                            // Default mode draws every contour edge solid, without clipping.
                            signList.AddRange(linesBefore);
                            break;
                        }
                    case eReplacementViewType.viewHalfHalf:
                        {
                            // Parts inside doors[0] (from the stair start up to the cut) are
                            // solid; parts inside doors[1] (the arrow part) are dashed.
                            signList.AddRange(CheckLines(linesBefore, doors));
                            signListDash.AddRange(CheckMissingLines(linesBefore, doors));
                            break;
                        }
                    case eReplacementViewType.viewOnlyHalf:
                        {
                            // Only-half mode keeps just the part up to the cut; the rest of the
                            // contour is not drawn.
                            signList.AddRange(CheckLines(linesBefore, doors));
                            break;
                        }
                    case eReplacementViewType.viewWithPartingLines:
                        {
                            // Parting-lines mode draws both clipped parts solid, so the clipped
                            // edges show where the parts meet.
                            signList.AddRange(CheckLines(linesBefore, doors));
                            signList.AddRange(CheckMissingLines(linesBefore, doors));
                            break;
                        }
                    default:
                        {
                            signList.AddRange(linesBefore);
                            break;
                        }
                }

                // NewLines merges overlapping edges, so edges shared by neighbouring polygons are
                // drawn only once.
                RayXYZArray rays = NewLines(signList);

                // LineProperties

                LineProperties lineSolid = LineProperties.Default;
                LineProperties lineDash = new LineProperties();

                // Set before the properties check; when properties exist, their invisible-edge
                // object replaces this one and its own pen style is used as is.
                lineDash.PenStyle = PenStyle.Dashed;

                if (StairViewProperties != null)
                {
                    lineSolid = StairViewProperties.StairVisibleEdgesLineProps;
                    lineDash = StairViewProperties.StairInvisibleEdgesLineProps;
                }

                foreach (RayXYZ ray in rays.Rays)
                {
                    Viewm.InsertLineSegment(Stair, ray.Org, ray.End, lineSolid, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                }

                // The dashed edges are de-duplicated only among themselves, not against the solid
                // edges.
                RayXYZArray raysdash = NewLines(signListDash);

                foreach (RayXYZ ray in raysdash.Rays)
                {
                    Viewm.InsertLineSegment(Stair, ray.Org, ray.End, lineDash, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, ex, LoggingType.Error);
            }
        }

        /// <summary>
        /// Turns each polygon into edge segments from point i to point i+1, plus a closing edge
        /// from the last point back to the first, whatever the polygon's Closed flag says. Example:
        /// points A, B, C, D give A-B, B-C, C-D, D-A.
        /// </summary>
        private RayXYZArray NewLines(Poly3List pts)
        {
            try
            {
                RayXYZArray rays = new RayXYZArray();
                foreach (Poly3 p in pts)
                {
                    for (int i = 0; i < p.Points.Count; i++)
                    {
                        int next = i + 1;
                        // Wraps around to point 0, which produces the closing edge.
                        if (next >= p.Points.Count)
                            next = 0;
                        RayXYZ ray = new RayXYZ(true, p.Points[i], p.Points[next]);

                        // Prüfen ob Linien übereinander liegen

                        RayXYZ check = RayXYZ_Contains(ray, rays);
                        // An overlapping segment is not added twice; the one kept is the longer of
                        // the two.
                        if (check == null)
                        {
                            rays.Add(ray);
                        }
                        else
                        {
                            // die längste Linie behalten mit Eigenschaften
                            double lengthRay = ray.Org.GetDistanceTo(ray.End);
                            // Example: an existing ray of length 2 and a new overlapping ray of
                            // length 3: the existing entry takes the new ray's values, so the
                            // array keeps one ray of length 3.
                            double lengthCheck = check.Org.GetDistanceTo(check.End);

                            if (lengthRay > lengthCheck)
                            {
                                // Copied into the stored instance, so the array keeps its count
                                // and order.
                                check.CopyValuesFrom(ray);
                            }
                        }
                    }
                }
                return rays;
            }
            catch (Exception ex)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, ex, LoggingType.Error);
                // On failure an empty array is returned, so callers draw nothing rather than
                // partial edges.
                return new RayXYZArray();
            }
        }

        /// <summary>
        /// Linear search returning the first stored ray that lies on the given ray within a
        /// tolerance of 0.0001, or null; NewLines calls it once per edge, so its cost grows with
        /// the square of the edge count.
        /// </summary>
        private RayXYZ RayXYZ_Contains(RayXYZ ray, RayXYZArray rays)
        {
            foreach (RayXYZ r in rays.Rays)
            {
                if (RayXYZ.LineAboutLine(r, ray, 0.0001))
                    return r;
            }
            return null;
        }

        /// <summary>
        /// Draws the walking line (parts is CurveWalkingLine when called from DrawReplacement) as
        /// segments between consecutive XY points, split at the cut lines in every mode except
        /// default.
        /// </summary>
        private void GetAllSides(eReplacementViewType rType, StairCurve parts)
        {
            try
            {
                LineProperties lineSolid = LineProperties.Default;
                LineProperties lineDash = new LineProperties();

                if (StairViewProperties != null)
                {
                    lineSolid = StairViewProperties.StairWalkinglineVisibleLineProps;
                    // Copied into a new object so that the dashed pen style set next stays local.
                    lineDash.CopyValuesFrom(StairViewProperties.StairInvisibleEdgesLineProps);
                }

                lineDash.PenStyle = PenStyle.Dashed;

                switch (rType)
                {
                    case eReplacementViewType.viewDefault:
                        {

                            Poly2 po2 = parts.GetPointsXY();
                            // Open polyline: segments run from point i-1 to point i, with no
                            // closing segment back to the start.
                            for (int i = 1; i < po2.Points.Count; i++)
                            {
                                Vector3 pt = new Vector3(po2.Points[i - 1]);
                                Vector3 pt2 = new Vector3(po2.Points[i]);

                                Viewm.InsertLineSegment(Stair, pt, pt2, lineSolid, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                            }
                            break;
                        }
                    case eReplacementViewType.viewHalfHalf:
                        {
                            // The solid part runs from the walking line start to the cut line at
                            // +offset; the dashed part starts at the cut line at -offset, leaving
                            // a gap of twice the offset.
                            foreach (Line2 drawLineSolid in GetSolidLines(parts))
                            {
                                // Solid Lines
                                Viewm.InsertLineSegment(Stair, drawLineSolid.p1, drawLineSolid.p2, lineSolid, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                            }
                            foreach (Line2 drawLineDash in GetDashLines(parts))
                            {
                                // Dashed Lines
                                Viewm.InsertLineSegment(Stair, drawLineDash.p1, drawLineDash.p2, lineDash, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                            }
                            break;
                        }
                    case eReplacementViewType.viewOnlyHalf:
                        {
                            foreach (Line2 drawLineSolid in GetSolidLines(parts))
                            {
                                // Solid Lines
                                Viewm.InsertLineSegment(Stair, drawLineSolid.p1, drawLineSolid.p2, lineSolid, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                            }
                            break;
                        }
                    case eReplacementViewType.viewWithPartingLines:
                        {
                            foreach (Line2 drawLineSolid in GetSolidLines(parts))
                            {
                                // Solid Lines
                                Viewm.InsertLineSegment(Stair, drawLineSolid.p1, drawLineSolid.p2, lineSolid, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                            }
                            // Parting-lines mode draws the part after the cut with the solid
                            // walking-line properties too; only the gap at the cut remains.
                            foreach (Line2 drawLineDash in GetDashLines(parts))
                            {
                                // Solid Lines
                                Viewm.InsertLineSegment(Stair, drawLineDash.p1, drawLineDash.p2, lineSolid, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                            }
                            break;
                        }
                    // Unknown view types are drawn like default: the whole walking line solid.
                    default:
                        {
                            Poly2 po2 = parts.GetPointsXY();
                            for (int i = 1; i < po2.Points.Count; i++)
                            {
                                Vector3 pt = new Vector3(po2.Points[i - 1]);
                                Vector3 pt2 = new Vector3(po2.Points[i]);

                                Viewm.InsertLineSegment(Stair, pt, pt2, lineSolid, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
                            }
                            break;
                        }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, e, LoggingType.Error);
            }
        }


        /// <summary>
        /// Prüft, ob die an der Kontour gezeichneten Linien in einer vorhandenen Durchgangstüre liegen, wird diese noch nicht gezeichnet
        /// </summary>
        private Poly3List CheckLines(Poly3List linesBefore, Poly3List doors)
        {
            try
            {
                if (doors != null)
                {
                    // eine bel Poly3 holen
                    if (doors.Count > 0)
                    {
                        // Erster Poly3 holen

                        if (doors[0] != null)
                        {
                            // Weitere Prüfung ob der Poly3 nicht lehr war
                            if (doors[0].PointCount > 2)
                            {
                                // The door polygon is wrapped in its own list because
                                // C1Poly3W.Intersection works on lists.
                                Poly3List newDoor = new Poly3List();
                                newDoor.Add(doors[0]);

                                Poly3List allLines = new Poly3List();

                                foreach (Poly3 poly in linesBefore)
                                {
                                    Poly3List newLine = new Poly3List();
                                    // Each contour polygon is intersected on its own, so each
                                    // resulting piece stays tied to one input polygon.
                                    newLine.Add(poly);

                                    Poly3List cutParts = C1Poly3W.Intersection(newLine, newDoor);
                                    if (cutParts != null)
                                    {
                                        if (cutParts.Count > 0)
                                        {
                                            foreach (Poly3 p in cutParts)
                                            {
                                                // Marked closed because NewLines later walks each
                                                // piece including its closing edge.
                                                p.Closed = true;
                                            }
                                            allLines.AddRange(cutParts);
                                        }
                                    }
                                }
                                return allLines;
                            }
                        }
                    }
                }

                return new Poly3List();
            }
            catch (Exception e)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, e, LoggingType.Error);
                return new Poly3List();
            }
        }

        /// <summary>
        /// Same procedure as CheckLines, but clips against doors[1], the arrow part, which GetDoors
        /// adds only in half-half and parting-lines mode; in other modes doors has fewer than two
        /// entries and the result is empty.
        /// </summary>
        private Poly3List CheckMissingLines(Poly3List linesBefore, Poly3List doors)
        {
            try
            {
                if (doors != null)
                {
                    // eine bel Poly3 holen
                    if (doors.Count > 1)
                    {
                        // zweiter Poly3 holen

                        if (doors[1] != null)
                        {
                            // Weitere Prüfung ob der Poly3 nicht lehr war
                            if (doors[1].PointCount > 2)
                            {
                                Poly3List newDoor = new Poly3List();
                                newDoor.Add(doors[1]);

                                Poly3List allLines = new Poly3List();

                                foreach (Poly3 poly in linesBefore)
                                {
                                    Poly3List newLine = new Poly3List();
                                    newLine.Add(poly);

                                    // Only pieces of a contour polygon that overlap the arrow part
                                    // are kept.
                                    Poly3List cutParts = C1Poly3W.Intersection(newLine, newDoor);
                                    if (cutParts != null)
                                    {
                                        if (cutParts.Count > 0)
                                        {
                                            foreach (Poly3 p in cutParts)
                                            {
                                                p.Closed = true;
                                            }
                                            allLines.AddRange(cutParts);
                                        }
                                    }
                                }

                                return allLines;
                            }
                        }
                    }
                }

                return new Poly3List();
            }
            catch (Exception e)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, e, LoggingType.Error);
                return new Poly3List();
            }
        }

        /// <summary>
        /// Converts the section cut height into a distance along the walking line, assuming the
        /// stair climbs evenly along its length.
        /// </summary>
        private double CutHeight
        {
            get
            {
                // Schnittebene berechnen
                // 1. Walking Linie auf 2D-Grundriss fläche node-faktor ermitteln

                double stairHeight = Stair.StairProps.LevelEnd - Stair.StairProps.LevelStart;
                // Height gained per unit length of walking line. Example: a stair 3.0 high with a
                // 6.0 long walking line gives 0.5.
                double faktor = stairHeight / StairModell.CurveWalkingLine.Lenght;

                // 2. Schnitt-Höhe (ViewProperties) in die Länge umrechnen

                double stairCutHeight = 1.5;

                if (StairViewProperties != null)
                {
                    stairCutHeight = StairViewProperties.StairCutHeight;
                }

                // For low stairs the cut moves to mid-height. Example: stair height 2.0 and cut
                // height 1.5: 2.0 < 2.25, so the cut height becomes 1.0.
                if (stairHeight < stairCutHeight*1.5)
                {
                    stairCutHeight = stairHeight * 0.5;
                }

                // Example: cut height 1.5 and factor 0.5 give a cut 3.0 along the walking line.
                double cutheightLength = stairCutHeight / faktor;

                return cutheightLength;
            }
        }

        /// <summary>
        /// Returns the cutting line shifted sideways by offset; positive and negative offsets give
        /// the two edges of the cut gap. A default Line2 is returned when no cutting line was found
        /// or it is shorter than 0.0001.
        /// </summary>
        Line2 CreateCutLine(double offset)
        {
            try
            {
                Line2 line = CuttingLine();

                if (line != null)
                {
                    if (line.Length > 0.0001)
                    {
                        line = line.CreateParallel(offset);

                        return line;
                    }
                }
                return new Line2();
            }
            catch (Exception e)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, e, LoggingType.Error);
                return new Line2();
            }
        }

        Line2 CuttingLine()
        {
            try
            {
                // The 15 is in degrees; a property value is stored in radians and is converted
                // here.
                double cutAngle = 15;

                if (StairViewProperties != null)
                {
                    cutAngle = Util.RadiansToDegrees(StairViewProperties.StairCutAngle);
                }

                int retInt = -1;

                Line2 line = new Line2();
                // The curve computes the line's two end points at the CutHeight distance with the
                // given angle; retInt reports success, and negative means no cut was found.
                StairModell.CurveWalkingLine.CalcPointsAt(CutHeight, cutAngle, 0.05, false, ref line.p1, ref line.p2, ref retInt);

                // Prüfung ob die Schnittebene gefunden wurde
                if (retInt < 0)
                {
                    // A default Line2 signals no cut; CreateCutLine's length check then returns a
                    // default line as well.
                    return new Line2();
                }

                return line;
            }
            catch (Exception e)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, e, LoggingType.Error);
                return new Line2();
            }
        }

        /// <summary>
        /// Intersects the given line with the left and then the right border curve and writes the
        /// hit parameters into round1 and round2 for use with StairStepBase.GetPoly2.
        /// </summary>
        void GetStartStopLine(Line2 drawLine, ref double round1, ref double round2)
        {
            try
            {
                Vector2 uvW = new Vector2();

                if (StairModell.CurveBorderLeft.IntersectLine(drawLine.p1, drawLine.p2, ref round1, ref uvW, 1e-08) < 0)
                {
                    // If the left border is not hit, both values keep what the caller passed in
                    // (callers pass 0).
                    return;
                }

                int test = StairModell.CurveBorderRight.IntersectLine(drawLine.p1, drawLine.p2, ref round2, ref uvW, 1e-08);
            }
            catch (Exception e)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, e, LoggingType.Error);
            }
        }

        /// <summary>
        /// Builds the clipping polygons for SetLines: index 0 is the area between the borders up to
        /// the cut at +offset; index 1, where present, is the arrow part built around the cut at
        /// -offset. Returns null on failure and an empty list in default mode.
        /// </summary>
        private Poly3List GetDoors(eReplacementViewType rType)
        {
            try
            {
                double offset = 0.05;

                if (StairViewProperties != null)
                {
                    // Half the cut distance goes to each side of the cutting line, so the two cut
                    // lines lie StairCutDistance apart.
                    offset = StairViewProperties.StairCutDistance / 2;
                }

                // The cut at +offset is needed by every mode except default, which returns before
                // using it.
                Line2 drawLine = CreateCutLine(offset);

                double round1 = 0;
                double round2 = 0;

                GetStartStopLine(drawLine, ref round1, ref round2);

                Poly3List mbpoly = new Poly3List();

                switch (rType)
                {
                    case eReplacementViewType.viewDefault:
                        {
                            return new Poly3List();
                        }
                    case eReplacementViewType.viewHalfHalf:
                        {
                            // The outline is taken from both border curves up to the parameters
                            // where the cut line hits them.
                            Poly2 edg1 = StairStepBase.GetPoly2(0, 0, round1, StairModell.CurveBorderLeft, 0, round2, StairModell.CurveBorderRight);

                            if (edg1 != null)
                            {
                                // Fewer than three points means no usable area; the list then
                                // stays empty, and SetLines draws no clipped contour.
                                if (edg1.PointCount > 2)
                                {
                                    edg1.Closed = true;
                                    mbpoly.Add(new Poly3(edg1));

                                    // Arrow setzen
                                    Line2 drawLine2 = CreateCutLine(-offset);

                                    double a = 0;
                                    double b = 0;

                                    GetStartStopLine(drawLine2, ref a, ref b);
                                    Poly2 edg2 = StairStepBase.GetPoly2(0, 0, a, StairModell.CurveBorderLeft, 0, b, StairModell.CurveBorderRight);

                                    if (edg2 != null)
                                    {
                                        if (edg2.PointCount > 2)
                                        {
                                            // GetArrowPart combines this outline with the full
                                            // border ring; a null result leaves doors with only
                                            // one entry.
                                            Poly2 arrow = GetArrowPart(edg2);
                                            if (arrow != null)
                                            {
                                                mbpoly.Add(new Poly3(arrow));
                                            }
                                        }
                                    }
                                }
                            }

                            return mbpoly;
                        }
                    case eReplacementViewType.viewOnlyHalf:
                        {
                            // Only-half mode needs just doors[0], because the part after the cut
                            // is not drawn.
                            Poly2 edg1 = StairStepBase.GetPoly2(0, 0, round1, StairModell.CurveBorderLeft, 0, round2, StairModell.CurveBorderRight);

                            if (edg1 != null)
                            {
                                if (edg1.PointCount > 2)
                                {
                                    edg1.Closed = true;
                                    mbpoly.Add(new Poly3(edg1));
                                }
                            }

                            return mbpoly;
                        }
                    case eReplacementViewType.viewWithPartingLines:
                        {
                            Poly2 edg1 = StairStepBase.GetPoly2(0, 0, round1, StairModell.CurveBorderLeft, 0, round2, StairModell.CurveBorderRight);

                            if (edg1 != null)
                            {
                                if (edg1.PointCount > 2)
                                {
                                    edg1.Closed = true;
                                    mbpoly.Add(new Poly3(edg1));

                                    // Arrow setzen
                                    Line2 drawLine2 = CreateCutLine(-offset);

                                    double a = 0;
                                    double b = 0;

                                    GetStartStopLine(drawLine2, ref a, ref b);
                                    Poly2 edg2 = StairStepBase.GetPoly2(0, 0, a, StairModell.CurveBorderLeft, 0, b, StairModell.CurveBorderRight);

                                    if (edg2 != null)
                                    {
                                        if (edg2.PointCount > 2)
                                        {
                                            Poly2 arrow = GetArrowPart(edg2);
                                            if (arrow != null)
                                            {
                                                mbpoly.Add(new Poly3(arrow));
                                            }
                                        }
                                    }
                                }
                            }

                            return mbpoly;
                        }
                    default:
                        // Unknown view types get no clipping polygons, matching their unclipped
                        // drawing in SetLines.
                        return new Poly3List();
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, e, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Forms a closed ring from the left border points followed by the right border points in
        /// reverse order, joins it with the given polygon using Poly2Clipper's union and returns
        /// the first contour, or null.
        /// </summary>
        private Poly2 GetArrowPart(Poly2 poly)
        {
            try
            {
                Poly2 lw = new Poly2();
                lw.Points.AddRange(StairModell.CurveBorderLeft.GetPointsXY().Points);

                Poly2 rw = new Poly2();
                rw.Points.AddRange(StairModell.CurveBorderRight.GetPointsXY().Points);

                // Reversing the right border makes the ring run along the left side and back along
                // the right, so it does not cross itself.
                for (int i = rw.Points.Count - 1; i >= 0; i--)
			    {
                    int p = lw.Points.Add(rw.Points[i]);
                }

                lw.Closed = true;

                Poly2Ex ret = new Poly2Ex(Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, new Poly2Ex(lw),
                    new Poly2Ex(poly)));

                if (ret != null)
                {
                    if (ret.ContourCount > 0)
                    {
                        Poly2 edg = ret.Contours[0];
                        // Removing duplicate and unnecessary points can drop the contour below
                        // three points; it is then rejected.
                        edg.RemoveDuplicates();
                        edg.RemoveUnnecessaryPoints();

                        if (edg.PointCount > 2)
                        {
                            edg.Closed = true;
                            return edg;
                        }
                    }
                }

                return null;
            }
            catch (Exception e)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, e, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Walks the walking line segments from the start and collects them up to the cut at
        /// +offset. Example: points A, B, C, D with the cut crossing B-C at P give A-B and B-P;
        /// with no crossing, every segment is returned.
        /// </summary>
        Line2List GetSolidLines(StairCurve curve)
        {
            try
            {
                double offset = 0.05;

                if (StairViewProperties != null)
                {
                    offset = StairViewProperties.StairCutDistance / 2;
                }

                Line2List cp = new Line2List();

                Line2 drawLine = CreateCutLine(offset);

                Poly2 edg = curve.GetPointsXY();

                for (int i = 1; i < edg.Points.Count; i++)
                {
                    Line2 cutLine = new Line2(edg.Points[i - 1], edg.Points[i]);

                    Vector2 pt = new Vector2();
                    // pt receives the intersection of the segment's line with the cut line;
                    // whether it lies within the segment is tested next.
                    cutLine.IntersectLine(drawLine, pt);

                    if (cutLine.OnLineSegment(pt, 0.0001))
                    {
                        int ip = cp.Add(new Line2(cutLine.p1, pt));
                        // Stops at the first crossing, so later segments belong to the part after
                        // the cut.
                        break;
                    }
                    else
                    {
                        int ip = cp.Add(new Line2(cutLine.p1, cutLine.p2));
                    }
                }

                return cp;
            }
            catch (Exception e)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, e, LoggingType.Error);
                // Returns null on failure; GetAllSides would then fail on the foreach and log
                // through its own catch.
                return null;
            }
        }

        // Dashed Lines 
        Line2List GetDashLines(StairCurve curve)
        {
            try
            {
                double offset = 0.05;

                if (StairViewProperties != null)
                {
                    offset = StairViewProperties.StairCutDistance / 2;
                }

                Line2List dash = new Line2List();

                // Becomes true at the first crossing; later crossings of the cut line do not start
                // a new partial segment.
                bool first = false;

                Line2 drawLine = CreateCutLine(-offset);

                Poly2 edg = curve.GetPointsXY();
                for (int i = 1; i < edg.Points.Count; i++)
                {
                    Line2 cutLine = new Line2(edg.Points[i - 1], edg.Points[i]);

                    Vector2 pt = new Vector2();
                    cutLine.IntersectLine(drawLine, pt);

                    if (cutLine.OnLineSegment(pt, 0.0001) && !first)
                    {
                        int ip = dash.Add(new Line2(pt, cutLine.p2));
                        first = true;
                    }
                    else if (first)
                    {
                        int ip = dash.Add(new Line2(cutLine.p1, cutLine.p2));
                    }
                }
                return dash;
            }
            catch (Exception e)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, e, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Uses only the last two walking line points, so the arrowhead points along the final
        /// segment; with fewer than two points or on failure an empty Poly3 is returned.
        /// </summary>
        private Poly3 GetPoly3(StaircaseBase stair)
        {
            try
            {
                Poly2 v2 = stair.CurveWalkingLine.GetPointsXY();
                if (v2 != null)
                {
                    if (v2.PointCount >= 2)
                    {
                        int c = v2.Points.Count - 1;
                        int l = v2.Points.Count - 2;

                        double x1 = v2.Points[l].x;
                        double y1 = v2.Points[l].y;

                        double xc = v2.Points[c].x;
                        double yc = v2.Points[c].y;

                        Vector3 v31 = new Vector3(x1, y1, 0);
                        Vector3 v32 = new Vector3(xc, yc, 0);

                        return GetArrowWalkingline(v31, v32);
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, Messages.nStairReplacemendCalc, e, LoggingType.Error);
            }
            return new Poly3();
        }

        /// <summary>
        /// Builds a closed triangle in a local frame made from the two points, then maps it back
        /// with that frame.
        /// </summary>
        private Poly3 GetArrowWalkingline(Vector3 pt1, Vector3 pt2)
        {
	        try
	        {

                double width = 0.25;
                double length = 0.5;

                if (StairViewProperties != null)
                {
                    // StairArrowWidth is the full base width, so half of it goes to each side of
                    // the axis.
                    width = StairViewProperties.StairArrowWidth * 0.5;
                    length = StairViewProperties.StairArrowLength;
                }
                
                Poly3 poly = new Poly3();
                Matrix34 mx = Matrix34.FromTwoPoints(pt1, pt2);

                double distance = pt1.GetDistanceTo(pt2);

                int sibling;

                // Local points: the tip at x = distance and two base corners at x = distance -
                // length, y = ±width. Example: distance 2, length 0.5, width 0.25 give (2, 0),
                // (1.5, 0.25) and (1.5, -0.25).
                poly.Points.Add(mx.MultPoint(new Vector3(distance, 0, 0)));
                poly.Points.Add(mx.MultPoint(new Vector3(distance - length, width, 0)));
                sibling = poly.Points.Add(mx.MultPoint(new Vector3(distance - length, -width, 0)));

                poly.Closed = true;

                return poly;
	        }
	        catch 
	        {
		        // Unlike the other methods, failures here are not logged; an empty polygon is
		        // returned.
		        return new Poly3();
	        }
        }
    }
}
