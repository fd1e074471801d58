/*
 * Builds roof surface reports and renders polygon lists to bitmaps. For each roof in the roof
 * collection, and then for each dormer found under it, three result lists are computed: gross, net
 * and ideal. Gross is the raw roof polygons. Net and ideal flatten each roof surface to XY and
 * intersect it with, or subtract it from, the storey outlines (or, for a dormer, its base
 * polygon). The remaining pieces and their clipped holes are then lifted back onto the surface
 * plane. The results are packed into DrawData entries for an optional preview dialog. The same
 * class also acts as dialog data: it adds its pages to a dialog tree, copies values and delegates
 * defaults and serialization to ReportData.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Export;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.AECPlus.Elements;
using Brivelin.CyAEC.Elements.Openings;

using GarmeZo;
using GarmeZo.Parameteric.Partitions;

namespace Brivelin.AECPlus.BatiRoof
{
	/// <summary>
	/// Report dialog data holding the roofs and storeys to evaluate. Serialization state beyond
	/// what ReportData stores is not added by this class.
	/// </summary>
	[Serializable]
	public class RoofSurfaceListData : ReportData, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		/// <summary>
		/// Roofs to report on. CreateRoofSurfaceList casts every entry to BaseRoofShape, so an
		/// entry of another type raises an exception and ends the run with false.
		/// </summary>
		BaseObjectCollList mRoofCollection = new BaseObjectCollList();

        /// <summary>
        /// Storeys kept next to the roofs and exposed through StoryCollection. The surface
        /// calculation itself takes the outlines from each roof's ParentStory.
        /// </summary>
        BaseObjectCollList mStoryCollection = new BaseObjectCollList();
		//
		// ==================================================================================================================
		#region > Constructors <

		public RoofSurfaceListData()
		{
			// Load anything stored in the defaults
			CyDialogDefaultsEventArgs eventArgs = new CyDialogDefaultsEventArgs();
			// The category is looked up under the name GlobalConfig derives for this object's
			// default dialog data. ReadDefaults then hands it to the base class.
			eventArgs.ConfigCategory = GlobalConfig.Categories[GlobalConfig.GetCategoryName(CyConfigCategoryType.DefaultDialogData, this)];
			bool result = ReadDefaults(eventArgs);
		} // Constructor
		//
		public RoofSurfaceListData(RoofSurfaceListData source)
		{
			// A null source is rejected before anything is read; otherwise all values are taken
			// over from the source through CopyValuesFrom.
			if (source == null) throw new BaseArgumentNullException("source", "RoofSurfaceListData#Copy_Constructor");
			CopyValuesFrom(source);
		} // Constructor
		//
		protected RoofSurfaceListData(SerializationInfo info, StreamingContext context) : base(info, context) 
		{}
		#endregion
		// ==================================================================================================================
		//
		public static new RoofSurfaceListData Empty = new RoofSurfaceListData();

        /// <summary>
        /// Walks every roof and its dormers, computing gross, net and ideal surface lists for each
        /// one into DrawData entries, in order: roof, then its dormers, then the next roof. When
        /// preview is true, the entries are shown modally. Returns false if any step throws; the
        /// exception is logged, not rethrown.
        /// </summary>
        public bool CreateRoofSurfaceList(bool preview)
        {
            try
            {
                ArrayList drawDatas = new ArrayList();

                int nCount = 1;
                // Each entry is cast to BaseRoofShape in the foreach; a different element type
                // throws and lands in the catch below.
                foreach (BaseRoofShape aRoof in mRoofCollection)
                {
                    // Roofs are numbered from 1 in collection order, so the third roof gets the
                    // resource text followed by two spaces and "3". This title later becomes the
                    // MasterID of that roof's dormers.
                    string title = ResourceHelper.GetString(202424) + "  " + nCount.ToString();
                    DrawData roofDrawData = new DrawData(title, aRoof.ParentStory.DialogTitle, false);
                    // Storey outlines are the clip region for the roof surfaces: net keeps the
                    // parts inside them, ideal keeps the parts outside.
                    Poly2List outlines = aRoof.ParentStory.GetOutlineContours();

                    // Each area type calls CalcRoofSurfaceValues separately, so the roof polygons
                    // are fetched three times per element. Any of the three lists is null if its
                    // calculation failed.
                    roofDrawData.surValues = CalcRoofSurfaceValues(aRoof, outlines, eAreaType.bruto);
                    roofDrawData.nsurValues = CalcRoofSurfaceValues(aRoof, outlines, eAreaType.net);
                    roofDrawData.idealsurValues = CalcRoofSurfaceValues(aRoof, outlines, eAreaType.ideal);
                    int nRoffAdd = drawDatas.Add(roofDrawData);


                    // Dormer numbering restarts at 1 for every roof, because nCount2 is reset
                    // here.
                    BaseObjectCollList dormerCollection = aRoof.FindChildren(typeof(BaseDormerShape), true);
                    int nCount2 = 1;
                    Poly2List roofOutlines = outlines;
                    foreach (BaseDormerShape dorm in dormerCollection)
                    {
                        // Restores the roof's storey outlines before each dormer. Without this, a
                        // dormer with no base polygon would be clipped by the previous dormer's
                        // base polygon.
                        outlines = roofOutlines;

                        DrawData dormerDrawData = new DrawData(ResourceHelper.GetString(200520) + "  " + nCount2.ToString(),
                                                               dorm.ParentStory.DialogTitle, true);

                        
                        // The dormer's base polygon replaces the storey outlines as the clip
                        // region, which drops any holes. If there is no base polygon, the
                        // storey outlines of the roof are used.
                        Poly3List basepoly = dorm.GetBasePolygon(dorm.Roof,0);
                        // Each 3D base polygon is turned into a Poly2 by its constructor and
                        // becomes one clip contour.
                        if (basepoly != null)
                        {
                            // no holes included
                            outlines = new Poly2List();
                            foreach (Poly3 b in basepoly)
                            {
                                outlines.Add(new Poly2(b));
                            }
                        }
                        dormerDrawData.surValues = CalcRoofSurfaceValues(dorm, outlines, eAreaType.bruto);
                        dormerDrawData.nsurValues = CalcRoofSurfaceValues(dorm, outlines, eAreaType.net);
                        dormerDrawData.idealsurValues = CalcRoofSurfaceValues(dorm, outlines, eAreaType.ideal);

                        // Replaces the storey title passed to the constructor with the parent
                        // roof's title, linking the dormer entry to its roof. Roof entries keep
                        // the storey title as MasterID.
                        dormerDrawData.MasterID = title;
                        int nDormAdd = drawDatas.Add(dormerDrawData);
                        nCount2++;

                    }

                    nCount++;

                }
                // The dialog is modal, so Dispose runs only after the user closes it.
                if (preview)
                {
                    RoofSurfaceListPreviewDlg roofSurfacePrev = new RoofSurfaceListPreviewDlg(drawDatas);
                    roofSurfacePrev.ShowDialog();
                    roofSurfacePrev.Dispose();
                }
                return true;
            }
            catch (System.Exception ex)
            {
                // Only the stack trace is logged, not the exception message.
                Logging.Log(this, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Clips a roof polygon with the given clip polygons
        /// </summary>
        /// <param name="areaType">eAreaType</param>
        /// <param name="surfacePolygon">Poly2</param>
        /// <param name="clipPolygons">Poly2List</param>
        /// <returns>Poly2List</returns>
        internal Poly2List ClipRoofPolygon(eAreaType areaType, Poly2 surfacePolygon, Poly2List clipPolygons)
        {
            // Returns an empty list for the gross type and for any empty input, so callers can
            // always enumerate the result.
            Poly2List result = new Poly2List();
            // Only the case where both inputs are null is handled here. If just one is null, the
            // PointCount or Count access below throws, the catch logs it, and the empty list is
            // returned.
            if (surfacePolygon == null && clipPolygons == null) return result;
            try
            {
                // Ideal uses a difference, keeping the parts of the surface that lie outside every
                // clip polygon.
                if (areaType == eAreaType.ideal)
                {
                    if ((surfacePolygon.PointCount > 0) && (clipPolygons.Count > 0))
                    {
                        Poly2List clipped = Poly2Clipper.Clip(Poly2Clipper.OperationType.Difference, new Poly2Ex(surfacePolygon), clipPolygons);
                        if (clipped != null)
                        {
                            result.AddRange(clipped);
                        }
                    }
                }
                else if (areaType == eAreaType.net)
                {
                    // Net uses an intersection, keeping only the parts of the surface that lie
                    // inside the clip polygons.
                    if ((surfacePolygon.PointCount > 0) && (clipPolygons.Count > 0))
                    {
                        Poly2List clipped = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, new Poly2Ex(surfacePolygon), clipPolygons);
                        if (clipped != null)
                        {
                            result.AddRange(clipped);
                        }
                    }
                }
                // Any other area type, gross included, reaches this point with the list still
                // empty.
                return result;
            }
            catch (Exception ex)
            {
                Logging.Log((object)null, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return result;
            }
        }

        /// <summary>
        /// Surface values of a roof element for the given area type
        /// </summary>
        /// <param name="roofElement">AECRoofElement</param>
        /// <param name="outlines">Poly2List</param>
        /// <param name="areaType">eAreaType</param>
        /// <returns>ArrayList of Poly3List</returns>
        private ArrayList CalcRoofSurfaceValues(AECRoofElement roofElement, Poly2List outlines, eAreaType areaType)
        {
            // Returns an ArrayList whose layout depends on the type. For gross it holds a single
            // item, the whole Poly3List of roof polygons. For net and ideal it holds one Poly3List
            // of pieces per roof surface, in surface order. It returns null on an unknown type or
            // on any exception.
            try
            {
                ArrayList values = new ArrayList();
                Poly3List roofPolygons = roofElement.GetRoofPolygons(roofElement.Roof);
                switch (areaType)
                {
                    // Gross skips all clipping; the unmodified roof polygons are the result.
                    case eAreaType.bruto:
                        values.Add(roofPolygons);
                        return values;
                    case eAreaType.net:
                        // Each element of the roof polygons is cast to GarmeZoSurface, so another
                        // Poly3 type here throws and the method returns null.
                        foreach (GarmeZoSurface surface in roofPolygons)
                        {
                            // A surface whose calculation failed yields null.
                            // RemoveShortPoly3sFromList ignores null, so a null entry is added at
                            // that surface's position.
                            Poly3List pieces = CalNettoSurface(outlines, surface);
                            RemoveShortPoly3sFromList(pieces);
                            int netAdd = values.Add(pieces);
                        }
                        return values;
                    case eAreaType.ideal:
                        foreach (GarmeZoSurface surface in roofPolygons)
                        {
                            Poly3List pieces = CalIdealSurface(outlines, surface);
                            RemoveShortPoly3sFromList(pieces);
                            int idealAdd = values.Add(pieces);
                        }
                        return values;
                    default:
                        // Only the three known area types produce a list; anything else gives
                        // null.
                        return null;
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Net area: pieces of the surface inside the clip elements
        /// </summary>
        /// <param name="clipElements">Poly2List Clip Elements</param>
        /// <param name="surface">GarmeZoSurface Surface to resize</param>
        /// <returns>Poly3List surface pieces</returns>
        internal Poly3List CalNettoSurface(Poly2List clipElements, GarmeZoSurface surface)
        {
            try
            {
                Poly3List surfacePieces = new Poly3List();
                // The plane goes through the crease matrix origin, and its normal is that matrix's
                // local Z axis, left unnormalized. Clipped 2D points are later lifted back onto
                // this plane.
                Matrix34 cmatrix = surface.Crease.ComputeMatrix();

                PlanePN plane = new PlanePN(cmatrix.Origin, cmatrix.MultNormalNotNormalize(new Vector3(0, 0, 1)));
                // Z is dropped, so clipping happens on the surface's projection onto XY.
                Poly2 aPoly2Surface = GetPoly2FromPoly3(surface);

                // Each resulting 2D polygon becomes one piece of the net surface.
                IPoly2Enumerator poly2Enum = ClipRoofPolygon(eAreaType.net, aPoly2Surface, clipElements).GetEnumerator();
                while (poly2Enum.MoveNext())
                {
                    Poly2 o3 = poly2Enum.Current;
                    GarmeZoSurface piece = new GarmeZoSurface();

                    foreach (Vector2 aVector2 in o3.Points)
                    {
                        // Every clipped 2D vertex is mapped to a 3D point against the surface
                        // plane. Each edge gets an info object referring to the source surface.
                        Vector3 v = Vector3.PiercingVertialWidthPlane(new Vector3(aVector2), plane.Point, plane.Normal);
                        piece.Points.Add(new GarmeZoEdge(v.x, v.y, v.z, new GarmeZoEdgeInfo(surface)));
                    }

                    // Add holes to S as Poly2
                    if (surface.Holes != null)
                    {
                        // Holes with fewer than 3 points after flattening are left out before
                        // clipping, and the hole index in the tag below counts only the holes kept
                        // here.
                        Poly2List surfaceHoles = new Poly2List();
                        foreach (GarmeZoSurface roofHole in surface.Holes)
                        {
                            Poly2 surfaceHole = GetPoly2FromPoly3(roofHole);
                            if ((surfaceHole != null) && (surfaceHole.Points.Count > 2))
                            {
                                int aHoleAdd = surfaceHoles.Add(surfaceHole);
                            }
                        }

                        // Hole sind not allways on the same XY KS as Outline  
                        // Clip new Polys to get new polygons only inside the carrier 
                        // aka. outline
                        int nCounter = 0;
                        foreach (Poly2 hole in surfaceHoles)
                        {
                            // Clipping each hole against the current piece keeps only the part of
                            // the hole inside that piece. All polygons returned by one clip are
                            // appended into a single hole's point list.
                            Poly2List newHoles = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, o3, hole);
                            if (newHoles == null)
                            {
                                nCounter++;
                                continue;
                            }
                            GarmeZoSurface newHole = new GarmeZoSurface();
                            foreach (Poly2 poly2 in newHoles)
                            {
                                foreach (Vector2 v in poly2.Points)
                                {
                                    Vector3 aVector3 = Vector3.PiercingVertialWidthPlane(new Vector3(v), plane.Point, plane.Normal);
                                    newHole.Points.Add(new GarmeZoEdge(aVector3.x, aVector3.y, aVector3.z, new GarmeZoEdgeInfo(surface)));
                                }
                            }
                            // The tag on the first vertex holds the index of the hole in the
                            // filtered hole list; skipped holes still advance nCounter so indices
                            // stay aligned. If the clip returns an empty list, newHole has no
                            // points and no tag is set.
                            if (newHole.PointCount > 0) newHole[0].Tag = nCounter; // hole index
                            if ((newHole != null) && (newHole.PointCount > 2))
                            {
                                // Holes of 0.0001 square units or less are dropped as degenerate.
                                // For example, a 0.005 by 0.01 hole (area 0.00005) is not added.
                                if (newHole.Area > 0.0001)
                                {
                                    piece.AddHole(newHole);
                                }
                            }
                            /// counting overall holes
                            nCounter++;
                        }
                    }

                    if (piece != null)
                    {
                        // A piece is kept only with at least 3 points and an area above 0.0001,
                        // the same threshold used for its holes.
                        if ((piece.PointCount > 2) && (piece.Area > 0.0001))
                        {
                            int AddPieceOfSurface = surfacePieces.Add(piece);
                        }
                    }
                }
                return surfacePieces;
            }
            catch (Exception ex)
            {
                Logging.Log((object)null, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                // Null signals failure to CalcRoofSurfaceValues, which stores it as that surface's
                // entry.
                return null;
            }

        }

        /// <summary>
        /// Ideal area: pieces of the surface outside the clip elements
        /// </summary>
        /// <param name="clipElements">Poly2List Clip Elements</param>
        /// <param name="surface">GarmeZoSurface Surface to resize</param>
        /// <returns>Poly3List surface pieces</returns>
        internal Poly3List CalIdealSurface(Poly2List clipElements, GarmeZoSurface surface)
        {
            // Same steps as CalNettoSurface; the only difference is that the surface is clipped by
            // difference, so the pieces lie outside the clip elements. Holes are then clipped to
            // each remaining piece and projected onto the surface plane the same way.
            try
            {
                Poly3List surfacePieces = new Poly3List();
                Matrix34 cmatrix = surface.Crease.ComputeMatrix();

                PlanePN plane = new PlanePN(cmatrix.Origin, cmatrix.MultNormalNotNormalize(new Vector3(0, 0, 1)));
                Poly2 aPoly2Surface = GetPoly2FromPoly3(surface);
                // With empty clip elements the clip is skipped and no pieces are returned, so the
                // ideal list is empty rather than the whole surface.
                IPoly2Enumerator poly2Enum = ClipRoofPolygon(eAreaType.ideal, aPoly2Surface, clipElements).GetEnumerator();

                while (poly2Enum.MoveNext())
                {
                    Poly2 o3 = poly2Enum.Current;
                    GarmeZoSurface piece = new GarmeZoSurface();

                    foreach (Vector2 aVector2 in o3.Points)
                    {
                        Vector3 v = Vector3.PiercingVertialWidthPlane(new Vector3(aVector2), plane.Point, plane.Normal);
                        piece.Points.Add(new GarmeZoEdge(v.x, v.y, v.z, new GarmeZoEdgeInfo(surface)));
                    }

                    // Add holes to S as Poly2
                    if (surface.Holes != null)
                    {
                        Poly2List surfaceHoles = new Poly2List();
                        foreach (GarmeZoSurface roofHole in surface.Holes)
                        {
                            Poly2 surfaceHole = GetPoly2FromPoly3(roofHole);
                            if ((surfaceHole != null) && (surfaceHole.Points.Count > 2))
                            {
                                int aHoleAdd = surfaceHoles.Add(surfaceHole);
                            }
                        }
                        // Hole sind not allways on the same XY KS as Outline  
                        // Clip new Polys to get new polygons only inside the carrier 
                        // aka. outline
                        int nCounter = 0;
                        foreach (Poly2 hole in surfaceHoles)
                        {
                            // A null clip result still advances nCounter, keeping the tagged hole
                            // indices aligned with the filtered hole list.
                            Poly2List newHoles = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, o3, hole);
                            if (newHoles == null)
                            {
                                nCounter++;
                                continue;
                            }
                            GarmeZoSurface newHole = new GarmeZoSurface();
                            foreach (Poly2 poly2 in newHoles)
                            {
                                foreach (Vector2 v in poly2.Points)
                                {
                                    Vector3 aVector3 = Vector3.PiercingVertialWidthPlane(new Vector3(v), plane.Point, plane.Normal);
                                    newHole.Points.Add(new GarmeZoEdge(aVector3.x, aVector3.y, aVector3.z, new GarmeZoEdgeInfo(surface)));
                                }
                            }
                            if (newHole.PointCount > 0) newHole[0].Tag = nCounter; // hole index
                            if ((newHole != null) && (newHole.PointCount > 2))
                            {
                                if (newHole.Area > 0.0001)
                                {
                                    piece.AddHole(newHole);
                                }
                            }
                            /// counting overall holes
                            nCounter++;

                        }
                    }

                    if (piece != null)
                    {
                        // Pieces failing the point or 0.0001 area check are dropped, so a surface
                        // fully covered by the clip elements yields an empty list.
                        if ((piece.PointCount > 2) && (piece.Area > 0.0001))
                        {
                            int AddPieceOfSurface = surfacePieces.Add(piece);
                        }
                    }
                }
                return surfacePieces;
            }
            catch (Exception ex)
            {
                Logging.Log((object)null, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Delete all items with less than 3 Edges inside a Poly3List
        /// </summary>
        /// <param name="polygons">Poly3List</param>
        internal static void RemoveShortPoly3sFromList(Poly3List polygons)
        {
            // Changes the list in place. A null list is accepted and left as null.
            if (polygons != null)
            {
                Poly3List clearIt = new Poly3List();
                IPoly3Enumerator pEnum = (IPoly3Enumerator)polygons.GetEnumerator();
                while (pEnum.MoveNext())
                {
                    Poly3 p = pEnum.Current;
                    if (p.PointCount < 3)
                    {
                        int add = clearIt.Add(p);
                    }
                }
                // Removal runs in a second pass so the list is not modified while its first
                // enumerator is still being walked.
                pEnum = (IPoly3Enumerator)clearIt.GetEnumerator();
                while (pEnum.MoveNext())
                {
                    Poly3 i = pEnum.Current;
                    polygons.Remove(i);
                }
            }
        }

        /// <summary>
        /// Cast Poly3 (Z-Value = 0) to Poly2 
        /// </summary>
        /// <param name="poly3">Poly3</param>
        /// <returns>Poly2</returns>
        internal static Poly2 GetPoly2FromPoly3(Poly3 poly3)
        {
            // Only x and y are copied; z is discarded, giving the projection onto the XY plane. A
            // null polygon throws.
            Poly2 o4 = new Poly2();
            foreach (Vector3 v in poly3.Points)
            {
                int add = o4.Points.Add(new Vector2(v.x, v.y));
            }
            return o4;
        }

        /// <summary>
        /// abstract Bitmap from Drawdata an Poly2List, used by export Handling
        /// </summary>
        /// <param name="eles">Poly2List</param>
        /// <param name="clr">Color</param>
        /// <param name="sizeX">int</param>
        /// <param name="sizeY">int</param>
        /// <returns>Bitmaap</returns>
        public static Bitmap DrawIt(Poly2List eles, Color clr, int sizeX, int sizeY)
        {
            // Fits all polygons into a sizeX by sizeY bitmap, keeping their aspect ratio, and
            // draws them centered. Returns null if anything throws, including an empty or null
            // list.
            try
            {
                // cloning all upcoming elements
                Poly2List polyList = new Poly2List();
                foreach (Poly2 p in eles)
                {
                    // The clones are translated and scaled below, so the caller's polygons stay
                    // unchanged.
                    int aPolyList = polyList.Add(p.Clone() as Poly2);
                }

                Bitmap bitmap = new Bitmap(sizeX, sizeY);
                // White is made transparent on the still empty bitmap before anything is drawn.
                bitmap.MakeTransparent(Color.White);
                Graphics g = Graphics.FromImage(bitmap);
                g.SmoothingMode = SmoothingMode.AntiAlias;

                // The bounding box is taken before any transformation, so its center and size
                // describe the original coordinates.
                BBox2 bBoxPolyList = polyList.GetBBox();
                Vector2 center = bBoxPolyList.GetCenter();

                // aligning elements to 0 0
                foreach (Poly2 p in polyList)
                {
                    p.Translate(-center.x, -center.y);
                }
                // The smaller of the two ratios is used for both axes. For example, a 200 by 100
                // bitmap with a 10 by 10 box gives sX 20 and sY 10, so sZ is 10, and the drawing
                // is 100 by 100 and fits vertically.
                double sX = ((double)sizeX) / bBoxPolyList.Width;
                double sY = ((double)sizeY) / bBoxPolyList.Height;
                double sZ = sX;
                if (sX > sY) sZ = sY;
                foreach (Poly2 p in polyList)
                {
                    p.Scale(sZ, sZ);
                }
                // After scaling around the origin, shifting by half the bitmap size moves the
                // original box center to the bitmap center.
                double bSX = sizeX / 2d;
                double bSY = sizeY / 2d;
                foreach (Poly2 p in polyList)
                {
                    p.Translate(bSX, bSY);
                }

                // Paint it
                DrawElements(g, polyList, clr);
                g.Dispose();

                // Rotate180FlipX is the same as a vertical flip. It makes Y grow upward, matching
                // model coordinates instead of GDI's downward Y.
                bitmap.RotateFlip(System.Drawing.RotateFlipType.Rotate180FlipX);
                return bitmap;

            }
            catch (Exception ex)
            {
                Logging.Log((object)null, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }

        }

        /// <summary>
        /// paint Poly2 inside abstract graphics used by export Handling
        /// </summary>
        /// <param name="g">Graphics</param>
        /// <param name="elements">Poly2List</param>
        /// <param name="alwaysThisColor">Color</param>
        public static void DrawElements(Graphics g, Poly2List elements, Color alwaysThisColor)
        {
            // Fills each polygon and then outlines it, in list order, so later polygons paint over
            // earlier ones. Any exception is logged and stops drawing the remaining polygons.
            try
            {
                IPoly2Enumerator i = (IPoly2Enumerator)elements.GetEnumerator();
                while (i.MoveNext())
                {
                    Poly2 poly2 = i.Current;
                    Point[] points = new Point[poly2.Points.Count];
                    int j = 0;
                    foreach (Vector2 vector in poly2.Points)
                    {
                        // Coordinates are truncated to integers, so 12.9 becomes 12 in the pixel
                        // grid.
                        Point aPoint = new Point((int)vector.x, (int)vector.y);
                        points[j] = aPoint;
                        j++;
                    }

                    // Vertex 0's Tag selects the fill. A Bitmap gives a texture fill. Otherwise
                    // the tag is used as a color only when alwaysThisColor is Color.Transparent;
                    // any other parameter color overrides it.
                    if (poly2[0].Tag != null)
                    {
                        Bitmap bitmap = poly2[0].Tag as Bitmap;
                        if (bitmap != null)
                        {
                            using (Brush brush = new TextureBrush(bitmap)) g.FillPolygon(brush, points);
                        } 
                        else if (alwaysThisColor == Color.Transparent)
                        {
                            // The tag is unboxed as Color here, so a tag of any other type throws
                            // and ends drawing through the outer catch.
                            using (Brush brush = new SolidBrush((Color)poly2[0].Tag)) g.FillPolygon(brush, points);
                        }
                        else
                        {
                            using (Brush brush = new SolidBrush(alwaysThisColor)) g.FillPolygon(brush, points);
                        }
                    }
                    else if (!alwaysThisColor.IsEmpty)
                    {
                        // Without a tag, a non-empty parameter color fills the polygon.
                        // Color.Empty falls through to a white fill, which shows as transparent in
                        // DrawIt's bitmap.
                        using (Brush brush = new SolidBrush(alwaysThisColor)) g.FillPolygon(brush, points);
                    }
                    else
                    {
                        using (Brush brush = new SolidBrush(Color.White)) g.FillPolygon(brush, points);
                    }

                    // A Color in vertex 1's Tag sets the outline color; any other or missing tag
                    // gives a black outline.
                    if (poly2[1].Tag is Color)
                    {
                        using (Pen pen = new Pen((Color)poly2[1].Tag)) g.DrawPolygon(pen, points);
                    }
                    else
                    {
                        using (Pen pen = new Pen(Color.Black)) g.DrawPolygon(pen, points);
                    }

                }
            }
            catch (Exception ex)
            {
                // Drawing errors are only logged, so the caller receives a partly drawn graphics
                // without notice.
                Logging.Log((object)null, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
            }
        }

        #region ------------------------------------------------------- Properties

		/// <summary>
		/// The setter replaces the list reference; the object calling CreateRoofSurfaceList must
		/// fill it beforehand.
		/// </summary>
		public BaseObjectCollList RoofCollection
		{
			get { return mRoofCollection; }
			set { mRoofCollection = value; }
		} // RoofCollection
        //
		public BaseObjectCollList StoryCollection
		{
			get { return mStoryCollection; }
			set { mStoryCollection = value; }
		} // StoryCollection

		#endregion
		//
		// ==================================================================================================================
		#region > Methods <

		public override void CopyValuesTo(CyDialogData destination)
		{
			// A null destination is an error, while copying onto itself is a no-op.
			if (destination == null) throw new BaseArgumentNullException("destination");
			if (destination == this) return;

			RoofSurfaceListData destinationRoofSurfaceListDataData = destination as RoofSurfaceListData;
			// Only RoofSurfaceListData targets are accepted, because the roof collection has to be
			// assigned on the typed reference cast above.
			if (!(destination is RoofSurfaceListData))
			{
				throw new BaseArgumentException("RoofSurfaceListData#CopyValuesTo");
			}

			// Base values are copied first, then the fields of this class.
			base.CopyValuesTo(destination);

            // Copy members
            // Reference types --- references
			destinationRoofSurfaceListDataData.RoofCollection = this.RoofCollection;

        } // CopyValuesTo
		//
		public override bool AddDialogPages(CyDialogPageArgs args)
		{
			// give a reference to the CyDialogData object 
			// to the CyDialogPage classes
			if (args == null)
			{
				return false;
			}

            // The generic report page and the roof list page both receive this object as their
            // data and are added under the parent node, or at the container root if there is none.
            ReportDataPage reportDataPage = new ReportDataPage();
            reportDataPage.TreeImage = ResourceHelper.LoadBitmap(202928, 16);
            reportDataPage.ListImage = ResourceHelper.LoadBitmap(202932, 32);
            reportDataPage.SetDataReference(this);
            if (args.ParentPageNode != null)
                args.ParentPageNode.PageNodes.Add(reportDataPage);
            else
                args.PageContainer.PageNodes.Add(reportDataPage);

            // The second page is added after the report page, which fixes its order in the dialog
            // tree.
            RoofSurfaceListPage roofSrufaceListPage = new RoofSurfaceListPage();
            roofSrufaceListPage.TreeImage = ResourceHelper.LoadBitmap(202985, 16);
            roofSrufaceListPage.ListImage = ResourceHelper.LoadBitmap(125807, 32);
            roofSrufaceListPage.Text = ResourceHelper.GetString(200079);
            roofSrufaceListPage.SetDataReference(this);
            if (args.ParentPageNode != null)
                args.ParentPageNode.PageNodes.Add(roofSrufaceListPage);
            else
                args.PageContainer.PageNodes.Add(roofSrufaceListPage);
			return true;
		} // AddDialogPages
		//
		public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;

			// No values of this class are read; the whole work is done by ReportData.
			return base.ReadDefaults(eventArgs);
		} // ReadDefaults
		//
		public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;

			return base.WriteDefaults(eventArgs);
		} // WriteDefaults
		//
		public override object Clone()
		{
			// Goes through the copy constructor, so the clone shares the roof collection
			// reference.
			return new RoofSurfaceListData(this);
		} // Clone
		//
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Only base data is written, matching the protected constructor that only calls the
			// base.
			base.GetObjectData(info, context);
		} // GetObjectData
		#endregion
		//
		// ==================================================================================================================
		#region > Nested Types <
        /// <summary>
        /// Serializable Exchange container of selected Surface informations
        /// </summary>
        [Serializable]
		public class DrawData
		{
            /// <summary>
            /// Filled by CreateRoofSurfaceList with the gross, net and ideal results. Each is
            /// either null or the ArrayList returned by CalcRoofSurfaceValues.
            /// </summary>
            public ArrayList surValues = new ArrayList();
            public ArrayList nsurValues = new ArrayList();
            public ArrayList idealsurValues = new ArrayList();
			/// <summary>
			/// Numbered title of the roof or dormer entry.
			/// </summary>
			public string Key;
			public string MasterID;
			/// <summary>
			/// False for roof entries and true for dormer entries in CreateRoofSurfaceList.
			/// </summary>
			public bool Escape;
			public DrawData(string key, string masterID, bool escape)
			{
				this.Key = key;
				this.MasterID = masterID;
				this.Escape= escape;
			}
		}
		#endregion
		//
	} // class RoofSurfaceListData
} // namespace Brivelin.AECPlus.BatiRoof
