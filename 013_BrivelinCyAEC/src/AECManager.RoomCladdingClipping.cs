/*
 * Works out which rooms, openings, chimneys and claddings a given ceiling, roof, chimney or
 * support overlaps, and subtracts clipping solids from room volumes and internal claddings. The
 * collector methods test each candidate against the reference elements and add matches to a
 * caller-supplied list through AddUniqueItemsToList. The subtracting methods then cut solids out
 * of those elements. The chimney entry points, which run only while the static clipping flag is
 * set, fetch document-wide element lists, find the rooms a chimney touches, re-clip roofs, floors,
 * ceilings and those rooms, and finish with the internal claddings of roof-clipped rooms.
 * Claddings and floors are taken out of the view manager before their geometry changes and
 * reinserted afterwards.
 */
namespace Brivelin.CyAEC
{
    using Brivelin.CyAEC.Elements;
    using Brivelin.CyAEC.Elements.Roof;
    using Brivelin.CyAEC.Elements.Wall;
    using Brivelin.CyAEC.Model;
    using Brivelin.CyCatalog;
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyGUI;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Geo2D;
    using Brivelin.CyNcStruct;
    using Brivelin.CySolid;
    using Brivelin.CySolid.Collections;
    using Brivelin.PrilaZo;
    using Infragistics.Win;
    using Infragistics.Win.UltraWinTabControl;
    using Infragistics.Win.UltraWinTree;
    using System;
    using System.Collections.Generic;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    public sealed partial class AECManager
    {
        /// <summary>
        /// Adds to obList each opening in the search scope whose opening solid overlaps the union
        /// of the ceiling's solids. It acts only when clipObjectType is Ceiling and refObject is a
        /// BaseCeiling with at least one solid. It returns nothing, so the caller sees results only
        /// through obList.
        /// </summary>
        private static void ClipCeilings(BEnvironment environment, ObjectSearchScope searchScope, BaseObject parent, ClipObjectType clipObjectType, BaseObject refObject, BaseObjectCollList obList)
        {
            if ((refObject != null) && (obList != null))
            {
                BaseObjectCollList objects = environment.GetObjects(searchScope, parent, typeof(BaseOpening), true);
                if (objects.Count != 0)
                {
                    if (clipObjectType == ClipObjectType.Ceiling)
                    {
                        BaseCeiling ceiling = refObject as BaseCeiling;
                        if ((ceiling != null) && ((ceiling.Solids != null) && (ceiling.Solids.Count != 0)))
                        {
                            // The union is built on a new Solid made from the first ceiling solid,
                            // and each further solid is merged in turn; with one solid the loop
                            // does not run.
                            Solid solid = new Solid(ceiling.Solids[0]);
                            for (int i = 1; i < ceiling.Solids.Count; i++)
                            {
                                solid.Union(ceiling.Solids[i]);
                            }
                            foreach (BaseOpening opening in objects)
                            {
                                if (opening.OpeningSolid != null)
                                {
                                    // Openings whose parent is a wall are skipped, so only
                                    // openings hosted by other elements count. The intersection is
                                    // given a clone of the opening solid, not OpeningSolid itself.
                                    if (!(opening.Parent is BaseWall) && !solid.Intersectioned((Solid) opening.OpeningSolid.Clone()).IsEmpty)
                                    {
                                        AddUniqueItemsToList(obList, opening);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds to obList each chimney in the scope whose rectangular footprint passes the ceiling
        /// contour's IsAnyPointInside test. It acts only for the Ceiling clip type with a
        /// BaseCeiling reference.
        /// </summary>
        private static void ClipChimneys(BEnvironment environment, ObjectSearchScope searchScope, BaseObject parent, ClipObjectType clipObjectType, BaseObject refObject, BaseObjectCollList obList)
        {
            if ((refObject != null) && (obList != null))
            {
                BaseObjectCollList objects = environment.GetObjects(searchScope, parent, typeof(BaseChimney));
                if (objects.Count != 0)
                {
                    if (clipObjectType == ClipObjectType.Ceiling)
                    {
                        BaseCeiling ceiling = refObject as BaseCeiling;
                        if (ceiling == null)
                        {
                            return;
                        }
                        foreach (BaseChimney chimney in objects)
                        {
                            Poly2 contour = new Poly2();
                            // The footprint is a rectangle centred on the chimney's local origin;
                            // for example, width 0.6 and depth 0.4 give corners (±0.3, ±0.2). It
                            // is then moved into place by the chimney's transformation matrix.
                            int num = contour.Points.Add(new Vector2(-chimney.Width / 2.0, -chimney.Depth / 2.0));
                            int num2 = contour.Points.Add(new Vector2(chimney.Width / 2.0, -chimney.Depth / 2.0));
                            int num3 = contour.Points.Add(new Vector2(chimney.Width / 2.0, chimney.Depth / 2.0));
                            int num4 = contour.Points.Add(new Vector2(-chimney.Width / 2.0, chimney.Depth / 2.0));
                            contour.Transform(chimney.Transformation.Matrix);
                            if (ceiling.Contour.IsAnyPointInside(contour))
                            {
                                AddUniqueItemsToList(obList, chimney);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Re-clips the elements around one chimney, using only that chimney as the clipping body.
        /// Nothing happens for a null chimney or while the clipping flag is off.
        /// </summary>
        private static void ClipChimneys(BEnvironment environment, BaseChimney chim)
        {
            if (chim != null)
            {
                if (clipping)
                {
                    BStory StoreyFromFoil = GetStoryFromFoil(chim.Document, chim.Foil);
                    BaseObjectCollList refObjects = new BaseObjectCollList();
                    refObjects.Add(chim);
                    BaseObjectCollList objects = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true);
                    BaseObjectCollList list4 = GetBearers(environment, ObjectSearchScope.Document, null, true);
                    BaseObjectCollList ceilingList = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseFloor));
                    BaseObjectCollList chims = new BaseObjectCollList();
                    // chims receives the BRoom objects whose contour takes in the chimney
                    // footprint. That room list feeds the room clipping below and the cladding
                    // lookup after it.
                    ClipRooms(environment, ObjectSearchScope.Document, null, ClipObjectType.Chimney, refObjects, chims);
                    ClipRoofs(environment, objects, false);
                    ClipFloors(environment, ceilingList, null, refObjects, null, null, false, true);
                    ClipCeilings(environment, list4, null, null, refObjects, false);
                    // Each touched room rebuilds its dependent objects and then has the chimney's
                    // ClippingSolid subtracted from its volume. No ceilings, roofs or supports are
                    // passed.
                    ClipRooms(environment, chims, null, null, null, refObjects, true);
                    // Roof-clipped rooms among the touched rooms get a cladding, created if
                    // missing, and the others lose theirs. Claddings are therefore clipped last,
                    // after their rooms are settled.
                    BaseObjectCollList claddingList = GetRoofClippedCladdings(environment, chims);
                    // Claddings are clipped against the chimney alone. AdjustTakeOffs is false, so
                    // their solid geometry is not rebuilt first.
                    ClipInternalCladdings(environment, claddingList, null, null, refObjects, null, null, false);
                }
            }
        }

        /// <summary>
        /// Clips each internal cladding against the solids gathered from the optional lists. The
        /// lists are ceilings on the cladding room's storey, chimney clipping solids, support
        /// solids and two solids per roof. Rooflight openings are then cut out. Each list must hold
        /// only the type its loop casts to: claddings, ceilings, roof windows, chimneys, supports
        /// and roofs.
        /// </summary>
        private static void ClipInternalCladdings(BEnvironment environment, BaseObjectCollList claddingList, BaseObjectCollList ceilingList, BaseObjectCollList rooflights, BaseObjectCollList chims, BaseObjectCollList coreFloors, BaseObjectCollList solidsToClipAgainst, bool AdjustTakeOffs)
        {
            if ((claddingList != null) && (claddingList.Count != 0))
            {
                foreach (BaseInternalCladding cladding in claddingList)
                {
                    // The cladding leaves the view manager before it changes and goes back in at
                    // the end. The rebuild-failure path also reinserts it, so every cladding in
                    // the list ends up back in the view.
                    environment.Document.ViewManRemove(cladding, false);
                    if (AdjustTakeOffs)
                    {
                        try
                        {
                            cladding.ConstructSolidGeometry();
                        }
                        catch (Exception exception)
                        {
                            Logging.Log(null, A.PP.L(0x80c), exception, LoggingType.Debug);
                            // When rebuilding fails, the cladding is skipped. It is not
                            // clipped, but it is reinserted into the view.
                            environment.Document.ViewManInsert(cladding, false);
                            continue;
                        }
                    }
                    // A fresh solid list is built per cladding because the ceiling filter depends
                    // on that cladding's room storey.
                    SolidCollList solids = new SolidCollList();
                    if (ceilingList != null)
                    {
                        foreach (BaseCeiling ceiling in ceilingList)
                        {
                            // The ceiling's storey is taken from its foil and compared with == to
                            // the storey of the cladding's room.
                            if (GetStoryFromFoil(ceiling.Document, ceiling.Foil) == cladding.Room.Story)
                            {
                                int num = solids.Add(ceiling.ClipSolid);
                            }
                        }
                    }
                    if (chims != null)
                    {
                        foreach (BaseChimney chimney in chims)
                        {
                            // A chimney solid is used only when it is non-empty and passes
                            // IntegrityTest. The room clipping further down adds chimney solids
                            // without these checks.
                            if (!chimney.ClippingSolid.IsEmpty)
                            {
                                if (chimney.ClippingSolid.IntegrityTest)
                                {
                                    solids.Add(chimney.ClippingSolid);
                                }
                            }
                        }
                    }
                    if (coreFloors != null)
                    {
                        // The coreFloors list is read as supports, and every solid of each support
                        // is added.
                        foreach (BaseSupport support in coreFloors)
                        {
                            solids.AddRange(support.Solids);
                        }
                    }
                    if (solidsToClipAgainst != null)
                    {
                        foreach (BaseRoof roof in solidsToClipAgainst)
                        {
                            // The parameter named solidsToClipAgainst holds roofs. Each roof adds
                            // two solids, one above the internal cladding and one below the top
                            // side of its layer, so n roofs add 2n solids.
                            int num2 = solids.Add(GetRoofSolid(environment, roof, Elements.Roof.eRoofSolidTyp.AboveInternalCladding, true, true, true));
                            int num3 = solids.Add(GetRoofSolid(environment, roof, Elements.Roof.eRoofSolidTyp.BelowTopSideOfIntenalCladdingLayer, true, true, true));
                        }
                    }
                    // All gathered solids go to the cladding in one call. If every optional list
                    // is null, that list is empty.
                    cladding.ClipAgainstSolids(solids);
                    if (rooflights != null)
                    {
                        foreach (BaseRoofWindow window in rooflights)
                        {
                            // Every rooflight in the list is cut from every cladding, without
                            // filtering by storey or room, and only after clipping.
                            cladding.CutOutOpening(window);
                        }
                    }
                    environment.Document.ViewManInsert(cladding, false);
                }
            }
        }

        /// <summary>
        /// Does a full re-clip around one chimney, using every other element of the document as a
        /// clipping body and rebuilding takeoffs. The variable names do not match their contents.
        /// claddingList holds floors. roomsClippedByRoofs holds the bearers from GetBearers. list5
        /// holds supports, list6 roofs, list7 roof windows, and list9 the rooms the chimney
        /// touches.
        /// </summary>
        private static void ClipCladdings(BEnvironment environment, BaseChimney chim)
        {
            if (chim != null)
            {
                if (clipping)
                {
                    BaseObjectCollList solidsToClipAgainst = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseChimney));
                    // chim is removed here, so this pass clips rooms and claddings by the other
                    // chimneys only. ClipChimneys applies chim itself when both run through
                    // ClipCladdingsChimneys.
                    solidsToClipAgainst.Remove(chim);
                    BaseObjectCollList roomsClippedByRoofs = GetBearers(environment, ObjectSearchScope.Document, null, true);
                    BaseObjectCollList upstandBeams = GetBearers(environment, ObjectSearchScope.Document, null, WallType.UpstandBeam);
                    BaseObjectCollList list5 = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseSupport));
                    BaseObjectCollList list6 = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true);
                    BaseObjectCollList list7 = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoofWindow));
                    BaseObjectCollList claddingList = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseFloor));
                    BaseObjectCollList refObjects = new BaseObjectCollList();
                    refObjects.Add(chim);
                    BaseObjectCollList list9 = new BaseObjectCollList();
                    ClipRooms(environment, ObjectSearchScope.Document, null, ClipObjectType.Chimney, refObjects, list9);
                    ClipRoofs(environment, list6, false);
                    // Floors are clipped with upstand beams, the other chimneys, supports and
                    // roofs, and both boolean options are true.
                    ClipFloors(environment, claddingList, upstandBeams, solidsToClipAgainst, list5, list6, true, true);
                    ClipCeilings(environment, roomsClippedByRoofs, null, list6, solidsToClipAgainst, true);
                    // The touched rooms are rebuilt and cut by the bearers on their storey, the
                    // roofs, the supports and the other chimneys. The bearers are read as
                    // BaseCeiling inside that method.
                    ClipRooms(environment, list9, roomsClippedByRoofs, list6, list5, solidsToClipAgainst, true);
                    BaseObjectCollList roomClippedByRoofs = GetRoofClippedCladdings(environment, list9);
                    // Roof-clipped claddings of the touched rooms are rebuilt and then cut by the
                    // bearers, other chimneys, supports and roofs. The roof windows are passed as
                    // rooflights.
                    ClipInternalCladdings(environment, roomClippedByRoofs, roomsClippedByRoofs, list7, solidsToClipAgainst, list5, list6, true);
                }
            }
        }

        /// <summary>
        /// Runs the full pass with other elements first and then the pass using chim alone. Both
        /// callees repeat the null and clipping checks themselves.
        /// </summary>
        private static void ClipCladdingsChimneys(BEnvironment environment, BaseChimney chim)
        {
            if (chim != null)
            {
                if (clipping)
                {
                    ClipCladdings(environment, chim);
                    ClipChimneys(environment, chim);
                }
            }
        }

        /// <summary>
        /// Collects rooms in the scope that relate to the reference objects according to
        /// clipObjectType. It returns null when refObjects is null or empty, and the empty fetched
        /// list when the scope has no rooms. Otherwise it returns obList, which is left unchanged
        /// for a clip type the switch does not handle. Every reference object must have the type
        /// that case casts to.
        /// </summary>
        private static BaseObjectCollList ClipRooms(BEnvironment environment, ObjectSearchScope searchScope, BaseObject parent, ClipObjectType clipObjectType, BaseObjectCollList refObjects, BaseObjectCollList obList)
        {
            if ((refObjects == null) || (refObjects.Count == 0))
            {
                return null;
            }
            BaseObjectCollList objCollFromDocument = environment.GetObjects(searchScope, parent, typeof(BRoom));
            if (objCollFromDocument.Count == 0)
            {
                return objCollFromDocument;
            }
            switch (clipObjectType)
            {
                case ClipObjectType.Roof:
                    foreach (BRoom room in objCollFromDocument)
                    {
                        // A room already flagged as clipped by a roof is taken without a solid
                        // test. Other rooms are tested against the solid above the construction
                        // layer of each roof.
                        if (room.IsClippedByRoof())
                        {
                            AddUniqueItemsToList(obList, room);
                        }
                        else
                        {
                            foreach (BaseRoof roof in refObjects)
                            {
                                Solid solid = GetRoofSolid(environment, roof, Elements.Roof.eRoofSolidTyp.AboveConstructionLayer, true, false, false);
                                // An empty room volume is rebuilt before the test, because an
                                // empty volume would make the intersection empty and the room
                                // would never match. The check sits inside the roof loop, so it
                                // runs before each roof's test.
                                if (room.VolumeSolid.IsEmpty)
                                {
                                    room.CreateDependentObjects();
                                }
                                if (!room.VolumeSolid.Intersectioned((Solid) solid.Clone()).IsEmpty)
                                {
                                    AddUniqueItemsToList(obList, room);
                                }
                            }
                        }
                    }
                    break;

                case ClipObjectType.Ceiling:
                    foreach (BRoom room2 in objCollFromDocument)
                    {
                        foreach (BaseCeiling ceiling in refObjects)
                        {
                            // For ceilings the ceiling contour is tested against the room contour.
                            // In the chimney and support cases the room contour is the one doing
                            // the testing.
                            if (ceiling.Contour.IsAnyPointInside(room2.Contour))
                            {
                                AddUniqueItemsToList(obList, room2);
                            }
                        }
                    }
                    break;

                case ClipObjectType.Chimney:
                    foreach (BRoom room3 in objCollFromDocument)
                    {
                        foreach (BaseChimney chimney in refObjects)
                        {
                            Poly2 contour = new Poly2();
                            int num = contour.Points.Add(new Vector2(-chimney.Width / 2.0, -chimney.Depth / 2.0));
                            int num2 = contour.Points.Add(new Vector2(chimney.Width / 2.0, -chimney.Depth / 2.0));
                            int num3 = contour.Points.Add(new Vector2(chimney.Width / 2.0, chimney.Depth / 2.0));
                            int num4 = contour.Points.Add(new Vector2(-chimney.Width / 2.0, chimney.Depth / 2.0));
                            contour.Transform(chimney.Transformation.Matrix);
                            if (room3.Contour.IsAnyPointInside(contour))
                            {
                                AddUniqueItemsToList(obList, room3);
                            }
                        }
                    }
                    break;

                case ClipObjectType.Support:
                    foreach (BRoom room4 in objCollFromDocument)
                    {
                        foreach (BaseSupport support in refObjects)
                        {
                            // The support footprint uses SupportProps.Width and Depth to build the
                            // same centred rectangle as the chimney case, moved by the support's
                            // matrix.
                            Poly2 poly2 = new Poly2();
                            int num5 = poly2.Points.Add(new Vector2(-support.SupportProps.Width / 2.0, -support.SupportProps.Depth / 2.0));
                            int num6 = poly2.Points.Add(new Vector2(support.SupportProps.Width / 2.0, -support.SupportProps.Depth / 2.0));
                            int num7 = poly2.Points.Add(new Vector2(support.SupportProps.Width / 2.0, support.SupportProps.Depth / 2.0));
                            int num8 = poly2.Points.Add(new Vector2(-support.SupportProps.Width / 2.0, support.SupportProps.Depth / 2.0));
                            poly2.Transform(support.Transformation.Matrix);
                            if (room4.Contour.IsAnyPointInside(poly2))
                            {
                                AddUniqueItemsToList(obList, room4);
                            }
                        }
                    }
                    break;
            }
            return obList;
        }

        /// <summary>
        /// For each room, it gathers clipping solids from the optional lists, subtracts each one
        /// from the room volume, and fires a changed event only if the volume differs afterwards.
        /// With adjustTakeoffs set, dependent objects are rebuilt before measuring.
        /// </summary>
        private static void ClipRooms(BEnvironment environment, BaseObjectCollList roomColl, BaseObjectCollList ceilingsColl, BaseObjectCollList roofsColl, BaseObjectCollList supportsColl, BaseObjectCollList chimsColl, bool adjustTakeoffs)
        {
            if ((roomColl != null) && (roomColl.Count != 0))
            {
                foreach (BRoom room in roomColl)
                {
                    SolidCollList solids = new SolidCollList();
                    if (adjustTakeoffs)
                    {
                        room.CreateDependentObjects();
                    }
                    double num = 0.0;
                    if (room.VolumeSolid != null)
                    {
                        // This is the volume before clipping, kept only to decide whether to raise
                        // the event. It stays 0.0 when there is no volume solid.
                        num = room.VolumeSolid.Volume();
                    }
                    if (ceilingsColl != null)
                    {
                        foreach (BaseCeiling ceiling in ceilingsColl)
                        {
                            // Only ceilings on the room's storey that have a clip solid are used.
                            if (GetStoryFromFoil(ceiling.Document, ceiling.Foil) == room.Story)
                            {
                                if (ceiling.ClipSolid != null)
                                {
                                    int num2 = solids.Add(ceiling.ClipSolid);
                                }
                            }
                        }
                    }
                    if (roofsColl != null)
                    {
                        foreach (BaseRoof roof in roofsColl)
                        {
                            int num3 = solids.Add(GetRoofSolid(environment, roof, Elements.Roof.eRoofSolidTyp.AboveConstructionLayer, true, false, false));
                        }
                    }
                    if (supportsColl != null)
                    {
                        foreach (BaseSupport support in supportsColl)
                        {
                            solids.AddRange(support.Solids);
                        }
                    }
                    if (chimsColl != null)
                    {
                        foreach (BaseChimney chimney in chimsColl)
                        {
                            int num4 = solids.Add(chimney.ClippingSolid);
                        }
                    }
                    // Each subtraction is wrapped on its own, so one failing solid does not stop
                    // the rest. A BaseException is ignored silently, and any other exception is
                    // logged at debug level with its message. Each solid is cloned before
                    // Difference is called.
                    foreach (Solid solid in solids)
                    {
                        try
                        {
                            room.VolumeSolid.Difference((Solid) solid.Clone());
                        }
                        catch (BaseException)
                        {
                        }
                        catch (Exception exception)
                        {
                            Logging.Log(null, A.PP.L(0x7e3), exception.Message, LoggingType.Debug);
                        }
                    }
                    double num5 = room.VolumeSolid.Volume();
                    // The volumes are compared exactly. For example, 30.0 before and 27.5 after
                    // fires the event, while an unchanged volume does not.
                    if (num != num5)
                    {
                        room.FireChangedEvent(false);
                    }
                }
            }
        }

        /// <summary>
        /// For each wall, it finds the rooms referenced by segments on wall sides 0 and 2, since
        /// the loop steps by two and stops below 4. The floor of each such room has its contour
        /// adjusted to openings. The wall list must hold only walls with at least three sides.
        /// </summary>
        private static void ClipRooms(BEnvironment environment, BaseObjectCollList clippedList)
        {
            BaseObjectCollList list = new BaseObjectCollList();
            foreach (BaseWall wall in clippedList)
            {
                for (int i = 0; i < 4; i += 2)
                {
                    foreach (WallSegment segment in wall.WallSides[i].Segments)
                    {
                        if (segment.Reference != null)
                        {
                            object reference = segment.Reference;
                            BRoom item = reference as BRoom;
                            if (item != null)
                            {
                                // The local list only stops the same room from being processed
                                // twice when several segments reference it. It is not returned.
                                if (!list.Contains(item))
                                {
                                    int num2 = list.Add(item);
                                    if (item.Floor != null)
                                    {
                                        // The floor is removed from and reinserted into the view
                                        // manager around the contour change, the same way
                                        // claddings are handled.
                                        environment.Document.ViewManRemove(item.Floor, false);
                                        item.Floor.AdjustContourToOpenings(true, null);
                                        environment.Document.ViewManInsert(item.Floor, false);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns the claddings of the rooms that are clipped by a roof, creating any that are
        /// missing. It also removes the claddings of rooms that are not roof-clipped, so the call
        /// changes the model as well as reading it.
        /// </summary>
        private static BaseObjectCollList GetRoofClippedCladdings(BEnvironment environment, BaseObjectCollList roomColl)
        {
            BaseObjectCollList list = new BaseObjectCollList();
            foreach (BRoom room in roomColl)
            {
                if (room.IsClippedByRoof())
                {
                    if (room.Cladding == null)
                    {
                        room.CreateCladding();
                    }
                    // This is checked again because CreateCladding may still leave Cladding null,
                    // and only existing claddings are returned.
                    if (room.Cladding != null)
                    {
                        list.Add(room.Cladding);
                    }
                }
                else if (room.Cladding != null)
                {
                    room.RemoveCladding();
                }
            }
            return list;
        }

        /// <summary>
        /// Gathers the document's roofs, internal claddings, ceilings, chimneys, roof windows and
        /// rooms. It then passes them to ClipInternalCladdings together with two document-wide roof
        /// solid collections.
        /// </summary>
        private static void UpdateCladdings(BEnvironment environment)
        {
            SolidCollList solidsToClipAgainst = null;
            SolidCollList roofSolids = null;
            BaseObjectCollList roofOb = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true);
            BaseObjectCollList internalCladdingColl = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseInternalCladding));
            BaseObjectCollList clippingCeilingsOb = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseCeiling));
            BaseObjectCollList chimList = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseChimney));
            BaseObjectCollList externalCladdingsOb = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoofWindow));
            BaseObjectCollList list = environment.GetObjects(ObjectSearchScope.Document, null, typeof(BRoom));
            if (roofOb.Count > 0)
            {
                // The roof solids are computed only when at least one roof exists; otherwise both
                // collections are passed as null. They are the same two solid kinds the per-roof
                // clipping takes from each roof.
                solidsToClipAgainst = GetRoofSolid(environment, ObjectSearchScope.Document, Elements.Roof.eRoofSolidTyp.AboveInternalCladding, true, true, true);
                roofSolids = GetRoofSolid(environment, ObjectSearchScope.Document, Elements.Roof.eRoofSolidTyp.BelowTopSideOfIntenalCladdingLayer, true, true, true);
            }
            ClipInternalCladdings(environment, internalCladdingColl, clippingCeilingsOb, externalCladdingsOb, list, chimList, solidsToClipAgainst, roofSolids);
        }
    }
}
