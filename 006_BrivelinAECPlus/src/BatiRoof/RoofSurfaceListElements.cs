/*
 * Builds, for each story, a list of roof and dormer surface records, each with area figures and
 * small preview images. GetRoofSurfaceList walks every roof in the supplied collection and its
 * dormers, and hands each one to ComputeRoofSurfaces. It then groups the roof records by story
 * name into the field _listStories. For each non-verge roof surface, ComputeRoofSurfaces pairs the
 * surface's own area with the areas of its parts inside and outside the story outline;
 * ComputeSurfaces finds those parts by 2D clipping in ComputePolys and lifts them back onto the
 * roof plane. These part lists are matched to roof surfaces by position, so every list must keep
 * one entry per roof polygon, in the order GetRoofPolygons returns them. Most steps log a failure
 * and return an empty list, zero or null instead of throwing.
 */
using System;
using System.Text;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;

using Brivelin.PrilaZo;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;

using Brivelin.AECPlus.Elements.Roof;


namespace Brivelin.AECPlus.BatiRoof
{
    /// <summary>
    /// Works on the roof collection given at construction; GetRoofSurfaceList produces every
    /// result.
    /// </summary>
    public class RoofSurfaceListElements
    {
        /// <summary>
        /// GetRoofSurfaceList casts each item to BaseRoofShape in its foreach, so any other item
        /// type throws there, and the outer catch turns that into an empty result.
        /// </summary>
        private BaseObjectCollList _roofCollection;
        /// <summary>
        /// GetRoofSurfaceList adds to this field and returns the field itself, so the caller
        /// receives the same list instance this object holds.
        /// </summary>
        private List<ValueSurStory> _listStories = new List<ValueSurStory>();
        public RoofSurfaceListElements(BaseObjectCollList roofCollection)
        {
            _roofCollection = roofCollection;
        }

        /// <summary>
        /// Roofs are numbered by their position in the collection. Dormers are numbered by their
        /// position among the dormers of their own roof, so dormer names restart at 1 under each
        /// roof. Any exception is logged and yields a new empty list.
        /// </summary>
        public List<ValueSurStory> GetRoofSurfaceList()
        {
            try
            {
                ArrayList listAllSurfaces = new ArrayList();

                // nStory counts roofs, not stories; it only feeds the 1-based number in the roof's
                // display name.
                Int32 nStory = 0;
                foreach (BaseRoofShape roof in _roofCollection)
                {
                    int iR = listAllSurfaces.Add(ComputeRoofSurfaces(roof, nStory));
                    // Each dormer found under the roof is processed as its own record, placed
                    // straight after its roof in listAllSurfaces.
                    BaseObjectCollList listDormer = roof.FindChildren(typeof(BaseDormerShape), true);
                    int iD = 0;
                    foreach (BaseDormerShape dormer in listDormer)
                    {
                        int iDr = listAllSurfaces.Add(ComputeRoofSurfaces(dormer, iD));
                        iD++;
                    }

                    nStory++;
                }

                // First pass creates one story entry per distinct story name, in first-seen order;
                // IsExist prevents duplicates when several roofs share a story.
                foreach (ValueSurRoof valRoof in listAllSurfaces)
                {
                    ValueSurStory valStory = new ValueSurStory(valRoof.story);
                    if (!IsExist(_listStories, valStory.name))
                    {
                        _listStories.Add(valStory);
                    }
                }

                // Second pass attaches each roof record to the story whose name equals its story
                // string, keeping the order of listAllSurfaces. For example, roofs on stories "A",
                // "B", "A" give two stories, with A holding the first and third roofs.
                foreach (ValueSurStory valStory in _listStories)
                {
                    foreach (ValueSurRoof valRoof in listAllSurfaces)
                    {
                        if (valStory.name == valRoof.story)
                        {
                            valStory.roofs.Add(valRoof);
                        }
                    }
                }
                return _listStories;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Fatal);
                return new List<ValueSurStory>();
            }
        }

        /// <summary>
        /// Linear search by story name using ordinary string equality, so names that differ only in
        /// letter case count as different stories.
        /// </summary>
        private Boolean IsExist(List<ValueSurStory> list, String str)
        {
            foreach (ValueSurStory valStory in list)
            {
                if (valStory.name == str)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Builds the record for one roof or dormer: its display name, then one ValueSurCommon per
        /// non-verge surface with composite, inner and outer areas, hole records and preview
        /// images. num is a zero-based index shown as a 1-based number in the name. Any exception
        /// is logged and the method returns null.
        /// </summary>
        private ValueSurRoof ComputeRoofSurfaces(AECRoofElement roofElement, int num)
        {
            try
            {
                BaseDormerShape dormer = roofElement as BaseDormerShape;

                String strRoof = "";
                // The dormer test picks which resource string starts the name; num 0 gives that
                // text, a blank, then "1".
                if (dormer != null) strRoof = ResourceHelper.GetString(StringCode.SL_RegisterSurfaceDormerName) + StringCode.SL_Blank + (num + 1).ToString();
                else strRoof = ResourceHelper.GetString(StringCode.SL_RegisterSurfaceRoofName) + StringCode.SL_Blank + (num + 1).ToString();

                // The parent story's outline contours are the 2D region that splits each roof
                // surface into an inner part and an outer part.
                Poly2List outlineContours = roofElement.ParentStory.GetOutlineContours();

                ValueSurRoof valRoof = new ValueSurRoof(strRoof, roofElement.ParentStory.DialogTitle);

                // BASE returns a one-element list whose single entry is the whole Poly3List of
                // roof polygons, so geoPolys[0] holds every surface of this element.
                ArrayList geoPolys = ComputeSurfaces(roofElement, outlineContours, RoofSurfaceType.BASE);

                int surNumber = 0;
                // polyIndex advances for every surface, verges included, because the REDUCED and
                // INCREASED lists hold one entry per roof polygon in the same order. surNumber
                // counts only listed surfaces, so the names stay consecutive. For example,
                // surfaces [verge, S, T] give S polyIndex 1 and name 1, and T polyIndex 2 and name
                // 2.
                int polyIndex = -1;
                foreach (GarmeZo.GarmeZoSurface surface in (Poly3List)geoPolys[0])
                {
                    polyIndex++;
                    // Verge surfaces get no record and no number.
                    if (!surface.Crease.IsVerge)
                    {
                        // Both clipped lists are indexed with polyIndex. An entry is null when the
                        // clipping for that roof polygon failed; the helpers below turn a null
                        // entry into zero area or an empty polygon list.
                        ArrayList listReduceHoles = ComputeSurfaces(roofElement, outlineContours, RoofSurfaceType.REDUCED);
                        ArrayList listIncreaseHoles = ComputeSurfaces(roofElement, outlineContours, RoofSurfaceType.INCREASED);
                        String strSur = "";
                        if (dormer != null) strSur = ResourceHelper.GetString(StringCode.SL_RegisterSurfaceDormerSurfaceName) + StringCode.SL_Blank + (surNumber + 1).ToString();
                        else strSur = ResourceHelper.GetString(StringCode.SL_RegisterSurfaceRoofSurfaceName) + StringCode.SL_Blank + (surNumber + 1).ToString();
                        ValueSurCommon valSurface = new ValueSurCommon(strSur);
                        // Composite area is the surface's own area. Inner area is the summed area
                        // of its pieces inside the story outline, and outer area is the summed
                        // area of its pieces outside it.
                        valSurface.valCompArea = surface.Area;
                        valSurface.valInnrArea = ComputeSurfaceArea((Poly3List)listReduceHoles[polyIndex]);
                        valSurface.valOutrArea = ComputeSurfaceArea((Poly3List)listIncreaseHoles[polyIndex]);
                        valSurface.parent = strRoof;

                        // Main view: all surfaces of the element, flattened to 2D, in light grey
                        // with a grey boundary, plus this surface appended with its first point
                        // tagged red.
                        Poly2List combinePolysMainView = ConvertToPoly2List(ConvertToPoly2List((Poly3List)geoPolys[0]), Color.LightGray, Color.Gray);
                        Poly2 geoPoly = new Poly2(surface);
                        geoPoly.Points[0].Tag = Color.Red;
                        int gPoly = combinePolysMainView.Add(geoPoly);

                        // Each preview is drawn at 64 by 64 and passed to the matching Bitmap
                        // method of the record. ConvertToPoly2List places the colours as tags on
                        // the first two points of each polygon.
                        Bitmap bptMainView = RoofSurfaceListData.DrawIt(combinePolysMainView, Color.Transparent, 64, 64);
                        Bitmap bpCompArea = valSurface.BitmapMainView(bptMainView);

                        // Top view holds only this surface and passes Red rather than Transparent
                        // as the colour argument to DrawIt.
                        Poly2List combinePolysTopView = new Poly2List();
                        int gPolyTopView = combinePolysTopView.Add(new Poly2(surface));

                        Bitmap bptTopView = RoofSurfaceListData.DrawIt(combinePolysTopView, Color.Red, 64, 64);
                        Bitmap bpCompAreaFigure = valSurface.BitmapCompArea(bptTopView);
                        Poly2List innrPolys = ConvertToPoly2List((Poly3List)listReduceHoles[polyIndex]);
                        Poly2List outrPolys = ConvertToPoly2List((Poly3List)listIncreaseHoles[polyIndex]);

                        // Outer-area image: inner pieces in white with a dark grey boundary, and
                        // outer pieces in light sky blue. The two-argument overload leaves the
                        // outer pieces' boundary tag unset.
                        Poly2List combinePolysOutr = ConvertToPoly2List(innrPolys, Color.White, Color.DarkGray);
                        combinePolysOutr.AddRange(ConvertToPoly2List(outrPolys, Color.LightSkyBlue));

                        Bitmap bptOutr = RoofSurfaceListData.DrawIt(combinePolysOutr, Color.Transparent, 64, 64);
                        Bitmap bpOutrArea = valSurface.BitmapOutrArea(bptOutr);

                        // Inner-area image reverses the roles: outer pieces in white with a dark
                        // grey boundary, and inner pieces in chartreuse.
                        Poly2List combinePolysInner = ConvertToPoly2List(outrPolys, Color.White, Color.DarkGray);
                        combinePolysInner.AddRange(ConvertToPoly2List(innrPolys, Color.Chartreuse));

                        Bitmap bptInner = RoofSurfaceListData.DrawIt(combinePolysInner, Color.Transparent, 64, 64);
                        Bitmap bpInnrArea = valSurface.BitmapInnrArea(bptInner);
                        // iHole numbers every hole of the surface; ComputeHoleArea matches this
                        // number against the tag stored on the clipped holes.
                        if (surface.Holes != null)
                        {
                            int iHole = 0;
                            foreach (GarmeZo.GarmeZoSurface surHole in surface.Holes)
                            {
                                String strHole = ResourceHelper.GetString(StringCode.SL_RegisterSurfaceHoleName) + StringCode.SL_Blank + (iHole + 1).ToString();

                                ValueSurHole valHole = new ValueSurHole(strHole);

                                valHole.valCompArea = surHole.Area;
                                // That tag holds the hole's position among the surface's holes
                                // that keep more than two projected points, so the numbers line up
                                // while no hole is dropped by that filter.
                                valHole.valInnrArea = ComputeHoleArea((Poly3List)listReduceHoles[polyIndex], iHole);
                                valHole.valOutrArea = ComputeHoleArea((Poly3List)listIncreaseHoles[polyIndex], iHole);
                                valHole.parent = strSur;

                                Poly2List geoPoly2List = new Poly2List();
                                int surHolePoly = geoPoly2List.Add(new Poly2(surHole));
                                // Hole main view: all surfaces in grey, the owning surface in
                                // light coral, and the hole itself appended in red.
                                Poly2List combinePolysMainViewHole = ConvertToPoly2List(ConvertToPoly2List((Poly3List)geoPolys[0]), Color.LightGray, Color.Gray);
                                Poly2 geoPolyHole = new Poly2(surface);
                                geoPolyHole.Points[0].Tag = Color.LightCoral;
                                int gPolyHole = combinePolysMainViewHole.Add(geoPolyHole);

                                Poly2List combinePolysMainH = new Poly2List(combinePolysMainViewHole);
                                combinePolysMainH.AddRange(ConvertToPoly2List(geoPoly2List, Color.Red));

                                Bitmap bptMainViewHole = RoofSurfaceListData.DrawIt(combinePolysMainH, Color.Transparent, 64, 64);
                                Bitmap bpCompAreaHole = valHole.BitmapMainView(bptMainViewHole);
                                Poly2List combinePolysTopViewHole = new Poly2List();
                                // Hole top view: the owning surface recoloured light grey, with
                                // the hole in red.
                                combinePolysTopViewHole.AddRange(ConvertToPoly2List(combinePolysTopView, Color.LightGray));
                                combinePolysTopViewHole.AddRange(ConvertToPoly2List(geoPoly2List, Color.Red));

                                Bitmap bptTopViewHole = RoofSurfaceListData.DrawIt(combinePolysTopViewHole, Color.Transparent, 64, 64);
                                Bitmap bpCompAreaFigureHole = valHole.BitmapCompArea(bptTopViewHole);

                                // Outer and inner hole images are made only when pieces exist on
                                // that side. The hole is intersected with those pieces, so only
                                // its share on that side is tagged red.
                                if (outrPolys != null)
                                {
                                    if (outrPolys.Count > 0)
                                    {
                                        Poly2List combineOutPoly = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, new Poly2Ex(geoPoly2List), outrPolys);

                                        Poly2List combinePolysHoleOutr = new Poly2List(ConvertToPoly2List(outrPolys, Color.White, Color.DarkGray));
                                        combinePolysHoleOutr.AddRange(ConvertToPoly2List(combineOutPoly, Color.Red));

                                        Bitmap bptOuterHole = RoofSurfaceListData.DrawIt(combinePolysHoleOutr, Color.Transparent, 64, 64);
                                        Bitmap bpOutrAreaHole = valHole.BitmapOutrArea(bptOuterHole);
                                    }
                                }
                                if (innrPolys != null)
                                {
                                    if (innrPolys.Count > 0)
                                    {
                                        Poly2List combineInnPoly = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, new Poly2Ex(geoPoly2List), innrPolys);

                                        Poly2List combinePolysHoleInner = new Poly2List(ConvertToPoly2List(innrPolys, Color.White, Color.DarkGray));
                                        combinePolysHoleInner.AddRange(ConvertToPoly2List(combineInnPoly, Color.Red));

                                        Bitmap bptInnerHole = RoofSurfaceListData.DrawIt(combinePolysHoleInner, Color.Transparent, 64, 64);
                                        Bitmap bpInnrAreaHole = valHole.BitmapInnrArea(bptInnerHole);
                                    }
                                }
                                // The hole record is added whether or not its outer and inner
                                // images were made.
                                valSurface.holes.Add(valHole);
                                iHole++;
                            }
                        }
                        valRoof.surfaces.Add(valSurface);
                        surNumber++;
                    }
                }
                return valRoof;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// Sums the Poly3 areas; a null list, as stored when clipping failed, gives 0. For example,
        /// pieces of 12.5 and 7.5 give 20.
        /// </summary>
        private double ComputeSurfaceArea(Poly3List listPoly3)
        {
            try
            {
                if (listPoly3 == null) return 0;

                double nArea = 0;
                foreach (Poly3 poly in listPoly3)
                {
                    nArea += poly.Area;
                }
                return nArea;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Fatal);
                return 0;
            }
        }

        /// <summary>
        /// Sums the hole areas, across every piece, whose first-point tag equals num when both are
        /// compared as text. For example, hole 1 clipped into two pieces with holes of 0.4 and 0.6
        /// gives 1.0 for num 1.
        /// </summary>
        private double ComputeHoleArea(Poly3List listPoly3, int num)
        {
            try
            {
                if (listPoly3 == null) return 0;

                double nArea = 0;
                foreach (GarmeZo.GarmeZoSurface roofSur in listPoly3)
                {
                    if (roofSur.Holes != null)
                    {
                        foreach (GarmeZo.GarmeZoSurface surHole in roofSur.Holes)
                        {
                            if (surHole[0].Tag.ToString() == num.ToString())
                            {
                                nArea += surHole.Area;
                            }
                        }
                    }
                }
                return nArea;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Fatal);
                return 0;
            }
        }

        /// <summary>
        /// Flattens each Poly3 to a Poly2 using the Poly2 constructor; a null input returns null,
        /// not an empty list.
        /// </summary>
        private Poly2List ConvertToPoly2List(Poly3List poly3List)
        {
            if (poly3List == null) return null;
            Poly2List poly2List = new Poly2List();
            foreach (Poly3 poly3 in poly3List)
            {
                int surface = poly2List.Add(new Poly2(poly3));
            }
            return poly2List;
        }

        /// <summary>
        /// Passes Black as the boundary colour, which the three-argument overload treats as "no
        /// boundary colour".
        /// </summary>
        private Poly2List ConvertToPoly2List(Poly2List lstPoly, Color clr)
        {
            return ConvertToPoly2List(lstPoly, clr, Color.Black);
        }

        /// <summary>
        /// Builds a new Poly2List from the input, tags each polygon's first point with clr and,
        /// unless clrB is Black, tags its second point with clrB. A null input gives an empty list.
        /// An exception, such as a polygon with fewer than two points when clrB is not Black, gives
        /// null. Because Black marks "no boundary", a black boundary cannot be requested.
        /// </summary>
        private Poly2List ConvertToPoly2List(Poly2List lstPoly, Color clr, Color clrB)
        {
            try
            {
                if (lstPoly == null) return new Poly2List();

                Poly2List nPolys = new Poly2List(lstPoly);
                foreach (Poly2 nPoly in nPolys)
                {
                    nPoly.Points[0].Tag = clr;
                    // Boundary Figure Color
                    if (clrB != Color.Black)
                    {
                        nPoly.Points[1].Tag = clrB;
                    }
                }
                return nPolys;

            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// The shape of the result depends on tSurf. BASE holds one entry: the whole roof polygon
        /// list. REDUCED and INCREASED hold one Poly3List per roof polygon, in the same order,
        /// containing the polygon's pieces inside or outside pBig. An entry can be null when that
        /// polygon's computation failed. An unknown type or an exception returns null.
        /// </summary>
        private ArrayList ComputeSurfaces(AECRoofElement roofElement, Poly2List pBig, RoofSurfaceType tSurf)
        {
            try
            {
                ArrayList listPolys = new ArrayList();
                Poly3List roofSurfaces = roofElement.GetRoofPolygons(roofElement.Roof);

                switch (tSurf)
                {
                    case RoofSurfaceType.BASE:
                        {
                            int iList = listPolys.Add(roofSurfaces);
                            break;
                        }
                    case RoofSurfaceType.REDUCED:
                        {
                            // Each roof polygon is cast to GarmeZoSurface, because its crease and
                            // holes are needed for the clipping.
                            foreach (GarmeZo.GarmeZoSurface surr in roofSurfaces)
                            {
                                Poly3List pList_B = ComputeIntersectionPolys(pBig, surr);

                                // Pieces with fewer than three points are removed before the list
                                // is stored.
                                PurifyingPoly3List(pList_B);
                                listPolys.Add(pList_B);
                            }
                            break;
                        }
                    case RoofSurfaceType.INCREASED:
                        {
                            foreach (GarmeZo.GarmeZoSurface surr in roofSurfaces)
                            {
                                Poly3List pList_A = ComputeDifferencePolys(pBig, surr);

                                PurifyingPoly3List(pList_A);
                                int iList_A = listPolys.Add(pList_A);
                            }
                            break;
                        }
                    default:
                        {
                            return null;
                        }
                }
                return listPolys;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// Removes polygons with fewer than three points from the list in place. They are collected
        /// first and removed afterwards, because removing items from the list being enumerated
        /// would break the enumeration. A null list is ignored.
        /// </summary>
        private void PurifyingPoly3List(Poly3List list)
        {
            if (list != null)
            {
                Poly3List error = new Poly3List();
                foreach (Poly3 poly in list)
                {
                    if (poly.PointCount < 3)
                    {
                        int hError = error.Add(poly);
                    }
                }
                foreach (Poly3 poly in error)
                {
                    list.Remove(poly);
                }
            }
        }

        /// <summary>
        /// Returns the parts of the roof surface whose footprint lies inside pBig, lifted back onto
        /// the roof plane, each carrying the roof's holes clipped to that part. Returns null on
        /// exception.
        /// </summary>
        private Poly3List ComputeIntersectionPolys(Poly2List pBig, GarmeZo.GarmeZoSurface pRoof)
        {
            try
            {
                Poly3List poly3List = new Poly3List();
                // The roof plane takes the crease matrix origin as its point and the matrix
                // applied to the Z axis, left unnormalized, as its normal.
                Matrix34 pRotationArround = pRoof.Crease.ComputeMatrix();

                PlanePN pRoofPlane = new PlanePN(pRotationArround.Origin, pRotationArround.MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0)));
                // The footprint is the roof outline with z dropped.
                Poly2 pRoofPoly = ConvertToPoly2(pRoof);

                foreach (Poly2 poly in ComputePolys(RoofSurfaceType.REDUCED, pRoofPoly, pBig))
                {
                    GarmeZo.GarmeZoSurface pSurface = new GarmeZo.GarmeZoSurface();
                    foreach (Vector2 vt in poly.Points)
                    {
                        // Each 2D vertex is lifted to 3D with PiercingVertialWidthPlane against
                        // the roof plane, so the pieces carry roof-plane coordinates.
                        int error = pSurface.Points.Add(Vector3.PiercingVertialWidthPlane(new Vector3(vt), pRoofPlane.Point, pRoofPlane.Normal));
                    }

                    // Holes are projected to 2D, and holes with fewer than three points are left
                    // out of holeList.
                    if (pRoof.Holes != null)
                    {
                        Poly2List holeList = new Poly2List();
                        foreach (GarmeZo.GarmeZoSurface hole in pRoof.Holes)
                        {
                            Poly2 holePoly2 = ConvertToPoly2(hole);
                            if (holePoly2 != null)
                            {
                                if (holePoly2.Points.Count > 2)
                                {
                                    int iHole = holeList.Add(holePoly2);
                                }
                            }
                        }

                        // nIndex counts holeList entries and also advances when clipping returns
                        // null, so each tag equals the hole's position in holeList, which
                        // ComputeHoleArea reads.
                        int nIndex = 0;
                        foreach (Poly2 poly2 in holeList)
                        {
                            Poly2List combinePolys = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, poly, poly2);

                            if (combinePolys == null)
                            {
                                nIndex++;
                                continue;
                            }

                            GarmeZo.GarmeZoSurface pHole = new GarmeZo.GarmeZoSurface();
                            // All points of all clipped pieces go into one hole surface in
                            // sequence, so a hole split into several pieces is stored as a single
                            // point list.
                            foreach (Poly2 onePoly in combinePolys)
                            {
                                foreach (Vector2 vt in onePoly.Points)
                                {
                                    int error = pHole.Points.Add(Vector3.PiercingVertialWidthPlane(new Vector3(vt), pRoofPlane.Point, pRoofPlane.Normal));
                                }
                            }
                            // The index is stored as the tag of the hole's first point.
                            pHole[0].Tag = nIndex;
                            pSurface.AddHole(pHole);
                            nIndex++;
                        }
                    }
                    int surface = poly3List.Add(pSurface);
                }
                return poly3List;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// Mirrors ComputeIntersectionPolys but keeps the footprint parts outside pBig. Holes are
        /// still intersected with each outer part, so each part carries only its share of every
        /// hole.
        /// </summary>
        private Poly3List ComputeDifferencePolys(Poly2List pBig, GarmeZo.GarmeZoSurface pRoof)
        {
            try
            {
                Poly3List poly3List = new Poly3List();
                Matrix34 pRotationArround = pRoof.Crease.ComputeMatrix();

                PlanePN pRoofPlane = new PlanePN(pRotationArround.Origin, pRotationArround.MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0)));
                Poly2 pRoofPoly = ConvertToPoly2(pRoof);

                foreach (Poly2 poly in ComputePolys(RoofSurfaceType.INCREASED, pRoofPoly, pBig))
                {
                    GarmeZo.GarmeZoSurface pSurface = new GarmeZo.GarmeZoSurface();
                    foreach (Vector2 vt in poly.Points)
                    {
                        pSurface.Points.Add(Vector3.PiercingVertialWidthPlane(new Vector3(vt), pRoofPlane.Point, pRoofPlane.Normal));
                    }

                    if (pRoof.Holes != null)
                    {
                        Poly2List holeList = new Poly2List();
                        foreach (GarmeZo.GarmeZoSurface hole in pRoof.Holes)
                        {
                            Poly2 holePoly2 = ConvertToPoly2(hole);
                            if (holePoly2 != null)
                            {
                                if (holePoly2.Points.Count > 2)
                                {
                                    int iHole = holeList.Add(holePoly2);
                                }
                            }
                        }

                        int nIndex = 0;
                        foreach (Poly2 poly2 in holeList)
                        {
                            Poly2List combinePolys = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, poly, poly2);

                            if (combinePolys == null)
                            {
                                nIndex++;
                                continue;
                            }

                            GarmeZo.GarmeZoSurface pHole = new GarmeZo.GarmeZoSurface();
                            foreach (Poly2 onePoly in combinePolys)
                            {
                                foreach (Vector2 vt in onePoly.Points)
                                {
                                    pHole.Points.Add(Vector3.PiercingVertialWidthPlane(new Vector3(vt), pRoofPlane.Point, pRoofPlane.Normal));
                                }
                            }
                            pHole[0].Tag = nIndex;
                            pSurface.AddHole(pHole);
                            nIndex++;
                        }
                    }
                    int iList = poly3List.Add(pSurface);
                }
                return poly3List;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// Drops the z coordinate of each point; there is no null check, so callers must pass a
        /// polygon.
        /// </summary>
        private Poly2 ConvertToPoly2(Poly3 poly3)
        {
            Poly2 pNPoly = new Poly2();
            foreach (Vector3 vt in poly3.Points)
            {
                pNPoly.Points.Add(new Vector2(vt.x, vt.y));
            }
            return pNPoly;
        }

        /// <summary>
        /// Clips one polygon against a list: REDUCED keeps the intersection, INCREASED keeps the
        /// difference, and BASE gives an empty list. An empty polygon or empty list also gives an
        /// empty result, so INCREASED with an empty outline returns nothing rather than the whole
        /// roof. Any null input ends with an empty list, either through the early return or through
        /// the catch. For example, a 10 by 6 footprint with 8 by 6 of it inside the outline gives
        /// an 8 by 6 piece (area 48) for REDUCED and a 2 by 6 piece (area 12) for INCREASED.
        /// </summary>
        private Poly2List ComputePolys(RoofSurfaceType type, Poly2 pPoly, Poly2List pList)
        {
            Poly2List listPolys = new Poly2List();

            if (pPoly == null)
            {
                if (pList == null)
                {
                    return listPolys;
                }
            }

            try
            {
                switch (type)
                {
                    case RoofSurfaceType.BASE:
                        {
                            break;
                        }
                    case RoofSurfaceType.REDUCED:
                        {
                            if (pPoly.PointCount > 0)
                            {
                                if (pList.Count > 0)
                                {
                                    // Poly2Ex wraps the roof polygon as the subject of the clip; a
                                    // null clip result counts as no pieces.
                                    Poly2List polys = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, new Poly2Ex(pPoly), pList);
                                    if (polys != null)
                                    {
                                        listPolys.AddRange(polys);
                                    }
                                }
                            }
                            break;
                        }
                    case RoofSurfaceType.INCREASED:
                        {
                            if (pPoly.PointCount > 0)
                            {
                                if (pList.Count > 0)
                                {
                                    // Difference keeps the parts of the roof footprint that no
                                    // outline contour covers.
                                    Poly2List polys = Poly2Clipper.Clip(Poly2Clipper.OperationType.Difference, new Poly2Ex(pPoly), pList);
                                    if (polys != null)
                                    {
                                        listPolys.AddRange(polys);
                                    }
                                }
                            }
                            break;
                        }
                }
                return listPolys;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Fatal);
                return listPolys;
            }
        }
    }
}
