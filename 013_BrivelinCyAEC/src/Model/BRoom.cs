/*
 * Models a room on a story: a counterclockwise 2D contour bounded by wall segments, a prism solid
 * extruded from that contour, a linked floor, optional internal cladding, and the label and area,
 * volume and length figures derived from them. The constructor copies default property sets, tags
 * the bounding wall segments with the room, takes a room number from the story and builds the
 * prism through CreateDependentObjects, so the contour and parent story must exist before any
 * measurement. Area queries go through GetPolysOfAreaType2. It rebuilds a contour with
 * CreateContour, removes the footprints of walls, supports and chimneys, extrudes the result, cuts
 * away roofs and stairs, and PolygonsOfSolid slices it into tagged horizontal faces. Serialization
 * stores only the floor guid, the contour and the number; OnReconstructReferences resolves the
 * floor afterwards and rebuilds the prism.
 */
using System;
using System.Collections;
using System.Text;
using System.Collections.Generic;
using System.Runtime.Serialization;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

using Brivelin.CySolid;
using Brivelin.CySolid.Collections;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Quantities;
using Brivelin.CyCore.Text;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.InternalCladding;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements.Stair;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Materials;
using WindingRule = Brivelin.CyMath.Util.WindingRule;

namespace Brivelin.CyAEC.Model
{
    #region BRoom [Public]
    /// <summary>
    /// A room node that answers volume, area and length queries and supplies auto text for its room
    /// label; its three property sets are stored in objectProps and read back by type through
    /// Props, LabelProps and AreaProps.
    /// </summary>
    [Serializable]
    public class BRoom : AECModelNode, IVolumeProvider, IAreaProvider, ILengthProvider, IChildTextProvider
    {
        #region Konstruktoren

        /// <summary>
        /// The parent must be a BStory, otherwise a BaseArgumentException is thrown before anything
        /// is set. The order of steps matters: segments are tagged before the contour is stored,
        /// the number is drawn before BuildRoomName uses it, and CreateDependentObjects runs only
        /// once the contour exists, because it extrudes that contour. The segments may be null; in
        /// that case nothing is tagged and no inner material is taken from a wall.
        /// </summary>
        public BRoom(Document doc, IAECModelNode parentNode, Poly2 poly, WallSegmentList segments)
            : base(doc, parentNode)
        {
            ObjectVersion = 2;

            // The story is needed here for NextRoomNumber, and later for Level, for the prism
            // height and for the wall segment search.
            BStory story = parentNode as BStory;
            if (story == null)
            {
                throw new BaseArgumentException(AECGuiPrj.strStoryNotKnown);
            }

            // Property-Klasse erstellen:
            // Defaults pruefen...
            RoomProperties roomProps = (RoomProperties)Application.BaseProps.FindBaseProperties(typeof(BRoom), 0, typeof(RoomProperties));
            // When the property store has no RoomProperties for BRoom, a fresh instance is filled
            // from the dialog defaults. Either way a clone is added, so this room never holds the
            // stored defaults object itself.
            if (roomProps == null)
            {
                roomProps = new RoomProperties();
                roomProps.ReadDefaults(new CyDialogDefaultsEventArgs(roomProps, false));
            }
            objectProps.Add(roomProps.Clone() as RoomProperties);

            // Properties fuer den RaumText...
            RoomLabelProperties labelProps = (RoomLabelProperties)Application.BaseProps.FindBaseProperties(typeof(BRoom), 0, typeof(RoomLabelProperties));
            // Same lookup-or-defaults pattern as for RoomProperties, applied to the label settings
            // that BuildRoomLabel reads.
            if (labelProps == null)
            {
                labelProps = new RoomLabelProperties();
                labelProps.ReadDefaults(new CyDialogDefaultsEventArgs(labelProps, false));
            }
            int labelIndex = objectProps.Add(labelProps.Clone() as RoomLabelProperties);

            // Konturtyp- und flaechenbezogene Eigenschaften
            // aus den Defaults auslesen und zu den eigenen Properties hinzufuegen.
            RoomAreaProperties areaProps = (RoomAreaProperties)Application.BaseProps.FindBaseProperties(typeof(BRoom), 0, typeof(RoomAreaProperties));
            // Same pattern for the area settings; AreaProps later supplies the contribution factor
            // for WoFlV areas and the DIN 277 category used in labels.
            if (areaProps == null)
            {
                areaProps = new RoomAreaProperties();
                areaProps.ReadDefaults(new CyDialogDefaultsEventArgs(areaProps, false));
            }
            int areaPropsIdx = objectProps.Add(areaProps.Clone() as RoomAreaProperties);

            // AfterSetSegments throws on null, so the null case is filtered out here and a room
            // can be built without any segments.
            if (segments != null)
            {
                AfterSetSegments(segments);
            }

            // The winding is set on the caller's polygon before it is copied, so the argument
            // passed in is also left counterclockwise.
            poly.Winding = WindingRule.CounterClockwise;
            this.contour = new Poly2(poly);

            // The number is fetched before the name check below, because BuildRoomName formats
            // this number into the default name.
            number = story.NextRoomNumber();

            // Only an empty or null name is replaced. For number 4 the result is the resource text
            // for strRoom, a space and "4".
            if (roomProps.ObjectName == null || roomProps.ObjectName.Length == 0)
            {
                roomProps.ObjectName = BuildRoomName();
            }

            // CreateDependentObjects reads Level. The floor is still null at this point, so Level
            // calls LinkFromPartner and searches the story's foils for a floor that already points
            // to this room.
            CreateDependentObjects();

            // Das Innenmaterial aus den Wand-Defaults initialisieren.
            BaseWallProperties wallProps = null;
            int wallType = 0;
            if (segments != null)
            {
                if (segments.Count > 0)
                {
                    wallType = (int)segments[0].WallSide.Owner.Props.WallType;
                    if (segments[0].WallSide.Owner != null)
                    {
                        wallProps = (BaseWallProperties)Application.BaseProps.FindBaseProperties(typeof(BaseWall), wallType);
                    }
                    else if (segments[0].WallSide.Owner is DivideRoomWall)
                    {
                        wallProps = (BaseWallProperties)Application.BaseProps.FindBaseProperties(typeof(DivideRoomWall), wallType);
                    }
                }
            }

            // The room keeps its own AECMaterial built from slot 2 of the wall's material list. It
            // clones the visual material and resets its index, so changes here are not written
            // into the wall defaults' visual material.
            if (wallProps != null)
            {
                innerMat = new AECMaterial((AECMaterial)wallProps.Materials[2]);
                innerMat.CloneVisuMaterial();
                innerMat.ResetVisuMaterialIndex();
            }

        }

        /// <summary>
        /// Copy constructor used by Clone and CloneUndo. The floor and cladding references are
        /// shared with the source, while the contour and the volume solid are cloned, so moving or
        /// rebuilding the copy leaves the source geometry unchanged.
        /// </summary>
        public BRoom(BRoom source)
            : base(source)
        {
            // Die Boden-Instanz muss noch gesetzt werden
            floor = source.floor;

            // Der Innenputz
            cladding = source.cladding;

            contour = (Poly2)source.contour.Clone();
            volumeSolid = (Solid)source.volumeSolid.Clone();

            // Innenmaterial
            SetInnerMat(source.InnerMat);
        }

        /// <summary>
        /// The floor comes back only as a guid, because the object it points to may not be loaded
        /// yet; OnReconstructReferences turns it back into a reference. The volume solid is not
        /// read here and is rebuilt later by CreateDependentObjects.
        /// </summary>
        protected BRoom(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            floorGuid = (Guid)info.GetValue("floor", typeof(Guid));

            contour = (Poly2)info.GetValue("contour", typeof(Poly2));

            cladding = null;

            // Raumnummer - Default 0
            if (ObjectVersion >= 1)
            {
                number = (int)info.GetValue("number", typeof(int));
            }
            else
            {
                number = 0;
            }
        }

        #endregion

        #region Felder

        /// <summary>
        /// The room outline in story plan coordinates, kept counterclockwise. GetPoly2D and the
        /// Contour property return this instance itself, so callers that edit the returned polygon
        /// change the room.
        /// </summary>
        private Poly2 contour;
        /// <summary>
        /// Filled by OnNewRoomSet, by OnReconstructReferences through floorGuid, or on demand by
        /// LinkFromPartner when Level finds it null.
        /// </summary>
        private BaseFloor floor;
        private BaseInternalCladding cladding;
        /// <summary>
        /// A prism over the contour from Level up to Level plus the story height.
        /// CreateDependentObjects disposes the old prism and replaces it, and Dispose releases it.
        /// </summary>
        private Solid volumeSolid;
        /// <summary>
        /// Assigned once from BStory.NextRoomNumber and serialized under "number"; BuildRoomName
        /// formats it into the default name.
        /// </summary>
        private int number;
        private AECMaterial innerMat;
        /// <summary>
        /// Only meaningful between deserialization and OnReconstructReferences; Guid.Empty there
        /// means the room had no floor when it was saved.
        /// </summary>
        private Guid floorGuid;
        /// <summary>
        /// Set by the first Dispose call, so the volume solid is disposed at most once.
        /// </summary>
        private bool disposed;

        private const double DefaultRoomHeight = 10d;
        private const double MinOpeningHeight = 1d;
        /// <summary>
        /// Niches whose depth on the room side is 0.13 or less are not united into the WoFlV solid
        /// in SubtractNichesFromSolid.
        /// </summary>
        private const double MinNicheDepth = 0.13;
        private const double DefaultSplitHeight = 1.5;
        /// <summary>
        /// In PartitionPolygons, for WoFlV areas only, a contact polygon of area 0.1 or less does
        /// not count as an obstacle. For example, a support footprint of 0.05 is ignored.
        /// </summary>
        private const double MinContactArea = 0.1;
        private const double MinObstacleHeight = 1.5;
        private const double WoFlVLowerSplitHeight = 1d;
        private const double WoFlVUpperSplitHeight = 2d;
        private const int MinStairSteps = 3;

        /// <summary>
        /// Computed once, when the type is first initialised, from the AEC settings tables, with
        /// 1.5 as the fallback. PolygonsOfSolid places the DIN 277 split plane at this height above
        /// the room's elevation.
        /// </summary>
        public static double SplitHeightDIN277 = SplitHeightDIN277_Init();
        /// <summary>
        /// Text properties read once from the BRoom defaults; OnLoadDocumentFinished passes them to
        /// the BRoomText it creates for rooms loaded from version-1 data.
        /// </summary>
        internal static TextProperties RoomTextProperties = RoomTextPropertiesInit();

        #endregion

        #region Methoden

        /// <summary>
        /// Zusaetzliche destruktive Arbeitschritte vor dem endgueltigen Loeschen des Objektes;
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The early return sits inside the try, so the finally block still calls base.Dispose
            // on every call, including repeated ones. Only the room's own resources are guarded by
            // the disposed flag.
            try
            {
                if (disposed) return;
                if (disposing)
                {
                    if (volumeSolid != null)
                        volumeSolid.Dispose();
                }

                disposed = true;
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// The base class moves the node; the 2D contour then receives only the x and y parts of
        /// the translation, because it has no height.
        /// </summary>
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            base.Move(translation, createUndoEntry);
            contour.Translate(translation.x, translation.y);
        }

        /// <summary>
        /// Only modifications that include the IsExtrudableObject flag are accepted; every other
        /// modification leaves the room untouched.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, Modifications.IsExtrudableObject))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Selection is redirected to the BaseFloor type, so picking a room resolves to the floor
        /// type.
        /// </summary>
        public override Type GetSelectableType()
        {
            return typeof(BaseFloor);
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {
        }

        public override void Insert3DRep(ViewMan3D viewMan)
        {
            if (volumeSolid == null) return;
        }

        /// <summary>
        /// Gibt die polygonalen Rissflächen des Objektes zurück. 
        /// Hier werden die Raumgrenzen zurückgegeben.
        /// </summary>
        /// <param name="viewMan">
        /// Die OberflächenDarstellung, für die die Polygone erstellt werden sollen.
        /// </param>
        /// <returns>
        /// Polygone, die die Darstellung des Bauteiles in der gegebenen Ansicht kennzeichnen.
        /// </returns>
        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            // In top views the live contour is returned, not a copy; other views fall back to the
            // base class.
            if (viewMan is ViewManTopView)
                return contour;
            else
                return base.GetPoly2D(viewMan);
        }

        /// <summary>
        /// Unlike CloneUndo, the clone gets a new guid, so it is a separate room rather than the
        /// undo snapshot of this one.
        /// </summary>
        public override object Clone()
        {
            BRoom o = new BRoom(this);
            o.objectGuid = Guid.NewGuid();
            return o;
        }

        /// <summary>
        /// Keeps the source's guid, because undo snapshots stand for the same object.
        /// </summary>
        public override object CloneUndo()
        {
            return new BRoom(this);
        }

        /// <summary>
        /// Runs after loading. The floor is resolved from the saved guid, where an as-cast gives
        /// null if the object found is not a BaseFloor. The floor is registered as a fellow object
        /// only when an empty list already exists. The prism is rebuilt at the end because it is
        /// never serialized.
        /// </summary>
        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();

            if (floorGuid == System.Guid.Empty)
            {
                floor = null;
            }
            else
            {
                floor = objectDocument.FindBaseObjectByGuid(floorGuid) as BaseFloor;
            }

            if (fellowObjects != null && fellowObjects.Count == 0 && floor != null)
            {
                fellowObjects.Add((ICyDialogFellowObject)floor);
            }

            CreateDependentObjects();
        }

        /// <summary>
        /// Only rooms saved with an ObjectVersion below 2 subscribe to DocumentDeserialized; the
        /// handler creates their room text once the whole document is loaded.
        /// </summary>
        public override void OnDeserializationFinished()
        {
            base.OnDeserializationFinished();
            if (this.ObjectVersion < 2)
            {
                Application.DocManager.DocumentDeserialized += new DocumentEventHandler(OnLoadDocumentFinished);
            }
        }

        /// <summary>
        /// Normal, Plural and UniqueMenu map to the room resource strings; every other case is left
        /// to the base class.
        /// </summary>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.Normal:
                    return ResourceHelper.GetString("strRoom");

                case TypeNameCase.Plural:
                    return ResourceHelper.GetString("strRooms");

                case TypeNameCase.UniqueMenu:
                    return ResourceHelper.GetString("strMenuRoom");

                default:
                    return base.GetTypeName(nameCase);
            }
        }

        /// <summary>
        /// Initialisiert einen Dialog
        /// </summary>
        /// <returns>
        /// Liste der DialogSeiten
        /// </returns>

        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            // A null argument yields null and no pages. The dialog title is taken from the object
            // name before the pages are added, and afterwards the data, defaults and preview
            // handling are reset to All for later calls.
            if (args == null)
                return null;

            args.PageDialog.Text = Props.ObjectName;

            IList pageDialogList = AddDialogPages(args);

            // reset the used PageDialogs for possible further calls...
            args.PageDialog.DataEventHandling = PageEventHandlingType.All;
            args.PageDialog.DefaultsEventHandling = PageEventHandlingType.All;
            args.PageDialog.PreviewEventHandling = PageEventHandlingType.All;

            return pageDialogList;
        }

        #endregion

        #region HilfsMethoden

        /// <summary>
        /// Gets a string to be shown on PageDialog tab.
        /// </summary>
        public override string DialogTitle
        {
            get
            { return Props.ObjectName; }
        }

        /// <summary>
        /// Story level plus floor thickness. For example, a story at 3.00 with a 0.15 thick floor
        /// gives 3.15. Without a parent story a warning is logged and 0 is returned. A null floor
        /// triggers LinkFromPartner, so this getter can set floor and the fellow objects as a side
        /// effect.
        /// </summary>
        public override Double Level
        {
            get
            {
                BStory story = parent as BStory;
                if (story == null)
                {
                    Logging.Log(this, AECGuiPrj.strLevelWithoutStory, AECGuiPrj.strOccuredWithObjectGuid,
                                    LoggingType.Warning);
                    return 0;
                }

                if (floor == null)
                {
                    LinkFromPartner();
                }

                if (floor != null)
                {
                    return story.Level + floor.FloorProps.Thickness;
                }
                else
                {
                    return story.Level;
                }
            }
        }

        /// <summary>
        /// Fires a non-structural Information modification; reactive is passed through unchanged.
        /// </summary>
        public void FireChangedEvent(bool reactive)
        {
            FireBaseObjectModifiedEvent(BaseObjectEventDescription.Information, null, reactive);
        }

        /// <summary>
        /// A null material is ignored. The first call creates the room's own copy; later calls copy
        /// values into that same instance, so references already held to InnerMat keep pointing at
        /// the current material. The visual material is cloned after every call.
        /// </summary>
        public void SetInnerMat(AECMaterial mat)
        {
            if (mat == null)
            {
                return;
            }

            if (innerMat == null)
            {
                innerMat = new AECMaterial(mat);
            }
            else
            {
                innerMat.CopyValuesFrom(mat);
            }

            innerMat.CloneVisuMaterial();
        }

        /// <summary>
        /// Liefert BBaseObjectList die den Raum einfassenden Waende ebenen.
        /// </summary>
        /// <returns></returns>
        public BaseObjectCollList GetWalls()
        {
            // Each owning wall appears once, in the order its first segment was found. Null is
            // returned only when GetWallSegments returns null, which happens when there is no
            // story; no tagged segments gives an empty list.
            WallSegmentList segments = GetWallSegments();
            if (segments == null)
            {
                return null;
            }
            else
            {
                BaseObjectCollList walls = new BaseObjectCollList();
                foreach (var wallseg in segments)
                {
                    if (walls.IndexOf(wallseg.WallSide.Owner) < 0)
                    {
                        walls.Add(wallseg.WallSide.Owner);
                    }
                }
                return walls;
            }
        }

        /// <summary>
        /// Gibt alle Wandsegmente zurück, die diesen Raum einschließen.
        /// </summary>
        /// <returns>
        /// Liste der einschließenden Wandsegmente.
        /// </returns>
        public WallSegmentList GetWallSegments()
        {
            return GetWallSegments(null);
        }

        /// <summary>
        /// With no foil given, every foil of the parent story is scanned. Null is returned only
        /// when there is no story; otherwise the list may be empty. ReadWallSegs appends to the
        /// shared list, so segments from several foils end up together.
        /// </summary>
        public WallSegmentList GetWallSegments(BFoil foil)
        {
            var segments = new WallSegmentList();

            if (foil == null)
            {
                var story = this.Story;
                if (story == null)
                {
                    return null;
                }

                foreach (BFoil f in story.Foils.BaseObjectList)
                {
                    ReadWallSegs(f, segments);
                }
            }
            else
            {
                ReadWallSegs(foil, segments);
            }

            return segments;
        }

        /// <summary>
        /// Liefert ein beliebiges WallSegment, das diesen Raum einschließt.
        /// </summary>
        /// <returns>
        /// Ein Wandsegment, das maßgeblich an der Begrenzung dieses Raumes beteiligt ist.
        /// </returns>
        public WallSegment GetOneSegment()
        {
            return GetOneSegment(false);
        }

        /// <summary>
        /// Searches the story's BaseWall and DivideRoomWall objects and skips walls with zero
        /// length, no positive height or a degenerate centre line. Only wall sides 0 and 2 are
        /// tested. The first segment whose probe point lies inside the contour is returned; with
        /// testReference set, that segment must also reference this room.
        /// </summary>
        public WallSegment GetOneSegment(bool testReference)
        {
            var env = AECManager.GetEnvironment(Document);
            if (env == null)
            {
                return null;
            }

            BaseObjectCollList walls = env.GetObjects(ObjectSearchScope.GivenObject, Story, typeof(BaseWall));
            BaseObjectCollList drws = env.GetObjects(ObjectSearchScope.GivenObject, Story, typeof(DivideRoomWall));
            if (drws.Count > 0)
            {
                walls.AddRange(drws);
            }

            foreach (var obj in walls)
            {
                BaseWall wall = obj as BaseWall;
                if (wall.Length.NearZero())
                {
                    continue;
                }
                if (wall.Props.Height <= 0)
                {
                    continue;
                }
                if (wall.CenterLine.p1.GetDistanceTo(wall.CenterLine.p2).NearZero())
                {
                    continue;
                }
                for (int i = 0; i < 4; i += 2)
                {
                    var en = wall.WallSides[i].Segments.GetEnumerator();
                    while (en.MoveNext())
                    {
                        WallSegment seg = en.Current;
                        // The probe point is the segment midpoint moved 0.01 along the unit
                        // right-hand perpendicular, so it lies just off the wall face. For a
                        // segment from (0,0) to (4,0) the probe starts from (2,0).
                        Vector2 reduce = seg.p2.SubtractNormalized(seg.p1).PerpendicularedRight();
                        Vector2 p = seg.p1.MidPoint(seg.p2).AddedToPoint(0.01, reduce);
                        if (testReference)
                        {
                            if (contour.IsPointInside(p, false, false))
                            {
                                if (seg.Reference != null)
                                {
                                    if (seg.Reference.Equals(this))
                                    {
                                        return seg;
                                    }
                                }
                            }
                        }
                        else
                        {
                            if (contour.IsPointInside(p, false, false))
                            {
                                return seg;
                            }
                        }
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Veranlasst die Zeichnungkontur basierend auf den umschließenden Wandsegmenten bestimmen zu lassen.
        /// Zusätzlich wird auch die mögliche Wandverkleidungsdicke beachtet und die Kontur passend zurück versetzt.
        /// </summary>
        /// <param name="shrinkByWallPaneling">Legt fest, ob die evt vorhandene Wandverkleidung zu beachten ist oder nicht.</param>
        /// <param name="addOpeningNiches">Legt fest, ob (im Falle einer Türzarge) im Bodenbereich Nischenaussparungen auftreten dürfen.</param>
        /// <param name="segments">Die der Methode zu Grunde zu liegende Liste der Wandsegmente.</param>
        /// <returns>Die neue ZGR-Kontur oder null, wenn keine gueltige Raumkontur vorliegt.</returns>
        public Poly2 CreateContour(bool shrinkByWallPaneling, bool addOpeningNiches, WallSegmentList segments)
        {
            // A contour with fewer than three points gives null. Segments tagged with this room
            // are preferred and the segments argument is used only when none are found. When the
            // segment count differs from the contour's point count, the story re-forms the contour
            // from one segment, the new segments are tagged, and this.contour is overwritten in
            // place before the copy below is made.
            if (contour == null || contour.PointCount < 3)
            {
                return null;
            }
            WallSegmentList wallSegments = GetWallSegments();
            if (wallSegments == null || wallSegments.Count < 1)
            {
                wallSegments = segments;
            }
            if (wallSegments == null || wallSegments.Count < 1 || wallSegments.Count != contour.PointCount)
            {
                WallSegment seg = this.GetOneSegment();
                if (seg != (WallSegment)null)
                {
                    var segments2 = new WallSegmentList();
                    var contour2 = new Poly2();
                    if (Story.RoomContourFormed(seg, segments2, contour2))
                    {
                        this.AfterSetSegments(segments2);

                        wallSegments = segments2;
                        contour.CopyValuesFrom(contour2);
                    }
                }
            }
            // With no segments at all, the stored contour is returned as a copy, with no shrinking
            // and no niches.
            if (wallSegments == null || wallSegments.Count < 1)
            {
                return contour.Clone() as Poly2;
            }

            var newcontour = new Poly2(this.contour);

            // Edge i runs from point i to point i+1, so the wall segment lying on edge i is stored
            // in the Tag of point i. The shrink and niche steps below, and
            // SubtractNichesFromSolid, read the segments back from these tags.
            Line2 el = new Line2();
            for (int i = 0; i < newcontour.EdgeCount; i++)
            {
                newcontour.GetEdge(i, el);
                foreach (WallSegment ws in wallSegments)
                {
                    if (ws.NearEqual(el, true))
                    {
                        newcontour.Points[i].Tag = ws;
                        break;
                    }
                }
            }
            // Each tagged edge is moved inward by its segment's paneling thickness as a negative
            // distance, and untagged edges stay put. For example, a paneling of 0.015 moves that
            // edge by -0.015. The tags are backed up and restored around MoveEdgesParallelEx so
            // the edge-to-segment links survive the move.
            if (shrinkByWallPaneling)
            {
                double[] distance = new double[newcontour.EdgeCount];
                for (int i = 0; i < newcontour.EdgeCount; i++)
                {
                    WallSegment ws = newcontour.Points[i].Tag as WallSegment;
                    if (ws != (WallSegment)null)
                    {
                        distance[i] = -ws.PanelingThickness;
                    }
                    else
                    {
                        distance[i] = 0;
                    }
                }
                object[] tags = newcontour.Points.BackupTags();
                bool stat = newcontour.MoveEdgesParallelEx(distance);
                newcontour.Points.RestoreTags(tags);
            }
            // Collects floor-level opening niches on the room side of each tagged wall segment,
            // merges them per wall and subtracts them from the contour. Only the first polygon of
            // the clip result is kept.
            if (addOpeningNiches)
            {
                var newPolyList = new Poly2List();
                var opListForWall = new Poly2List();

                for (int i = 0; i < newcontour.EdgeCount; ++i)
                {
                    var wallSeg = newcontour.Points[i].Tag as WallSegment;
                    if (wallSeg == (WallSegment)null)
                        continue;
                    var wall = wallSeg.WallSide.Owner;
                    if (wall == null)
                        continue;
                    // The list is reused for each edge, so it is cleared before the openings of
                    // the next wall are collected.
                    opListForWall.Clear();
                    foreach (var bop in wall.Openings)
                    {
                        // Nur Türen/Fenster am ZGR-Boden, nur bis Türbrüstungshoehe haben Einfluss auf den Raumboden.
                        if (!bop.Level.NearZero())
                            continue;
                        // Oeffnung auf der Wand muesste auch auf dem Raumsegment liegen!
                        if (!bop.IsInsideWallSegment(wallSeg))
                            continue;
                        // Welche Raumseite ist die Innenseite?
                        var inRoom = wallSeg.WallSide.GetNormal();
                        if (inRoom == (Vector3)null)
                            continue;
                        bool isInRoom = bop.RefNormal.NearEqual(inRoom);
                        // Halb gelagerte Zargen schneiden nur auf der Innenseite der Wand in den Bodenaufbau ein
                        if (bop is BaseCutOut && !isInRoom)
                            continue;
                        // The niche polygon comes in the opening's local frame, offset by the
                        // segment's paneling thickness, and the opening's transformation moves it
                        // into plan coordinates before it is collected.
                        var nichePoly2 = bop.GetNichePolygon(isInRoom, true, wallSeg.PanelingThickness);
                        if (nichePoly2 != null && nichePoly2.IsValid)
                        {
                            nichePoly2.Transform(bop.Transformation.Matrix);
                            opListForWall.Add(new Poly2(nichePoly2));
                        }
                    }
                    if (opListForWall.Count > 0)
                    {
                        if (opListForWall.Count > 1)
                        {
                            opListForWall.CombinePolygons();
                        }
                        newPolyList.AddRange(opListForWall);
                    }
                }
                if (newPolyList.Count > 0)
                {
                    var clipList = Poly2Clipper.Clip(Poly2Clipper.OperationType.Difference, new Poly2Ex(newcontour), newPolyList);
                    if (clipList != null)
                    {
                        clipList.RemoveInvalidPolygons();
                        if (clipList.Count >= 1)
                            newcontour.CopyValuesFrom(clipList[0]);
                    }
                }
            }
            // Duplicate points produced by the edge moves or the clipping are removed, and the
            // result is forced counterclockwise like the stored contour.
            newcontour.RemoveDuplicates();
            newcontour.Winding = WindingRule.CounterClockwise;
            return newcontour;
        }

        /// <summary>The room's floor fitted again to the openings of the walls around it.</summary>
        internal void ConstructRoomFloor(WallSegmentList segList)
        {
            if (floor != null)
                floor.AdjustContourToOpenings(true, segList);
        }

        /// <summary>
        /// Creates a new floor from the live Contour and the stored BaseFloor property list. It
        /// optionally fits that floor to the wall openings along segList, and then makes the floor
        /// the only fellow object.
        /// </summary>
        internal void OnNewRoomSet(BFoil foil, bool adjustContour, WallSegmentList segList)
        {
            var levelObjectList = Application.BaseProps.FindBasePropertiesList(typeof(BaseFloor), 0);

            floor = new BaseFloor(Document, foil, this, Contour, levelObjectList);

            if (adjustContour)
            {
                floor.AdjustContourToOpenings(false, segList);
            }

            HandleFellowObjects();
        }

        /// <summary>
        /// Rebuilds the prism from scratch, disposing any previous one. The height is the story
        /// height when it is positive and 10 otherwise. For example, Level 3.15 with a story height
        /// of 2.75 gives a prism from z 3.15 to 5.90 over the contour.
        /// </summary>
        internal void CreateDependentObjects()
        {
            if (volumeSolid != null)
            {
                volumeSolid.Dispose();
            }

            volumeSolid = new Solid();

            double level = Level;
            double height = 10.0;
            if (Story != null)
            {
                if (Story.Height > 0)
                {
                    height = Story.Height;
                }
            }
            volumeSolid.PolyBox(new Poly3(contour, level), new Poly3(contour, level + height), Solid.PolyBoxAutoFaceOrientation.RightHandUpwardFaceNormals, 0, 0, 0);
        }

        /// <summary>
        /// Testet die Geometrie des Raumvolumens, ob sie geneigte Flaechen besitzt,
        /// also nach oben hin beschraenkt ist.
        /// </summary>
        /// <returns>
        /// Der Rueckgabewert legt fest, ob das Dachgeschoss innen von einem Dach begrenzt wird oder nicht.
        /// </returns>
        public bool IsClippedByRoof()
        {
            // An empty or invalid solid counts as unclipped. A face is tilted when its normal's z
            // part is neither 0 nor ±1; for example, a normal with z 0.7 returns true, while walls
            // (z 0) and floors or ceilings (z ±1) never do.
            if (volumeSolid == null || volumeSolid.IsEmpty || volumeSolid.IntegrityTest == false)
            {
                return false;
            }
            foreach (var facePoly in volumeSolid.FacesPolys())
            {
                Plane facePlane = facePoly.GetPolygonPlane();
                if (!facePlane.Normal.z.NearZero())
                {
                    // Facetten nur horizontal oder vertikal oder geneigt?
                    if (!Util.Abs(facePlane.Normal.z).NearEqual(1))
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Sucht den zu diesem Raum gehoerenden Raumtext.
        /// </summary>
        /// <returns>Der Raumtext oder null.</returns>
        public BRoomText FindChildText()
        {
            // Wenn das Bauteil nicht angehaengt ist - tut sich hier gar nichts!
            if (objectFoil == null)
                return null;
            // Scans the foil this room sits on and returns the first BRoomText whose Parent is
            // this room.
            foreach (var obj in ((BGroup)objectFoil).BaseObjectList)
            {
                BRoomText text = obj as BRoomText;
                if (text != null)
                {
                    if (text.Parent == this)
                    {
                        return text;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Erstellt ein Innenputz-Objekt zu diesem Raum.
        /// </summary>
        internal void CreateCladding()
        {
            // Makes sure a prism exists, gathers the cladding properties and layout from the
            // stored defaults or fresh defaults, creates the cladding on this room's foil and
            // inserts it into the document. Any exception is only logged with its stack trace, and
            // cladding then stays as it was.
            try
            {
                if (volumeSolid == null) CreateDependentObjects();

                // Defaults oder schon abgelegte Daten zu BaseInternalCladding holen
                BaseInternalCladdingProperties prop = (BaseInternalCladdingProperties)Application.BaseProps.FindBaseProperties(typeof(BaseInternalCladding), 0, typeof(BaseInternalCladdingProperties));
                if (prop == null)
                {
                    prop = new BaseInternalCladdingProperties(true);
                    // When no defaults could be read, the story's preset cladding thickness is
                    // used instead.
                    if (!prop.ReadDefaults(new CyDialogDefaultsEventArgs(prop, false)))
                    {
                        prop.Thickness = Story.Props.CladdingThicknessPreset;
                    }
                }
                if (prop.Materials.Count == 0)
                {
                    prop.CreateDefaultMaterials();
                }
                prop.Materials.InstantiateVisuMaterials(true);
                BaseLayoutProperties layoutProps = (BaseLayoutProperties)Application.BaseProps.FindBaseProperties(typeof(BaseInternalCladding), 0, typeof(BaseLayoutProperties));
                if (layoutProps == null)
                {
                    layoutProps = new BaseLayoutProperties(typeof(BaseInternalCladding), 0, true);
                    layoutProps.ReadDefaults(new CyDialogDefaultsEventArgs(layoutProps, false));
                }
                layoutProps.Materials.InstantiateVisuMaterials(true);
                // The layout is adjusted whenever its thickness differs from the cladding
                // thickness, so the cladding and its layout describe the same build-up.
                if (!layoutProps.Thickness.NearEqual(prop.Thickness))
                {
                    layoutProps.AdjustLayout(prop.Thickness);
                }

                // An dieser Stelle haben wir die Daten zur Erstellung des internen Putzes vollstaendig.
                BasePropertiesCollList objectProps = new BasePropertiesCollList();
                objectProps.Add(prop);
                int index = objectProps.Add(layoutProps);

                // Bauteil innen aufbauen
                cladding = new BaseInternalCladding(Document, Foil, this, objectProps);
                Document.Insert(cladding, Foil);
            }
            catch (Exception exc)
            {
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Setzt das gegebene Objekt als zu diesem Raum gehoerenden Innenputz ein.
        /// </summary>
        internal void SetCladding(BaseInternalCladding source)
        {
            cladding = source;
        }

        /// <summary>
        /// Eliminiert die Verankerung zwischen RaumInnenVerkleidung und diesem Raum.
        /// </summary>
        internal void RemoveCladding()
        {
            // The cladding is removed from the document before the link is cleared; this assumes
            // that a cladding has been set.
            Document.Remove(cladding);
            cladding = null;
        }

        /// <summary>
        /// Teilt die Objekt-Eigenschaften mit denen des Raumes 'source'.
        /// </summary>
        /// <param name="source">Raum mit den vorbesetzten Objekteigenschaften.</param>
        internal void UseSourcePropertyData(BRoom source)
        {
            // This room takes over the source's guid and the source is left with Guid.Empty. The
            // child text is detached before the guid changes and attached again afterwards. Then
            // all three property sets and the inner material are copied, and a non-reactive change
            // event is fired.
            if (source == null) return;

            BRoomText roomText = FindChildText();
            if (roomText != null)
            {
                roomText.Parent = null;
            }

            this.objectGuid = source.ObjectGuid;
            source.objectGuid = Guid.Empty;

            if (roomText != null)
            {
                roomText.Parent = this;
            }

            Props.CopyValuesFrom(source.Props);
            LabelProps.CopyValuesFrom(source.LabelProps);
            AreaProps.CopyValuesFrom(source.AreaProps);
            if (source.InnerMat != (AECMaterial)null)
            {
                this.SetInnerMat(source.InnerMat);
            }

            FireChangedEvent(false);
        }

        /// <summary>
        /// Throws on null. Each segment is tagged with this room and replaces any earlier tag.
        /// </summary>
        // stand-in: the message is in no file; it holds its own name.
        private const string strRoomIsNoClosedShape = "strRoomIsNoClosedShape";

        /// <summary>
        /// ReadWallSegs later finds a room's segments by comparing Reference guids, so these tags
        /// decide what GetWallSegments returns.
        /// </summary>
        internal void AfterSetSegments(WallSegmentList segments)
        {
            if (segments == null) throw new BaseArgumentNullException(AECGuiPrj.strRoomIsNoClosedShape);
            foreach (var seg in segments)
            {
                seg.Reference = this;
            }
        }

        /// <summary>
        /// Reads an optional VolumeType from options[0]; the value returned is the volume of the
        /// contour prism, or 0 when none has been built.
        /// </summary>
        public double GetVolume(params object[] options)
        {
            var volType = VolumeType.ContourVolume;
            if (options != null)
            {
                if (options.Length > 0)
                {
                    if (options[0] != null)
                    {
                        if (options[0] is BRoom.VolumeType)
                        {
                            volType = (BRoom.VolumeType)options[0];
                        }
                    }
                }
            }
            if (volumeSolid != null)
            {
                return volumeSolid.Volume();
            }
            else return 0;
        }

        /// <summary>
        /// Returns a formula-backed result for the contour prism, or null when no prism exists.
        /// </summary>
        public VolumeResult GetVolumeResult(params object[] options)
        {
            var volType = VolumeType.ContourVolume;
            if (options != null)
            {
                if (options.Length > 0)
                {
                    if (options[0] != null)
                    {
                        if (options[0] is BRoom.VolumeType)
                        {
                            volType = (BRoom.VolumeType)options[0];
                        }
                    }
                }
            }
            if (volumeSolid != null)
            {
                return FormulaCreator.CreateVolumeResult(volumeSolid);
            }
            else return null;
        }

        /// <summary>
        /// An AreaType in options[0] selects the measurement, and FloorArea is the default. No
        /// polygons gives 0. For WoFlV areas the room's contribution factor is passed to AreaResult
        /// together with the polygons.
        /// </summary>
        public double GetArea(params object[] options)
        {
            var areaType = AreaType.FloorArea;
            if (options != null && options.Length > 0)
            {
                if (options[0] != null)
                {
                    if (options[0] is AreaType)
                    {
                        areaType = (AreaType)options[0];
                    }
                }
            }
            var polys = GetPolysOfAreaType2(areaType);
            if (polys == null || polys.Count == 0)
            {
                return 0;
            }

            AreaResult ar;
            if (areaType == AreaType.WoFlVArea)
            {
                ar = new AreaResult(polys, false, AreaProps.ContributionFactor);
            }
            else
            {
                ar = new AreaResult(polys, false);
            }

            return ar.Area;
        }

        /// <summary>
        /// Same selection as GetArea, but returns a formula result and null instead of 0 when no
        /// polygons come back; no contribution factor is applied here.
        /// </summary>
        public AreaResult GetAreaResult(params object[] options)
        {
            var areaType = AreaType.FloorArea;
            if (options != null)
            {
                if (options.Length > 0)
                {
                    if (options[0] != null)
                    {
                        if (options[0] is BRoom.AreaType)
                        {
                            areaType = (BRoom.AreaType)options[0];
                        }
                    }
                }
            }
            var polys = GetPolysOfAreaType2(areaType);
            if (polys == null || polys.Count == 0)
            {
                return null;
            }

            return FormulaCreator.CreateAreaResult(polys) as AreaResult;
        }

        /// <summary>
        /// The contour's Length, whatever options are given; BuildRoomLabel shows it under
        /// FloorOutline.
        /// </summary>
        public double GetLength(params object[] options)
        {
            return contour.Length;
        }

        public LengthResult GetLengthResult(params object[] options)
        {
            // The contour is lifted to the z of the room's transformation origin before the length
            // formula is built.
            return FormulaCreator.CreateLengthResult(new Poly3(contour, this.Transformation.Matrix.Origin.z)) as LengthResult;
        }

        /// <summary>
        /// The label is anchored at the contour centroid, unrotated and centred both ways; the text
        /// comes from BuildRoomLabel.
        /// </summary>
        public Vector3 GetAutoPosition(int childTextIndex)
        {
            return new Vector3(contour.GetCentroid());
        }

        public string GetAutoText(int childTextIndex)
        {
            string label = BuildRoomLabel();
            return label;
        }

        public double GetAutoAngle(int childTextIndex)
        {
            return 0;
        }

        public Brivelin.CyGUI.Drawing.HAlignment GetAutoHAlign(int childTextIndex)
        {
            return HAlignment.Center;
        }

        public Brivelin.CyGUI.Drawing.VAlignment GetAutoVAlign(int childTextIndex)
        {
            return VAlignment.Center;
        }

        #endregion

        #region Eigenschaften

        public AECMaterial InnerMat
        {
            get { return innerMat; }
        }

        public Poly2 Contour
        {
            get { return contour; }
        }

        public BStory Story
        {
            get { return this.parent as BStory; }
        }

        public BBuilding Building
        {
            get
            {
                var story = Story;
                if (story != null)
                {
                    return story.Building;
                }
                return null;
            }
        }

        /// <summary>
        /// Gets the Properies containing the object's type-specific human language identifier.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strCommonProps", AssignablePropertyType.Basic)]
        public RoomProperties Props
        {
            // Looked up by type in objectProps, so it is null if no RoomProperties entry is
            // present.
            get
            {
                return objectProps.GetTypedObject(typeof(RoomProperties)) as RoomProperties;
            }
        }

        /// <summary>
        /// Gets the Properties describing the room area texts.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strLabelProps", AssignablePropertyType.Extended)]
        public RoomLabelProperties LabelProps
        {
            get
            {
                return objectProps.GetTypedObject(typeof(RoomLabelProperties)) as RoomLabelProperties;
            }
        }

        [AssignableProperty(typeof(ResourceHelper), "strAreaProps", AssignablePropertyType.Extended)]
        public RoomAreaProperties AreaProps
        {
            get
            {
                return objectProps.GetTypedObject(typeof(RoomAreaProperties)) as RoomAreaProperties;
            }
        }

        public BaseFloor Floor
        {
            get { return floor; }
        }

        public Solid VolumeSolid
        {
            get { return volumeSolid; }
        }

        public BaseInternalCladding Cladding
        {
            get { return cladding; }
        }

        public int Number
        {
            get { return number; }
        }

        #endregion

        #region Serialization

        /// <summary>
        /// ObjectVersion is set to 2 before the base writes its data. The floor is stored as its
        /// guid, or Guid.Empty when there is none, which matches how OnReconstructReferences reads
        /// it back. The prism is not written; it is rebuilt after loading.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            ObjectVersion = 2;
            base.GetObjectData(info, context);

            info.AddValue("floor", floor == null ? System.Guid.Empty : floor.ObjectGuid);

            info.AddValue("contour", contour);

            info.AddValue("number", number);
        }

        #endregion

        #region privat

        /// <summary>
        /// Handler for rooms loaded from data below version 2: it creates their room text in the
        /// active view and then unsubscribes. Removal works with a new delegate instance because
        /// delegates to the same target and method compare equal.
        /// </summary>
        private void OnLoadDocumentFinished(DocumentEventArgs args)
        {
            if (ObjectVersion < 2)
            {
                var text = new BRoomText(objectDocument, this, Application.ActiveView, RoomTextProperties);
            }
            Application.DocManager.DocumentDeserialized -= new DocumentEventHandler(OnLoadDocumentFinished);
        }

        private string BuildRoomName()
        {
            // Resource text for strRoom, a space, then the number; number 12 gives the room text
            // followed by " 12".
            return string.Format("{0} {1}", ResourceHelper.GetString("strRoom"), number);
        }

        /// <summary>
        /// Scans every object on every foil of the story and links the first BaseFloor whose Room
        /// is this room, updating the fellow objects; without a story nothing happens.
        /// </summary>
        private void LinkFromPartner()
        {
            var story = this.parent as BStory;
            if (story == null)
                return;
            foreach (BFoil foil in story.Foils.BaseObjectList)
            {
                foreach (var bObject in ((BGroup)foil).BaseObjectList)
                {
                    var bIno = bObject as BaseFloor;
                    if (bIno != null)
                    {
                        if (!(bIno.Room == this))
                            continue;
                        floor = bIno;
                        HandleFellowObjects();
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// With a floor present, the fellow object list ends up holding exactly that floor: it is
        /// created if missing, otherwise cleared first.
        /// </summary>
        private void HandleFellowObjects()
        {
            if (floor == null)
            {
                return;
            }

            if (fellowObjects == null)
            {
                fellowObjects = new CyDialogFellowObjectList(this, 1);
            }
            else
            {
                fellowObjects.Clear();
            }
            fellowObjects.Add((ICyDialogFellowObject)floor);
        }

        private void RefreshBoundary(WallSegmentList wallSegs)
        {
            if (wallSegs == null || wallSegs.Count < 3)
            {
                return;
            }

            contour.Points.Clear();

            int m = contour.Points.Add(new Vector2(wallSegs[0].p2));
            for (int i = 0; i < wallSegs.Count; ++i)
            {
                foreach (WallSegment w in wallSegs)
                {
                    if (w.p1.NearEqual(contour.Points[contour.PointCount - 1]))
                    {
                        m = contour.Points.Add(new Vector2(w.p2));
                        break;
                    }
                }
            }
            contour.Winding = WindingRule.CounterClockwise;
        }

        /// <summary>
        /// Walks all four sides of every BaseWall on the foil and appends segments whose Reference
        /// has this room's guid. The match is by guid equality, not by object identity. A null foil
        /// or list adds nothing.
        /// </summary>
        private void ReadWallSegs(BFoil foil, WallSegmentList segments)
        {
            if (foil == null || segments == null)
            {
                return;
            }

            foreach (var del in ((BGroup)foil).BaseObjectList)
            {
                if (del is BaseWall)
                {
                    BaseWall wall = (BaseWall)del;
                    for (int i = 0; i < 4; ++i)
                    {
                        foreach (var wallseg in wall.WallSides[i].Segments)
                        {
                            if (wallseg.Reference != null)
                            {
                                if (wallseg.Reference.ObjectGuid == this.ObjectGuid)
                                {
                                    segments.Add(wallseg);
                                }
                            }
                        }
                    }
                }
            }
        }

        #region BuildLabelText

        /// <summary>
        /// Ermittelt den Raumtext.
        /// </summary>
        /// <returns>
        /// Der fertige Text.
        /// </returns>
        private string BuildRoomLabel()
        {
            // Builds the label one line per enabled flag. It returns the literal "strNoProperties"
            // when the room or label properties are missing.
            RoomProperties roomProps = Props;
            RoomLabelProperties labelProps = LabelProps;
            if (roomProps == null || labelProps == null)
            {
                return "strNoProperties";
            }

            StringBuilder labelBuilder = new StringBuilder();
            // The flags are visited in enum order. A flag is printed when all of its bits are set
            // in RoomLabels, and its prefix is looked up by its position i in that order, not by
            // its numeric value. Lines are joined with Environment.NewLine.
            var flagList = Enum.GetValues(typeof(RoomLabelProperties.RoomLabelFlags));
            for (int i = 0; i < flagList.Length; i++)
            {
                var flag = (RoomLabelProperties.RoomLabelFlags)flagList.GetValue(i);
                if (FlagSet.AllFlagsSet(labelProps.RoomLabels, flag))
                {
                    if (labelBuilder.Length > 0)
                    {
                        labelBuilder.Append(Environment.NewLine);
                    }
                    labelBuilder.Append(labelProps.GetLabelPrefix(i));

                    switch (flag)
                    {
                        case RoomLabelProperties.RoomLabelFlags.Name:
                            {
                                // An empty name is filled in here and written back into the
                                // properties, so showing the label also names the room.
                                string objectName = roomProps.ObjectName;
                                if (objectName == null || objectName.Length == 0)
                                {
                                    objectName = BuildRoomName();
                                    roomProps.ObjectName = objectName;
                                }
                                labelBuilder.Append(objectName);
                            }
                            break;

                        case RoomLabelProperties.RoomLabelFlags.Apartment:
                            {
                                // The apartment's object name is shown in parentheses; without an
                                // apartment the strNoAssignment text is shown.
                                if (Props.Apartment != null)
                                {
                                    labelBuilder.Append(string.Format("({0})", Props.Apartment.Props.ObjectName));
                                }
                                else
                                {
                                    labelBuilder.Append(ResourceHelper.GetString("strNoAssignment"));
                                }
                            }
                            break;

                        case RoomLabelProperties.RoomLabelFlags.FloorArea:
                            {
                                var unit = Application.Settings.Unit.Units[10];
                                if (unit != null)
                                {
                                    labelBuilder.Append(unit.FormatValue(GetArea(AreaType.FloorArea), true));
                                }
                            }
                            break;

                        case RoomLabelProperties.RoomLabelFlags.FloorOutline:
                            {
                                var unit = Application.Settings.Unit.Units[1];
                                if (unit != null)
                                {
                                    labelBuilder.Append(unit.FormatValue(GetLength(), true));
                                }
                            }
                            break;

                        case RoomLabelProperties.RoomLabelFlags.ContourVolume:
                            {
                                var unit = Application.Settings.Unit.Units[11];
                                if (unit != null)
                                {
                                    labelBuilder.Append(unit.FormatValue(GetVolume(VolumeType.ContourVolume), true));
                                }
                            }
                            break;

                        case RoomLabelProperties.RoomLabelFlags.Din277AreaUsage:
                            {
                                // The category is found from the area type entry, and the option
                                // selected by AreaTypeResult supplies the text shown after the
                                // category name.
                                var category = AECManager.AecTables.FindCategory(AreaProps.AreaTypeEntry);
                                if (category != null)
                                {
                                    var area = category.Options[AreaProps.AreaTypeResult];
                                    if (area != null)
                                    {
                                        if (area.Value != null)
                                        {
                                            labelBuilder.Append(string.Format("{0} {1}", category.ItemName, area.Value as string));
                                        }
                                    }
                                }
                            }
                            break;

                        case RoomLabelProperties.RoomLabelFlags.Din277NetAreaLower:
                            {
                                var unit = Application.Settings.Unit.Units[10];
                                if (unit != null)
                                {
                                    labelBuilder.Append(unit.FormatValue(GetArea(AreaType.Din277NetAreaLower), true));
                                }
                            }
                            break;

                        case RoomLabelProperties.RoomLabelFlags.Din277NetAreaUpper:
                            {
                                var unit = Application.Settings.Unit.Units[10];
                                if (unit != null)
                                {
                                    labelBuilder.Append(unit.FormatValue(GetArea(AreaType.Din277NetAreaUpper), true));
                                }
                            }
                            break;

                        case RoomLabelProperties.RoomLabelFlags.Din277NetAreaSum:
                            {
                                var unit = Application.Settings.Unit.Units[10];
                                if (unit != null)
                                {
                                    labelBuilder.Append(unit.FormatValue(GetArea(AreaType.Din277NetAreaSum), true));
                                }
                            }
                            break;

                        case RoomLabelProperties.RoomLabelFlags.Din277NetVolume:
                            {
                                var unit = Application.Settings.Unit.Units[11];
                                if (unit != null)
                                {
                                    labelBuilder.Append(unit.FormatValue(GetVolume(VolumeType.Din277NetVolume), true));
                                }
                            }
                            break;

                        case RoomLabelProperties.RoomLabelFlags.WoFlVAreaType:
                            {
                                // Only exact factors are matched: 0 shows the no-reduction text,
                                // and 0.25 and 0.5 show their own texts. Any other value, for
                                // example 0.75, falls through to the strReducedByTo_1_00 text.
                                double cFact = AreaProps.ContributionFactor;
                                if (cFact == 0)
                                {
                                    labelBuilder.Append(ResourceHelper.GetString("strAreaNoReduction"));
                                }
                                else
                                {
                                    if (cFact == 0.25)
                                    {
                                        labelBuilder.Append(ResourceHelper.GetString("strReducedByTo_0_25"));
                                    }
                                    else if (cFact == 0.5)
                                    {
                                        labelBuilder.Append(ResourceHelper.GetString("strReducedByTo_0_50"));
                                    }
                                    else
                                    {
                                        labelBuilder.Append(ResourceHelper.GetString("strReducedByTo_1_00"));
                                    }
                                }
                            }
                            break;

                        case RoomLabelProperties.RoomLabelFlags.WoFlVArea:
                            {
                                var unit = Application.Settings.Unit.Units[10];
                                if (unit != null)
                                {
                                    labelBuilder.Append(unit.FormatValue(GetArea(AreaType.WoFlVArea), true));
                                }
                            }
                            break;
                    }
                }
            }
            return labelBuilder.ToString();
        }

        #endregion

        #region Polyvolumes

        /// <summary>
        /// Compares only the first contour of each polygon. For each non-degenerate edge of p1
        /// whose slope atan2(dz, horizontal length) is within the tolerance, it looks for an edge
        /// of p2 running the opposite way, with both ends within 1e-5. A matching edge means the
        /// two faces of the solid meet along that edge. A tolerance of double.MaxValue accepts
        /// edges of any slope.
        /// </summary>
        private static bool IsPolyEqual(Poly3Ex p1, Poly3Ex p2, double toleranceToHorizontal)
        {
            // Maximal-Toleranz: Wenn zwei Seiten miteinander fuchteln, dann um 1/100mm.
            double eps = 0.00001;
            var poly3_0 = p1.Contours[0];
            var poly3_1 = p2.Contours[0];
            for (int i = 0; i < poly3_0.Points.Count; i++)
            {
                int j = i + 1;
                if (j >= poly3_0.Points.Count)
                {
                    j = 0;
                }
                var p0 = poly3_0.Points[i];
                var p1_ = poly3_0.Points[j];
                var line = p1_ - p0;
                if (Util.Abs(line.Length) < eps)
                    continue;
                double l2 = Util.Sqrt(line.x * line.x + line.y * line.y);
                double unitAngle = Util.Atan2(line.z, l2);
                var angleAbs = Util.Abs(unitAngle);
                if (angleAbs > toleranceToHorizontal)
                    continue;
                for (int k = 0; k < poly3_1.Points.Count; k++)
                {
                    int l = k + 1;
                    if (l >= poly3_1.Points.Count)
                    {
                        l = 0;
                    }
                    var q0 = poly3_1.Points[k];
                    var q1 = poly3_1.Points[l];
                    var line2 = q1 - q0;
                    if (Util.Abs(line2.Length) < eps)
                        continue;
                    if (p0.GetDistanceTo(q1) < eps && p1_.GetDistanceTo(q0) < eps)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Returns the first polygon in areaList that shares a near-horizontal edge with basePoly,
        /// or null.
        /// </summary>
        private static Poly3Ex ComputeUpperFloor4DIN(Poly3Ex basePoly, Poly3ExList areaList, double toleranceToHorizontal)
        {
            foreach (var poly in areaList)
            {
                if (IsPolyEqual(basePoly, poly, toleranceToHorizontal))
                {
                    return poly;
                }
            }
            return null;
        }

        /// <summary>
        /// Sorts the prism's faces by the z part of the normal: about 0 is vertical, about +1 is
        /// ceiling, about -1 is floor, and any other positive z is roof. Tilted faces pointing
        /// downwards are dropped. Any exception, including a missing volume solid, is logged and
        /// gives an empty list.
        /// </summary>
        private Poly3ExList GetPolysOfAreaType(AreaType type)
        {
            try
            {
                var polyVolumeCover = new Poly3ExList();
                var allVertical = new Poly3ExList();
                var verticalMatchingFloor = new Poly3ExList();
                var upperCovers = new Poly3ExList();
                var lowerCovers = new Poly3ExList();
                var roofPolys = new Poly3ExList();
                double tolMargin = 0.00001;
                foreach (var PolySit in volumeSolid.FacesPolys())
                {
                    var normalAtPolySit = PolySit.GetPolygonPlane().Normal;
                    if (Util.Abs(normalAtPolySit.z) < tolMargin)
                    {
                        allVertical.Add(PolySit);
                    }
                    else if (Util.Abs(normalAtPolySit.z - 1) < tolMargin)
                    {
                        upperCovers.Add(PolySit);
                    }
                    else if (Util.Abs(normalAtPolySit.z + 1) < tolMargin)
                    {
                        lowerCovers.Add(PolySit);
                    }
                    else if (normalAtPolySit.z > tolMargin)
                    {
                        roofPolys.Add(PolySit);
                    }
                }
                // This value corresponds to PI/180 and in radians not in euler angles...
                double evenFloorToleranceVerticalFloorMargin = 0.017453292519943295;
                var apprFloorPoly = new Poly3ExList();
                foreach (var polyExSit in allVertical)
                {
                    bool isReference = false;
                    if (ComputeUpperFloor4DIN(polyExSit, roofPolys, evenFloorToleranceVerticalFloorMargin) != null)
                    {
                        if (ComputeUpperFloor4DIN(polyExSit, upperCovers, double.MaxValue) == null)
                        {
                            verticalMatchingFloor.Add(polyExSit);
                            isReference = true;
                        }
                    }
                    if (!isReference)
                    {
                        apprFloorPoly.Add(polyExSit);
                    }
                }
                allVertical = apprFloorPoly;


                // Only the four VolumeSolid area types select a list; any other type returns the
                // empty list created above.
                switch (type)
                {
                    case AreaType.VolumeSolidCeilingArea:
                        polyVolumeCover = upperCovers;
                        break;

                    case AreaType.VolumeSolidJambWallArea:
                        polyVolumeCover = verticalMatchingFloor;
                        break;

                    case AreaType.VolumeSolidRoofArea:
                        polyVolumeCover = roofPolys;
                        break;

                    case AreaType.VolumeSolidWallArea:
                        polyVolumeCover = allVertical;
                        break;
                }
                return polyVolumeCover;
            }
            catch (Exception exc)
            {
                Logging.Log(this, "Area calculator not functional", exc.Message, LoggingType.Error);
                return new Poly3ExList();
            }
        }

        /// <summary>
        /// Meassures a Rooms contour and returns a specific type.
        /// </summary>
        /// <returns>The Results as 3D Polygon</returns>
        private Poly3ExList GetPolysOfAreaType2(AreaType type)
        {
            // Null is returned when the document has no AEC environment or no top view, because
            // chimney and opening footprints are taken from the top view.
            BEnvironment env = AECManager.GetEnvironment(objectDocument);
            if (env == null)
            {
                return null;
            }

            ViewMan2D v = objectDocument.GetViewManTopView();
            if (v == null)
            {
                return null;
            }

            Poly2 conturToProcess;

            switch (type)
            {
                // The floor's contour is preferred; if neither it nor the room contour is valid,
                // the contour is rebuilt, shrunk by the paneling and cut by the floor-level
                // niches.
                case AreaType.FloorArea:
                    {
                        if (this.Floor != null && this.Floor.Contour != null)
                        {
                            conturToProcess = new Poly2(this.Floor.Contour);
                        }
                        else
                        {
                            conturToProcess = new Poly2(this.contour);
                        }
                        if (!conturToProcess.IsValid || conturToProcess.PointCount == 0)
                        {
                            conturToProcess = this.CreateContour(true, true, null);
                        }
                    }
                    break;
                case AreaType.Din277NetAreaLower:
                case AreaType.Din277NetAreaUpper:
                case AreaType.Din277NetAreaSum:
                    {
                        // Daten für DIN-277-Auswertung holen
                        conturToProcess = this.CreateContour(true, false, null);
                    }
                    break;
                case AreaType.WoFlVArea:
                    {
                        // Im Gegensatz zur Funktion FloorArea hier die Raumausdehnung getriggert
                        // durch die angrenzenden Wände ermitteln.
                        conturToProcess = this.CreateContour(true, false, null);
                    }
                    break;
                default:
                    {
                        // The VolumeSolid types are answered from the faces of the stored prism,
                        // not from this pipeline.
                        return GetPolysOfAreaType(type);
                    }
            }

            if (conturToProcess == null || conturToProcess.PointCount == 0)
            {
                return null;
            }

            // Uebernehmen der Waende, welche den Raum einkapseln.
            BaseObjectCollList wallsList = env.GetObjects(ObjectSearchScope.GivenObject, this, (ObjectTypeFilter)null);

            BStory story = this.Story;
            if (story != null)
            {
                BaseObjectCollList oppoList = env.GetObjects(ObjectSearchScope.GivenObject, story.Building, new ObjectTypeFilter(typeof(BaseChimney)));
                foreach (var oppo in oppoList)
                {
                    if (!wallsList.Contains(oppo))
                    {
                        BaseChimney chimney = oppo as BaseChimney;
                        if (chimney != null)
                        {
                            Poly2 niche = chimney.GetPoly2D(v);
                            if (this.contour.IsAnyPointInside(niche))
                            {
                                wallsList.Add(chimney);
                            }
                        }
                    }
                }
            }

            // Obstacle footprints that the clip below intersects with the processed contour;
            // invalid pieces are dropped.
            Poly2List polysOfAreaType = PartitionPolygons(type, wallsList, v);

            // Flächen der Sockel neben den Wänden abziehen.
            Poly2List nichePolyList = null;
            if (polysOfAreaType.Count > 0)
            {
                nichePolyList = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, new Poly2Ex(conturToProcess), polysOfAreaType);
                nichePolyList.RemoveInvalidPolygons();
            }
            else
            {
                // Kontur lassen wie sie ist.
                nichePolyList = new Poly2List(1);
            }

            // When clipping leaves nothing, or there were no obstacles, the processed contour
            // itself becomes the base of the extrusion.
            if (nichePolyList.Count == 0)
            {
                conturToProcess.Winding = WindingRule.CounterClockwise;
                nichePolyList.Add(conturToProcess);
            }

            // The solid starts at Level, which already includes the floor thickness, and its
            // height is the story height minus that thickness. For example, a story at 3.00 with
            // height 2.75 and a 0.15 floor gives z 3.15 to 5.75, so the top matches the story top.
            double elevation = Level;
            double height = 10.0;
            if (Story != null)
            {
                height = Story.Height;
            }
            if (Floor != null)
            {
                height -= Floor.FloorProps.Thickness;
            }
            Solid nichePolyVolume = new Solid();
            nichePolyVolume.PolyBoxWithHoles(nichePolyList, elevation, height);
            // Only WoFlV areas add the deep opening niches along the walls to the solid.
            if (type == AreaType.WoFlVArea)
            {
                SubtractNichesFromSolid(nichePolyVolume, conturToProcess);
            }

            BaseObjectCollList roofReferences = null;
            if (story != null)
            {
                roofReferences = env.GetObjects(ObjectSearchScope.GivenObject, story.Building, new ObjectTypeFilter(typeof(BaseRoof)));
            }

            // Roofs of the whole building are cut from the solid for every area type; stairs and
            // roof windows are handled only for the non-FloorArea types.
            FaceSubtraction(type, nichePolyVolume, wallsList, roofReferences);

            return PolygonsOfSolid(type, nichePolyVolume, elevation);
        }

        #region Polyvolume Subroutinen

        private Poly2List PartitionPolygons(AreaType type, BaseObjectCollList objects, ViewMan2D vm)
        {
            // Footprints of the floor's openings are always obstacles.
            Poly2List polys = new Poly2List();
            if (floor != null && floor.Openings.Count > 0)
            {
                foreach (var op in floor.Openings)
                {
                    var nichePoly = op.GetPoly2D(vm);
                    if (nichePoly != null)
                    {
                        polys.Add(nichePoly);
                    }
                }
            }
            // For floor areas, the contact footprint of every non-dormer wall, every support and
            // every chimney counts, without any height or size limit.
            if (type == AreaType.FloorArea)
            {
                foreach (var o in objects)
                {
                    BaseWall wall = o as BaseWall;
                    if (wall != null)
                    {
                        if (!wall.IsDormerWall)
                        {
                            AreaResult contactPolys = wall.GetAreaResult(WallAreaType.ContactArea) as AreaResult;
                            if (contactPolys != null)
                            {
                                if (contactPolys.Polygons != null)
                                {
                                    if (contactPolys.Polygons.Count > 0)
                                    {
                                        polys.Add(new Poly2(contactPolys.Polygons[0].Contours[0]));
                                    }
                                }
                            }
                        }
                    }
                    BaseSupport supp = o as BaseSupport;
                    if (supp != null)
                    {
                        AreaResult contactPolys = supp.GetAreaResult(BaseSupport.SupportAreaType.ContactArea) as AreaResult;
                        if (contactPolys != null)
                        {
                            if (contactPolys.Polygons != null)
                            {
                                if (contactPolys.Polygons.Count > 0)
                                {
                                    polys.Add(new Poly2(contactPolys.Polygons[0].Contours[0]));
                                }
                            }
                        }
                    }
                    BaseChimney chimney = o as BaseChimney;
                    if (chimney != null)
                    {
                        AreaResult contactPolys = chimney.GetAreaResult(BaseChimney.AreaType.ContactArea) as AreaResult;
                        if (contactPolys != null)
                        {
                            if (contactPolys.Polygons != null)
                            {
                                if (contactPolys.Polygons.Count > 0)
                                {
                                    polys.Add(new Poly2(contactPolys.Polygons[0].Contours[0]));
                                }
                            }
                        }
                    }
                }
                return polys;
            }
            bool clipWoFlv = (type == AreaType.WoFlVArea);
            foreach (var o in objects)
            {
                BaseWall wall = o as BaseWall;
                if (wall != null)
                {
                    // For DIN 277 every non-dormer wall counts, together with dormer walls taller
                    // than 1.5. For WoFlV only walls taller than 1.5 count, dormer or not; a 1.2
                    // high wall is left inside the area.
                    if ((!wall.IsDormerWall && !clipWoFlv) || wall.Height > 1.5)
                    {
                        AreaResult contactPolys = wall.GetAreaResult(WallAreaType.ContactArea) as AreaResult;
                        if (contactPolys != null)
                        {
                            if (contactPolys.Polygons != null)
                            {
                                if (contactPolys.Polygons.Count > 0)
                                {
                                    if (!clipWoFlv || contactPolys.Polygons[0].Area > MinContactArea)
                                    {
                                        polys.Add(new Poly2(contactPolys.Polygons[0].Contours[0]));
                                    }
                                }
                            }
                        }
                    }
                }
                BaseSupport supp = o as BaseSupport;
                if (supp != null)
                {
                    // For WoFlV, supports and chimneys count only above a height of 1.5 and only
                    // when their contact polygon is larger than MinContactArea; for DIN 277 all of
                    // them count.
                    if (!clipWoFlv || supp.Height > 1.5)
                    {
                        AreaResult contactPolys = supp.GetAreaResult(BaseSupport.SupportAreaType.ContactArea) as AreaResult;
                        if (contactPolys != null)
                        {
                            if (contactPolys.Polygons != null)
                            {
                                if (contactPolys.Polygons.Count > 0)
                                {
                                    if (!clipWoFlv || contactPolys.Polygons[0].Area > MinContactArea)
                                    {
                                        polys.Add(new Poly2(contactPolys.Polygons[0].Contours[0]));
                                    }
                                }
                            }
                        }
                    }
                }
                BaseChimney chimney = o as BaseChimney;
                if (chimney != null)
                {
                    if (!clipWoFlv || chimney.GetHeightInStory(Story) > 1.5)
                    {
                        AreaResult contactPolys = chimney.GetAreaResult(BaseChimney.AreaType.ContactArea) as AreaResult;
                        if (contactPolys != null)
                        {
                            if (contactPolys.Polygons != null)
                            {
                                if (contactPolys.Polygons.Count > 0)
                                {
                                    if (!clipWoFlv || contactPolys.Polygons[0].Area > MinContactArea)
                                    {
                                        polys.Add(new Poly2(contactPolys.Polygons[0].Contours[0]));
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return polys;
        }

        private static double SplitHeightDIN277_Init()
        {
            // Fallback used when the settings tables do not provide a split height.
            double height = 1.5;

            var aecSettings = AECManager.AecTables.Categories[AecConstants.AecTables.Settings];
            if (aecSettings != null)
            {
                var subSettings = aecSettings.Categories[AecConstants.AecTables.NetLayoutArea];
                if (subSettings != null)
                {
                    var suspZoneForArea = subSettings.Options[AecConstants.AecTables.SplitHeight];
                    if (suspZoneForArea != null)
                    {
                        if (suspZoneForArea.Value != null)
                        {
                            height = (double)suspZoneForArea.Value;
                        }
                    }
                }
            }
            return height;
        }

        private static TextProperties RoomTextPropertiesInit()
        {
            // Text defaults for BRoom read once, when the type is first initialised.
            TextProperties txtProp = new TextProperties(typeof(BRoom), 0);
            txtProp.ReadDefaults(new CyDialogDefaultsEventArgs(txtProp, false));
            return txtProp;
        }

        /// <summary>
        /// Helper for clipping the room volume solid
        /// for the room area calculation functionality.
        /// </summary>
        /// <param name="roomVolumeSolid">The room volume solid the niches are united with.</param>
        /// <param name="roomContourPoly">The room contour whose points are tagged with their wall segments.</param>
        private static void SubtractNichesFromSolid(Solid roomVolumeSolid, Poly2 roomContourPoly)
        {
            // Each tagged contour edge gives its wall segment, and from that its wall. Windows and
            // other openings at level 0, at least 1 high, lying on that segment and deeper than
            // MinNicheDepth on the room side contribute a niche solid. Each niche is transformed
            // into place and united with the room solid, so the niche floor counts toward the
            // area. Doors and holes never contribute.
            var nicheList = new SolidCollList();
            for (int i = 0; i < roomContourPoly.EdgeCount; ++i)
            {
                var wallSeg = roomContourPoly.Points[i].Tag as WallSegment;
                if (wallSeg == (WallSegment)null)
                    continue;
                var wall = wallSeg.WallSide.Owner;
                if (wall == null)
                    continue;
                foreach (var bop in wall.Openings)
                {
                    if (bop is BaseDoor || bop is BaseHole)
                    {
                        continue;
                    }
                    // Nur Türen/Fenster am ZGR-Boden, nur bis Türbrüstungshoehe haben Einfluss auf den Raumboden.
                    if (!bop.Level.NearZero())
                        continue;
                    // Zu niedrige Objekte nicht beruecksichtigen!
                    if (bop.Height < 1)
                        continue;
                    // Oeffnung auf der Wand muesste auch auf dem Raumsegment liegen!
                    if (!bop.IsInsideWallSegment(wallSeg))
                        continue;
                    // Welche Raumseite ist die Innenseite?
                    var inRoom = wallSeg.WallSide.GetNormal();
                    // The opening's reference normal is compared with the room-side normal of the
                    // wall side to decide on which face the niche is measured.
                    bool isInRoom = bop.RefNormal.NearEqual(inRoom);
                    // Halb gelagerte Zargen schneiden nur auf der Innenseite der Wand in den Bodenaufbau ein
                    if (bop is BaseCutOut && !isInRoom)
                        continue;
                    if (bop.GetNicheDepth(isInRoom) <= MinNicheDepth)
                        continue;
                    var niche = bop.GetNicheSolid(isInRoom, true, wallSeg.PanelingThickness);
                    if (niche != null)
                    {
                        if (!niche.IsEmpty)
                        {
                            niche.Transform(bop.Transformation.Matrix);
                            nicheList.Add(niche);
                        }
                    }
                }
            }

            if (nicheList.Count > 0)
            {
                foreach (var polyVol in nicheList)
                {
                    roomVolumeSolid.Union(polyVol);
                }
            }
        }

        private static void FaceSubtraction(AreaType type, Solid nicheSubtrahend, BaseObjectCollList ObjectCollection, BaseObjectCollList roofCollection)
        {
            // Each building roof's solid above the internal cladding is subtracted, so headroom
            // under sloped roofs is removed before slicing.
            if (roofCollection != null && roofCollection.Count > 0)
            {
                foreach (var obj in roofCollection)
                {
                    var roof = obj as BaseRoof;
                    if (roof != null)
                    {
                        var cutter = roof.GetRoofSolid(eRoofSolidTyp.AboveInternalCladding, 0, true);
                        if (cutter != null)
                        {
                            if (!cutter.IsEmpty)
                            {
                                nicheSubtrahend.Difference(cutter);
                            }
                        }
                    }
                }
            }
            // Stairs inside the room are cut out for DIN 277 areas. For WoFlV areas they are cut
            // out only with more than 3 steps, so a stair with 4 steps is cut and one with 3 is
            // not. Solid landings and staircases use their flight panel thickness for the cutter.
            // A SystemException while building the cutter is logged and that stair is skipped.
            if (type != AreaType.FloorArea)
            {
                foreach (var obj in ObjectCollection)
                {
                    BaseStair stair = obj as BaseStair;
                    if (stair != null)
                    {
                        Solid stairCutterObj;
                        try
                        {
                            var stairProps = stair.StairProps;
                            if (stairProps != null)
                            {
                                if (stairProps.StairType == eStairType.SolidLanding || stairProps.StairType == eStairType.SolidStaircase)
                                {
                                    stairCutterObj = stair.GetReplacementSolid(stairProps.FlightpanelThickness, 11, true);
                                }
                                else
                                {
                                    stairCutterObj = stair.GetReplacementSolid(0, 11, true);
                                }
                            }
                            else
                            {
                                stairCutterObj = stair.GetReplacementSolid(0, 11, true);
                            }
                        }
                        catch (SystemException excs)
                        {
                            Logging.Log(null, "Treppen-Solid-Empty?", excs.Message, LoggingType.Error);
                            stairCutterObj = null;
                        }
                        if (stairCutterObj != null)
                        {
                            if (!stairCutterObj.IsEmpty)
                            {
                                switch (type)
                                {
                                    case AreaType.FloorArea:
                                        break;
                                    case AreaType.Din277NetAreaLower:
                                    case AreaType.Din277NetAreaUpper:
                                    case AreaType.Din277NetAreaSum:
                                        nicheSubtrahend.Difference(stairCutterObj);
                                        break;
                                    case AreaType.WoFlVArea:
                                        if (stair.StairProps.StairSteps > 3)
                                        {
                                            nicheSubtrahend.Difference(stairCutterObj);
                                        }
                                        break;
                                }
                            }
                        }
                    }
                }
            }
            // Each roof window's niche solid is handed to the window and then united with the room
            // solid.
            if (type != AreaType.FloorArea)
            {
                foreach (var obj in ObjectCollection)
                {
                    BaseRoofWindow rw = obj as BaseRoofWindow;
                    if (rw != null)
                    {
                        var nicheCutoutSolid = rw.GetNicheSolid(true, true, 0);
                        if (nicheCutoutSolid != null)
                        {
                            if (!nicheCutoutSolid.IsEmpty)
                            {
                                rw.SetNicheSolidByOwnerRoom(nicheCutoutSolid);

                                nicheSubtrahend.Union(nicheCutoutSolid);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns null for a missing or empty solid. Faces are taken from planes given by a normal
        /// and an offset: Plane(-Z, -elevation) is the plane z = elevation, so its faces are the
        /// solid's bottom. They are reverted to face upward and tagged with an area factor and a
        /// kind.
        /// </summary>
        private static Poly3ExList PolygonsOfSolid(AreaType type, Solid polyVolume, double elevation)
        {
            if (polyVolume == null || polyVolume.IsEmpty)
            {
                return null;
            }

            var polyList = new Poly3ExList();

            switch (type)
            {
                case AreaType.FloorArea:
                    {
                        var horzFaces = polyVolume.GetFacesPolysPlaneSpecific(new Plane(Vector3.negativeUnitZ, -elevation));
                        for (int i = 0; i < horzFaces.Count; i++)
                        {
                            var face = horzFaces[i];
                            face.Revert();
                            face.Tag = new RoomAreaPolyInfo(1, AreaPolyType.Floor);
                        }
                        polyList.AddRange(horzFaces);
                    }
                    break;

                case AreaType.Din277NetAreaLower:
                case AreaType.Din277NetAreaUpper:
                case AreaType.Din277NetAreaSum:
                    {
                        // The bottom faces are first tagged as the lower DIN area. With elevation
                        // 3.15 and a split height of 1.5, the split plane lies at z 4.65.
                        var horzFaces = polyVolume.GetFacesPolysPlaneSpecific(new Plane(Vector3.negativeUnitZ, -elevation));
                        for (int i = 0; i < horzFaces.Count; i++)
                        {
                            var face = horzFaces[i];
                            face.Revert();
                            face.Tag = new RoomAreaPolyInfo(1, AreaPolyType.Din277NetAreaLower);
                        }

                        var lowerSolid = new Solid();
                        var upperSolid = new Solid();
                        Plane sp = new Plane(Vector3.unitZ, elevation + SplitHeightDIN277);
                        polyVolume.Split(sp, lowerSolid, upperSolid, -1);

                        var upperHorzFaces = upperSolid.GetFacesPolysPlaneSpecific(sp);
                        for (int i = 0; i < upperHorzFaces.Count; i++)
                        {
                            var face = upperHorzFaces[i];
                            face.Tag = new RoomAreaPolyInfo(1, AreaPolyType.Din277NetAreaUpper);
                        }

                        // FaceMatching replaces the bottom faces by their overlap with the faces
                        // on the split plane. Lower and Sum return those faces, and Upper and Sum
                        // return the split-plane faces.
                        FaceMatching(horzFaces, upperHorzFaces);

                        if (type == AreaType.Din277NetAreaLower || type == AreaType.Din277NetAreaSum)
                        {
                            polyList.AddRange(horzFaces);
                        }
                        if (type == AreaType.Din277NetAreaUpper || type == AreaType.Din277NetAreaSum)
                        {
                            polyList.AddRange(upperHorzFaces);
                        }
                    }
                    break;

                case AreaType.WoFlVArea:
                    {
                        // The solid is split at elevation + 1, and faces on that plane from the
                        // second part are tagged with factor 0.5. The first part is split again at
                        // elevation + 2, and faces on that plane from its second part are tagged
                        // with factor 1. FaceMatching then limits the 0.5 faces to their overlap
                        // with the 1 faces, and both lists are returned.
                        var lowerSolid100 = new Solid();
                        var upperSolid50 = new Solid();
                        Plane sp1 = new Plane(Vector3.unitZ, elevation + 1);
                        polyVolume.Split(sp1, lowerSolid100, upperSolid50, -1);

                        // Die 50 % im oberen Abschnitt
                        var horzFaces50 = upperSolid50.GetFacesPolysPlaneSpecific(sp1);
                        for (int i = 0; i < horzFaces50.Count; i++)
                        {
                            var face = horzFaces50[i];
                            face.Tag = new RoomAreaPolyInfo(0.5, AreaPolyType.WoFlVArea50);
                        }

                        var lowerSolid = new Solid();
                        var upperSolid100 = new Solid();
                        Plane sp2 = new Plane(Vector3.unitZ, elevation + 2);
                        lowerSolid100.Split(sp2, lowerSolid, upperSolid100, -1);

                        // Die 100 % im oberen Hoehenabschnitt
                        var horzFaces100 = upperSolid100.GetFacesPolysPlaneSpecific(sp2);
                        for (int i = 0; i < horzFaces100.Count; i++)
                        {
                            var face = horzFaces100[i];
                            face.Tag = new RoomAreaPolyInfo(1, AreaPolyType.WoFlVArea100);
                        }

                        FaceMatching(horzFaces50, horzFaces100);

                        polyList.AddRange(horzFaces50);
                        polyList.AddRange(horzFaces100);
                    }
                    break;
            }

            return polyList;
        }

        /// <summary>
        /// Ersetzt die Flaechen in polys1 durch ihren Verschnitt mit den Flaechen aus polys2.
        /// </summary>
        /// <param name="polys1">Die zu verschneidenden Flaechen; werden ersetzt.</param>
        /// <param name="polys2">Die Flaechen, mit denen verschnitten wird.</param>
        private static void FaceMatching(Poly3ExList polys1, Poly3ExList polys2)
        {
            // Leaves polys1 unchanged when either list is empty. Otherwise each face in polys1 is
            // intersected with the 2D outlines of polys2. The results rebuild polys1 at the z of
            // its first original point, carrying the first original's tag. Clockwise results are
            // added as holes after all outer faces are in place.
            if (polys1.Count == 0 || polys2.Count == 0)
            {
                return;
            }

            var poly2DList = new Poly2List(polys2.Count);
            foreach (var poly in polys2)
            {
                var poly2D = new Poly2(poly.Contours[0]);
                var stat_m = poly2DList.Add(poly2D);
            }

            var clippedList = new Poly2List();
            foreach (var poly in polys1)
            {
                var poly2 = new Poly2Ex(poly);
                var clippedAreas = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, poly2, poly2DList);
                if (clippedAreas != null)
                {
                    if (clippedAreas.Count > 0)
                    {
                        clippedList.AddRange(clippedAreas);
                    }
                }
            }

            // The height and tag are read before the Clear below, because all results share the
            // first face's plane and tag.
            var zVal = polys1[0].Contours[0].Points[0].z;
            var obj = polys1[0].Tag;

            polys1.Clear();
            foreach (var poly in clippedList)
            {
                if (poly.IsValid)
                {
                    if (poly.Winding != WindingRule.Clockwise)
                    {
                        Poly3Ex newPoly = new Poly3Ex(new Poly3(poly, zVal));
                        newPoly.Tag = obj;
                        int stat_m = polys1.Add(newPoly);
                    }
                }
            }

            foreach (var poly in clippedList)
            {
                if (poly.IsValid)
                {
                    if (poly.Winding != WindingRule.CounterClockwise)
                    {
                        Poly3 hole = new Poly3(poly, zVal);
                        bool x = polys1.AddHole(hole);
                    }
                }
            }
        }

        #endregion

        #endregion

        #endregion

        #region Enums

        /// <summary>
        /// Tags set on result faces by PolygonsOfSolid, each paired there with an area factor of 1
        /// or 0.5.
        /// </summary>
        public enum AreaPolyType
        {
            Floor = 0,
            Din277NetAreaLower = 1,
            Din277NetAreaUpper = 2,
            WoFlVArea50 = 3,
            WoFlVArea100 = 4,
        }

        /// <summary>
        /// FloorArea to WoFlVArea run through the clipped-solid pipeline in GetPolysOfAreaType2;
        /// the VolumeSolid types are answered by GetPolysOfAreaType from the stored prism.
        /// </summary>
        public enum AreaType
        {
            FloorArea = 0,
            Din277NetAreaLower = 1,
            Din277NetAreaUpper = 2,
            Din277NetAreaSum = 3,
            WoFlVArea = 4,
            VolumeSolidWallArea = 5,
            VolumeSolidCeilingArea = 6,
            VolumeSolidRoofArea = 7,
            VolumeSolidJambWallArea = 8,
        }

        /// <summary>
        /// Passed as options[0] to GetVolume, which parses the value and returns the prism volume.
        /// </summary>
        public enum VolumeType
        {
            ContourVolume = 0,
            Din277NetVolume = 1,
        }

        #endregion
    }
    #endregion
}
