/*
 * Cuts the solid geometry of ceilings, walls, rooms, internal claddings and floors against the
 * solids of nearby elements such as chimneys, supports, bearer walls, ceilings and roof union
 * solids. Each helper returns early when its target list is null or empty, gathers the cutting
 * solids it needs into one list, and then clips the targets one by one. Most helpers take each
 * element out of the document's view manager before changing it and insert it again afterwards.
 * The room helpers subtract cloned solids from each room's volume solid and fire the room's
 * changed event only when the volume actually changes. RebuildWalls fixes the order rebuild,
 * ceiling clip, roof clip, opening cut-out, and AdjustForInternalCladdingChange reacts to a single
 * changed internal cladding when the static clipping flag is set.
 */
using System;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CySolid.Collections;
using Brivelin.CyCore;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Settings;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.CyMath;

namespace Brivelin.CyAEC
{
    public sealed partial class AECManager
    {


        /// <summary>
        /// Re-clips one internal cladding and its room after the cladding changes. It does nothing
        /// for a null cladding or when the class-wide clipping flag is off. It gathers the story's
        /// ceilings and supports and the document's roofs, chimneys and roof windows, then passes
        /// them to the room and cladding clipping routines.
        /// </summary>
        private static void AdjustForInternalCladdingChange(BEnvironment pGE, BaseInternalCladding t)
        {
            if (t == null)
            {
                return;
            }
            // The static clipping flag is shared by the whole class, so turning it off leaves the
            // cladding's and room's geometry as it was.
            if (!clipping)
            {
                return;
            }

            // The story is looked up from the cladding's foil, so ceilings and supports are
            // searched only within that story.
            BStory pStory = GetStoryFromFoil(t.Document, t.Foil);

            // One-item lists let the list-based clipping routines work on just this cladding and
            // the room it belongs to.
            BaseObjectCollList roomList = new BaseObjectCollList();
            roomList.Add(t.Room);
            BaseObjectCollList collList = new BaseObjectCollList();
            int index = collList.Add(t);

            // The ceilings of the cladding's story are clipped first, and the returned list is
            // handed on as the ceiling argument of both calls below.
            BaseObjectCollList objColl = ClipCeilings(pGE, Model.ObjectSearchScope.GivenObject, pStory, true);
            // Roofs, chimneys and roof windows are searched across the whole document, while
            // supports come only from the cladding's story.
            BaseObjectCollList roofList = pGE.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true);
            BaseObjectCollList supports = pGE.GetObjects(ObjectSearchScope.GivenObject, pStory, typeof(BaseSupport));
            BaseObjectCollList chimneys = pGE.GetObjects(ObjectSearchScope.Document, null, typeof(BaseChimney));
            BaseObjectCollList roofWindows = pGE.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoofWindow));

            // The room is processed before the cladding, and both calls get the same ceiling list,
            // the same chimney and support lists and a trailing true.
            ClipRooms(pGE, roomList, objColl, roofList, supports, chimneys, true);
            ClipInternalCladdings(pGE, collList, objColl, roofWindows, chimneys, supports, roofList, true);
        }

        /// <summary>
        /// Clips every ceiling in the list against one shared set of solids. It returns without any
        /// change when either the ceiling list or the solid list is null or empty.
        /// </summary>
        private static void ClipCeilingsAgainstSolids(BEnvironment pGE, BaseObjectCollList l, SolidCollList pSolidList)
        {
            if (l == null)
            {
                return;
            }
            if (l.Count == 0)
            {
                return;
            }

            if (pSolidList == null)
            {
                return;
            }
            if (pSolidList.Count == 0)
            {
                return;
            }

            foreach (var item in l)
            {
                // This is a hard cast, so every item in the list must be a BaseCeiling or an
                // InvalidCastException stops the loop.
                CyAEC.Elements.BaseCeiling c = (BaseCeiling)item;
                // The ceiling is taken out of the view manager before its solids change and is
                // inserted again once clipping is done.
                pGE.Document.ViewManRemove(c, false);
                c.ClipAgainstSolids(pSolidList);
                pGE.Document.ViewManInsert(c, false);
            }
        }
        /// <summary>
        /// Rebuilds each ceiling's solids and cuts them against support solids, usable chimney
        /// solids and the solids of bearer walls. The support and chimney solids are merged once
        /// and reused for every ceiling. The bearer cut is applied wall by wall after that merged
        /// clip.
        /// </summary>
        private static void ClipCeilingsAgainstBearersAndChimneys(BEnvironment pGE, BaseObjectCollList pWalls, BaseObjectCollList ceilingColl, BaseObjectCollList collChimneyList, SolidCollList supportSolidsCopy)
        {

            if (ceilingColl == null)
            {
                return;
            }
            if (ceilingColl.Count == 0)
            {
                return;
            }
            // Support solids are added first, then chimney solids, and this combined list is
            // shared by all ceilings in the loop below.
            SolidCollList allSolidsList = new SolidCollList();
            if (supportSolidsCopy != null)
            {
                allSolidsList.AddRange(supportSolidsCopy);
            }
            if (collChimneyList != null)
            {
                foreach (BaseChimney chimney in collChimneyList)
                {
                    // A chimney's clipping solid is used only when it is non-empty and passes its
                    // integrity test, and the same filter is used in ClipRooms,
                    // ClipInternalCladdings and ClipFloors.
                    if (!chimney.ClippingSolid.IsEmpty)
                    {
                        if (chimney.ClippingSolid.IntegrityTest)
                        {
                            allSolidsList.Add(chimney.ClippingSolid);
                        }
                    }
                }
            }

            foreach (var item in ceilingColl)
            {
                // Items that are not ceilings are skipped, and they are never removed from the
                // view manager.
                BaseCeiling ceiling = item as BaseCeiling;
                if (ceiling != null)
                {
                    pGE.Document.ViewManRemove(ceiling, false);
                    // The ceiling's solid geometry is built again before any clipping in this pass
                    // is applied to it.
                    ceiling.ConstructSolidGeometry();
                    ceiling.ClipAgainstSolids(allSolidsList);
                    if (pWalls != null)
                    {
                        // The typed foreach casts each item to BaseWall, so a non-wall entry in
                        // pWalls throws here.
                        foreach (BaseWall wall in pWalls)
                        {
                            // Vain kannakkeet aiheuttavat l‰pileikkauksen.
                            if (wall is BaseBearer)
                            {
                                ceiling.ClipAgainstSolids(wall.Solids);
                            }
                        }

                    }
                    pGE.Document.ViewManInsert(ceiling, false);
                }
            }
        }

        /// <summary>
        /// Clips each wall's solids against roof solids, picking the roof list by wall kind. Dormer
        /// walls use the roof union solids and, with one exception, the slope union solids. Other
        /// walls use the inner or outer union list depending on IsInnerWall, and a null list simply
        /// skips that clip.
        /// </summary>
        private static void ClipWallsAgainstRoofs(BEnvironment pGE, BaseObjectCollList pWalls, SolidCollList collUnionSolidListInner, SolidCollList collSlopeUnionSolids, SolidCollList collUnionSolidListOuter, SolidCollList pRoofUnionSolidList)
        {

            if (pWalls == null)
            {
                return;
            }
            if (pWalls.Count == 0)
            {
                return;
            }


            foreach (BaseWall wall in pWalls)
            {
                pGE.Document.ViewManRemove(wall, false);
                // A dormer wall is first cut by the roof union solids, and then usually also by
                // the slope solids.
                if (wall.IsDormerWall)
                {
                    if (pRoofUnionSolidList != null)
                    {
                        wall.ClipAgainstRoofSolids(pRoofUnionSolidList);
                    }

                    // Muissa tapauksissa kuin dormeri1-kyseess‰
                    // irrallinen keskeinen kautta koon muodostuvalle
                    // sein‰lle ei voida suorittaa aithaa pelk‰st‰‰n
                    // v‰lipohja l‰pileikkausta, koska vain osa
                    // sein‰st‰ peittyy ja se koko sein‰ saa tiimalasin
                    // muodon keskelt‰.
                    bool bFirstCheck = true;

                    // Example: if the parent dormer's SecFront wall GUID equals this wall's
                    // ObjectGuid and its supporting point type is Column, bFirstCheck turns false
                    // and only the slope clip is skipped. The roof union clip above still applies.
                    BaseDormer d = wall.Parent as BaseDormer;
                    if (d != null)
                    {
                        if (d.DormerProperties.SecFront.WallInfo.WallGuid == wall.ObjectGuid)
                        {
                            if (d.DormerProperties.SecFront.WallInfo.SupportingPointType == Elements.Roof.eSupportingPoint.Column)
                            {
                                bFirstCheck = false;
                            }
                        }
                    }                    
                    if (collSlopeUnionSolids != null && bFirstCheck)
                    {
                        wall.ClipAgainstRoofSolids(collSlopeUnionSolids);
                    }
                }
                else
                {
                    // Non-dormer walls get exactly one roof clip: inner walls use the inner union
                    // list and all other walls use the outer one.
                    if (wall.IsInnerWall())
                    {
                        if (collUnionSolidListInner != null)
                        {
                            wall.ClipAgainstRoofSolids(collUnionSolidListInner);
                        }
                    }
                    else
                    {
                        if (collUnionSolidListOuter != null)
                        {
                            wall.ClipAgainstRoofSolids(collUnionSolidListOuter);
                        }
                    }
                }
                // Each wall removed at the start of the loop is inserted into the view manager
                // again here, whichever branch ran.
                pGE.Document.ViewManInsert(wall, false);
            }
        } // ClipWallsAgainstRoofs()


        /// <summary>
        /// Brings the walls back to a fully clipped state in three passes over the same list. First
        /// it rebuilds each non-dormer wall and cuts it by every ceiling, then it applies the roof
        /// clipping, and finally it cuts out the openings. Unlike ClipWallsAgainstRoofs, this
        /// method does not remove walls from the view manager or insert them again.
        /// </summary>
        private static void RebuildWalls(BaseObjectCollList pWalls, BaseObjectCollList ceilingColl, SolidCollList collUnionSolidListInner, SolidCollList collSlopeUnionSolids, SolidCollList collUnionSolidListOuter, SolidCollList pRoofUnionSolidList)
        {

            if (pWalls == null)
            {
                return;
            }
            if (pWalls.Count == 0)
            {
                return;
            }

            foreach (CyAEC.Elements.BaseWall wall in pWalls)
            {
                // Dormer walls are not rebuilt here, so their roof clip in the next pass works on
                // the geometry they already have.
                if (!wall.IsDormerWall)
                {
                    wall.Rebuild(false);
                    if (ceilingColl != null)
                    {
                        foreach (var item in ceilingColl)
                        {
                            BaseCeiling ceiling = item as BaseCeiling;
                            if (ceiling != null)
                            {
                                // Each wall is cut by the solids of every ceiling in the list, so
                                // a list of three ceilings means three ClipAgainstCeiling calls
                                // per rebuilt wall.
                                wall.ClipAgainstCeiling(ceiling.Solids);
                            }
                        }
                    }
                }
            }

            // The second pass runs only after every non-dormer wall has been rebuilt and
            // ceiling-clipped, and it uses the same dormer, inner and outer roof rules as
            // ClipWallsAgainstRoofs.
            foreach (BaseWall wall in pWalls)
            {
                if (wall.IsDormerWall)
                {
                    if (pRoofUnionSolidList != null)
                    {
                        wall.ClipAgainstRoofSolids(pRoofUnionSolidList);
                    }

                    // Muissa tapauksissa kuin dormeri1-kyseess‰
                    // irrallinen keskeinen kautta koon muodostuvalle
                    // sein‰lle ei voida suorittaa aithaa pelk‰st‰‰n
                    // v‰lipohja l‰pileikkausta, koska vain osa
                    // sein‰st‰ peittyy ja se koko sein‰ saa tiimalasin
                    // muodon keskelt‰.
                    bool bFirstCheck = true;

                    BaseDormer d = wall.Parent as BaseDormer;
                    if (d != null)
                    {
                        if (d.DormerProperties.SecFront.WallInfo.WallGuid == wall.ObjectGuid)
                        {
                            if (d.DormerProperties.SecFront.WallInfo.SupportingPointType == Elements.Roof.eSupportingPoint.Column)
                            {
                                bFirstCheck = false;
                            }
                        }
                    }

                    if (collSlopeUnionSolids != null && bFirstCheck)
                    {
                        wall.ClipAgainstRoofSolids(collSlopeUnionSolids);
                    }
                }
                else
                {
                    if (wall.IsInnerWall())
                    {
                        if (collUnionSolidListInner != null)
                        {
                            wall.ClipAgainstRoofSolids(collUnionSolidListInner);
                        }
                    }
                    else
                    {
                        if (collUnionSolidListOuter != null)
                        {
                            wall.ClipAgainstRoofSolids(collUnionSolidListOuter);
                        }
                    }
                }
            }
            // Openings are cut out in a separate last pass, after all ceiling and roof clipping of
            // every wall is done.
            foreach (BaseWall wall in pWalls)
            {
                foreach (BaseOpening o in wall.Openings)
                {
                    // Only openings that OpeningOverlapsStory reports as overlapping the wall's
                    // foil are cut out, and the others are left as they are.
                    if (OpeningOverlapsStory(o, wall.Foil))
                    {
                        wall.CutOutOpening(o);
                    }
                }
            }
        }





        /// <summary>
        /// Subtracts every solid in the list from each room's volume solid. It returns without
        /// change when either list is null or empty. It fires a room's changed event only if that
        /// room's volume differs before and after the subtraction.
        /// </summary>
        private static void ClipRoomsAgainstSolids(BEnvironment pGE, BaseObjectCollList pRoomColl, SolidCollList volSolidColl)
        {
            if (pRoomColl == null)
            {
                return;
            }
            if (pRoomColl.Count == 0)
            {
                return;
            }

            if (volSolidColl == null)
            {
                return;
            }
            if (volSolidColl.Count == 0)
            {
                return;
            }


            foreach (var item in pRoomColl)
            {
                // This is a hard cast, so each item must be a BRoom or an InvalidCastException is
                // thrown.
                BRoom iRoom = (BRoom)item;

                // A room without a volume solid has nothing to clip and is skipped.
                double v1 = 0;
                if (iRoom.VolumeSolid != null)
                {
                    v1 = iRoom.VolumeSolid.Volume();
                }
                else
                {
                    continue;
                }

                foreach (Solid s1 in volSolidColl)
                {
                    try
                    {
                        // Each solid is cloned before the difference, so the room receives a copy
                        // and the list's solid is used again for the next room.
                        iRoom.VolumeSolid.Difference(((Solid)s1.Clone()));
                    }
                    catch (BaseException)
                    {
                        // T‰m‰ ei ole virhe etuk‰teen tiedossa olevasta laskennallisesta
                        // poikkeuksesta vaan siit‰, ett‰ aina on mahdollista, ett‰ geometria
                        // on sellainen, ett‰ se ei menes l‰pi.
                    }
                    catch (Exception ex)
                    {
                        // Other failures are logged under the overlapping-walls message key, and
                        // the loop goes on with the next solid, so one failed subtraction does not
                        // stop the rest.
                        Logging.Log(null, ResourceStringKeys.ROOMVOLUMECOULDNOTBECALCULATEDDUETOOVERLAPPINGWALLSKey, ex.Message, LoggingType.Error);
                    }
                }
                double v2 = iRoom.VolumeSolid.Volume();

                // Example: v1 = 50.0 and a subtracted solid removes 0.3, so v2 = 49.7, which is
                // not near-equal, and the event fires. If no solid touched the room, the two
                // volumes match and no event fires.
                if (!Util.NearEqual(v1, v2))
                {
                    iRoom.FireChangedEvent(false);
                }
            }
        }


        /// <summary>
        /// Recomputes each room's volume solid from scratch and subtracts the solids around it:
        /// ceilings of the same story, usable chimneys, support copies, all walls in pWallColl and
        /// the room's own non-bearer walls. BaseException from a subtraction is ignored, other
        /// exceptions are logged, and a changed event fires when the volume ends up different.
        /// </summary>
        private static void ClipRooms(BEnvironment pGE, BaseObjectCollList pRoomColl, BaseObjectCollList pWallColl, BaseObjectCollList pCeilingColl, BaseObjectCollList pChimneyColl, SolidCollList supportCopyColl)
        {
            if (pRoomColl == null)
            {
                return;
            }
            if (pRoomColl.Count == 0)
            {
                return;
            }


            foreach (var item in pRoomColl)
            {
                BRoom iRoom = (BRoom)item;
                // v1 stays 0 when the room had no volume solid beforehand, so any nonzero final
                // volume counts as a change and fires the event.
                double v1 = 0;
                if (iRoom.VolumeSolid != null)
                {
                    v1 = iRoom.VolumeSolid.Volume();
                }

                // Dependent objects are created before any subtraction, and from here on
                // VolumeSolid is used without a null check.
                iRoom.CreateDependentObjects();

                BStory pStory = GetStoryFromFoil(iRoom.Document, iRoom.Foil);

                // Ceilings are fetched for the room's story, and each one's own story is compared
                // again by reference before its clip solid is used.
                foreach (BaseObject obj in pGE.GetObjects(ObjectSearchScope.GivenObject, pStory, typeof(BaseCeiling)))
                {
                    BaseCeiling iCeiling = (BaseCeiling)obj;
                    BStory s = GetStoryFromFoil(iCeiling.Document, iCeiling.Foil);
                    if (s == pStory)
                    {
                        // Ceilings without a ClipSolid are skipped, and the clip solid is cloned
                        // before subtraction, as with every other solid in this method.
                        if (iCeiling.ClipSolid != null)
                        {
                            try
                            {
                                iRoom.VolumeSolid.Difference(((Solid)iCeiling.ClipSolid.Clone()));
                            }
                            catch (BaseException)
                            {
                                // T‰m‰ ei ole virhe etuk‰teen tiedossa olevasta laskennallisesta
                                // poikkeuksesta vaan siit‰, ett‰ aina on mahdollista, ett‰ geometria
                                // on sellainen, ett‰ se ei menes l‰pi.
                            }
                            catch (Exception ex)
                            {
                                Logging.Log(null, ResourceStringKeys.ROOMVOLUMECOULDNOTBECALCULATEDDUETOOVERLAPPINGWALLSKey, ex.Message, LoggingType.Error);
                            }
                        }
                    }
                }
                if (pChimneyColl != null)
                {
                    foreach (BaseChimney pChimney in pChimneyColl)
                    {
                        if (!pChimney.ClippingSolid.IsEmpty)
                        {
                            if (pChimney.ClippingSolid.IntegrityTest)
                            {
                                try
                                {
                                    iRoom.VolumeSolid.Difference(((Solid)pChimney.ClippingSolid.Clone()));
                                }
                                catch (BaseException)
                                {
                                    // T‰m‰ ei ole virhe etuk‰teen tiedossa olevasta laskennallisesta
                                    // poikkeuksesta vaan siit‰, ett‰ aina on mahdollista, ett‰ geometria
                                    // on sellainen, ett‰ se ei menes l‰pi.
                                }
                                catch (Exception ex)
                                {
                                    Logging.Log(null, ResourceStringKeys.ROOMVOLUMECOULDNOTBECALCULATEDDUETOOVERLAPPINGWALLSKey, ex.Message, LoggingType.Error);
                                }
                            }
                        }
                    }
                }
                // Support solids are subtracted as given, without the empty or integrity checks
                // applied to chimneys.
                if (supportCopyColl != null)
                {
                    foreach (Solid s in supportCopyColl)
                    {
                        try
                        {
                            iRoom.VolumeSolid.Difference(((Solid)s.Clone()));
                        }
                        catch (BaseException)
                        {
                            // T‰m‰ ei ole virhe etuk‰teen tiedossa olevasta laskennallisesta
                            // poikkeuksesta vaan siit‰, ett‰ aina on mahdollista, ett‰ geometria
                            // on sellainen, ett‰ se ei menes l‰pi.
                        }
                        catch (Exception ex)
                        {
                            Logging.Log(null, ResourceStringKeys.ROOMVOLUMECOULDNOTBECALCULATEDDUETOOVERLAPPINGWALLSKey, ex.Message, LoggingType.Error);
                        }
                    }
                }
                // Every wall in pWallColl is subtracted, bearer walls included, whereas the
                // room-level loop below leaves bearers out.
                if (pWallColl != null)
                {
                    foreach (BaseWall wall in pWallColl)
                    {
                        foreach (Solid s in wall.Solids)
                        {
                            try
                            {
                                iRoom.VolumeSolid.Difference(((Solid)s.Clone()));
                            }
                            catch (BaseException)
                            {
                                // T‰m‰ ei ole virhe etuk‰teen tiedossa olevasta laskennallisesta
                                // poikkeuksesta vaan siit‰, ett‰ aina on mahdollista, ett‰ geometria
                                // on sellainen, ett‰ se ei menes l‰pi.
                            }
                            catch (Exception ex)
                            {
                                Logging.Log(null, ResourceStringKeys.ROOMVOLUMECOULDNOTBECALCULATEDDUETOOVERLAPPINGWALLSKey, ex.Message, LoggingType.Error);
                            }
                        }
                    }
                }

                // Objects under the room itself are searched with no type filter, and only the
                // non-bearer walls among them cut the volume.
                foreach (BaseObject obj in pGE.GetObjects(ObjectSearchScope.GivenObject, iRoom, (ObjectTypeFilter)null))
                {
                    BaseWall r = obj as BaseWall;
                    if (r != null)
                    {
                        if (!(r is BaseBearer))
                        {
                            foreach (Solid s in r.Solids)
                            {
                                try
                                {
                                    iRoom.VolumeSolid.Difference(((Solid)s.Clone()));
                                }
                                catch (BaseException)
                                {
                                    // T‰m‰ ei ole virhe etuk‰teen tiedossa olevasta laskennallisesta
                                    // poikkeuksesta vaan siit‰, ett‰ aina on mahdollista, ett‰ geometria
                                    // on sellainen, ett‰ se ei menes l‰pi.
                                }
                                catch (Exception ex)
                                {
                                    Logging.Log(null, ResourceStringKeys.ROOMVOLUMECOULDNOTBECALCULATEDDUETOOVERLAPPINGWALLSKey, ex.Message, LoggingType.Error);
                                }
                            }
                        }
                    }
                }
                // The volume is measured again only after all five groups of solids have been
                // subtracted, so a single event at most fires per room.
                double v2 = iRoom.VolumeSolid.Volume();

                if (!Util.NearEqual(v1, v2))
                {
                    iRoom.FireChangedEvent(false);
                }
            }
        } // ClipRooms()


        /// <summary>
        /// Rebuilds each internal cladding's solid geometry and clips it against the wall solids
        /// and support solids together. The combined list is built once and shared by every
        /// cladding, with the wall solids placed first.
        /// </summary>
        private static void ClipInternalCladdingsAgainstSolids(BEnvironment pGE, BaseObjectCollList pInnerCladdingColl, SolidCollList supportSolids, SolidCollList wallSolids)
        {

            if (pInnerCladdingColl == null)
            {
                return;
            }
            if (pInnerCladdingColl.Count == 0)
            {
                return;
            }
            SolidCollList solidsTotal = new SolidCollList();
            if (wallSolids != null)
            {
                solidsTotal.AddRange(wallSolids);
            }
            if (supportSolids != null)
            {
                solidsTotal.AddRange(supportSolids);
            }

            // The typed foreach casts each item, so every entry must be a BaseInternalCladding.
            foreach (BaseInternalCladding cladding in pInnerCladdingColl)
            {
                BaseInternalCladding innerCladding = (BaseInternalCladding)cladding;


                pGE.Document.ViewManRemove(innerCladding, false);
                // Geometry is built again before clipping, and this happens inside the
                // view-manager bracket.
                innerCladding.ConstructSolidGeometry();
                innerCladding.ClipAgainstSolids(solidsTotal);
                pGE.Document.ViewManInsert(innerCladding, false);
            }

        }




        /// <summary>
        /// Rebuilds and clips each internal cladding against solids gathered for its own story,
        /// then cuts every roof window out of it. The cutting list holds support copies, room
        /// solids, the clip solids of ceilings on the cladding's story and usable chimney solids.
        /// </summary>
        private static void ClipInternalCladdings(BEnvironment pGE, BaseObjectCollList pInnerCladdings, BaseObjectCollList pCeilingList, BaseObjectCollList pRoofWindowList, BaseObjectCollList pOpeningColl, BaseObjectCollList pChimneyList, SolidCollList pSolidRooms, SolidCollList pSupportCopyList)
        {
            if (pInnerCladdings == null)
            {
                return;
            }
            if (pInnerCladdings.Count == 0)
            {
                return;
            }

            // The method returns when all four of ceilings, openings, room solids and roof windows
            // are null, so chimney and support lists alone do not get past this check.
            if (pCeilingList == null && pOpeningColl == null && pSolidRooms == null && pRoofWindowList == null)
            {
                return;
            }


            // One list is reused for all claddings and cleared at the start of each, because its
            // ceiling part depends on the cladding's story.
            SolidCollList collSolidTotal = new SolidCollList();

            foreach (BaseInternalCladding innerCladding in pInnerCladdings)
            {

                BaseInternalCladding t = (BaseInternalCladding)innerCladding;

                pGE.Document.ViewManRemove(t, false);

                t.ConstructSolidGeometry();

                BStory pStory = GetStoryFromFoil(t.Document, t.Foil);
                collSolidTotal.Clear();
                if (pSupportCopyList != null)
                {
                    collSolidTotal.AddRange(pSupportCopyList);
                }
                if (pSolidRooms != null)
                {
                    collSolidTotal.AddRange(pSolidRooms);
                }
                if (pCeilingList != null)
                {
                    foreach (BaseCeiling c in pCeilingList)
                    {
                        BaseCeiling ceiling = (BaseCeiling)c;
                        BStory s = GetStoryFromFoil(ceiling.Document, ceiling.Foil);
                        // A ceiling's clip solid is added only when the ceiling's story is the
                        // same object as the cladding's story.
                        if (s == pStory)
                        {
                            int x = collSolidTotal.Add(ceiling.ClipSolid);
                        }
                    }

                }
                if (pChimneyList != null)
                {
                    foreach (BaseChimney pChimney in pChimneyList)
                    {
                        if (!pChimney.ClippingSolid.IsEmpty)
                        {
                            if (pChimney.ClippingSolid.IntegrityTest)
                            {
                                int x = collSolidTotal.Add(pChimney.ClippingSolid);
                            }
                        }
                    }
                }


                // All gathered solids are clipped in one call, and roof windows are cut out only
                // after that.
                t.ClipAgainstSolids(collSolidTotal);

                if (pRoofWindowList != null)
                {
                    // Every roof window in the list is cut out of every cladding, with no story
                    // filter.
                    foreach (BaseRoofWindow rw in pRoofWindowList)
                    {

                        t.CutOutOpening(rw);
                    }

                }


                pGE.Document.ViewManInsert(t, false);

            }
        }


        /// <summary>
        /// Clips every floor in the list against one shared set of solids, returning without change
        /// when either list is null or empty. Each item is hard-cast to BaseFloor and bracketed by
        /// view-manager removal and insertion.
        /// </summary>
        private static void ClipFloorsAgainstSolids(BEnvironment pGE, BaseObjectCollList pFloorColl, SolidCollList solidCollListOld)
        {
            if (pFloorColl == null)
            {
                return;
            }
            if (pFloorColl.Count == 0)
            {
                return;
            }

            if (solidCollListOld == null)
            {
                return;
            }
            if (solidCollListOld.Count == 0)
            {
                return;
            }


            foreach (var item in pFloorColl)
            {
                BaseFloor bf = (BaseFloor)item;
                pGE.Document.ViewManRemove(bf, false);
                bf.ClipAgainstSolids(solidCollListOld);
                pGE.Document.ViewManInsert(bf, false);
            }
        }


        /// <summary>
        /// Clips each floor that already has solids against a list built separately for that floor.
        /// The list holds usable chimney solids, support solids, bearer walls from pWalls, the
        /// non-bearer, non-dormer walls under the floor's room and any roof union solids. The
        /// floor's contour is adjusted to its openings before clipping.
        /// </summary>
        private static void ClipFloors(BEnvironment pGE, BaseObjectCollList pWalls, BaseObjectCollList pColl, BaseObjectCollList pChimneyColl, BaseObjectCollList pSupports, SolidCollList pRoofUnionSolidList)
        {
            if (pColl == null)
            {
                return;
            }
            if (pColl.Count == 0)
            {
                return;
            }

            foreach (var item in pColl)
            {
                BaseFloor bf = item as BaseFloor;
                if (bf != null)
                {
                    // Floors with null or empty Solids are skipped entirely and are never removed
                    // from the view manager.
                    if (bf.Solids != null)
                    {
                        if (bf.Solids.Count > 0)
                        {
                            pGE.Document.ViewManRemove(bf, false);

                            // A new list is built for every floor because the room walls added
                            // below differ from floor to floor.
                            SolidCollList collSolids = new SolidCollList();
                            if (pChimneyColl != null)
                            {
                                foreach (BaseChimney chimney in pChimneyColl)
                                {
                                    if (!chimney.ClippingSolid.IsEmpty)
                                    {
                                        if (chimney.ClippingSolid.IntegrityTest)
                                        {
                                            collSolids.Add(chimney.ClippingSolid);
                                        }
                                    }
                                }
                            }

                            if (pSupports != null)
                            {
                                foreach (BaseSupport support in pSupports)
                                {
                                    foreach (Solid s in support.Solids)
                                    {
                                        // Each solid of every support is added individually,
                                        // unlike chimneys, which contribute only a filtered
                                        // clipping solid.
                                        int x = collSolids.Add(s);
                                    }
                                }
                            }

                            if (pWalls != null)
                            {
                                foreach (BaseWall wall in pWalls)
                                {
                                    if (wall is BaseBearer)
                                    {
                                        collSolids.AddRange(wall.Solids);
                                    }
                                }
                            }


                            // Walls under the floor's room are added when they are neither bearers
                            // nor dormer walls, so bearers arrive only through pWalls.
                            BaseObjectCollList roomObjects = pGE.GetObjects(ObjectSearchScope.GivenObject, bf.Room, (ObjectTypeFilter)null);
                            foreach (var dataColl in roomObjects)
                            {
                                BaseWall wtn = dataColl as BaseWall;
                                if (wtn != null)
                                {
                                    if (!(wtn is BaseBearer))
                                    {
                                        if (!wtn.IsDormerWall)
                                        {
                                            collSolids.AddRange(wtn.Solids);
                                        }
                                    }
                                }
                            }
                            // Roof union solids are appended last and only when the list has
                            // entries.
                            if (pRoofUnionSolidList != null)
                            {
                                if (pRoofUnionSolidList.Count > 0)
                                {
                                    collSolids.AddRange(pRoofUnionSolidList);
                                }
                            }

                            // t‰m‰ on se kohta, miss‰ Floor-luokalla on oma juttunsa.
                            bf.AdjustContourToOpenings(true, null);
                            // Clipping runs after AdjustContourToOpenings, so the cut applies to
                            // the contour already adjusted to the openings.
                            bf.ClipAgainstSolids(collSolids);

                            pGE.Document.ViewManInsert(bf, false);


                        }
                    }
                }

            }
        }
    }







}
