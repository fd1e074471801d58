using System;
using System.Collections.Generic;
using System.Collections;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;

using Brivelin.PrilaZo;

using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyMath;

using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Settings;


using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements.Roof;

using Brivelin.CyAEC.Elements.Terrain;

namespace Brivelin.CyAEC
{
    #region "AECManager"
    public sealed partial class AECManager
    {
        #region "Public Methods"

        /// <summary>
        /// Overload that always rebuilds rooms; it forwards to the four-argument version with
        /// withCreateRooms set to true.
        /// </summary>
        public static void MeCalculateGroundPlan(BStory story, bool withIntersectWalls, BaseObjectCollList wallsToIntersect)
        {
            AECManager.MeCalculateGroundPlan(story, withIntersectWalls, true, wallsToIntersect);
        }

        /// <summary>
        /// Recalculates the plan of one story. When withIntersectWalls is true, wallsToIntersect is
        /// intersected and rooms are rebuilt. Otherwise the story's plan is only recalculated. In
        /// both cases the touched walls and floors are then refreshed. Any exception is logged and
        /// swallowed, so callers see no failure.
        /// </summary>
        public static void MeCalculateGroundPlan(BStory story, bool withIntersectWalls, bool withCreateRooms, BaseObjectCollList wallsToIntersect)
        {
            // increase speed by disabling the view display
            Boolean viewmanwasdisabled = false;
            // The view managers are re-enabled in finally only if this call disabled them, so
            // nested calls don't turn views on too early.
            try 
            { 
                // A story with no environment cannot be recalculated. Returning here happens
                // before any view manager is disabled, so finally has nothing to undo.
                BEnvironment env = GetEnvironment(story.Document);
                if (env == null)
                    return;

                // One call per intersection
                viewmanwasdisabled = story.Document.DisableAllViewMans(ViewManEnableToggleFlags.NearAndFarClipping);

                // Filled by the story call below with every object it touched. Walls and floors
                // are then taken from it.
                BaseObjectCollList ListOfIntersectedWalls         = new BaseObjectCollList();
                // Both branches fill ListOfIntersectedWalls. Only the first one also creates or
                // rebuilds rooms.
                if (withIntersectWalls)
                    story.MeIntersectWallsAndRebuildRooms(wallsToIntersect, ListOfIntersectedWalls, withCreateRooms);
                else
                    story.MeCalculateGroundPlan(ListOfIntersectedWalls);

                //calculate intersections of all walls, get edges of floor intersections and update all walls
                BaseObjectCollList ListOfAllWalls         = new BaseObjectCollList();
                BaseObjectCollList ListOfAllFloors        = new BaseObjectCollList();

                //Create list of affected walls and floors in current story
                foreach (BaseObject baseObject in ListOfIntersectedWalls)
                {
                    // An object is tested against both types separately, so a type deriving from
                    // both would land in both lists.
                    if (baseObject is BaseWall)//intersect all walls with each other
                        ListOfAllWalls.Add(baseObject);
                    if (baseObject is BaseFloor)
                        ListOfAllFloors.Add(baseObject);
                }


                //second round... in current story
                //must be done because connected wall lines might have changed.
                foreach (BFoil foil in story.Foils.BaseObjectList)
                {
                    // Each foil of the story is intersected against the same wall list, because
                    // connected wall lines can move during the first pass.
                    WallLayoutIntersector.IntersectAll(foil, ListOfAllWalls);
                }
                //references for walls were removed after the intersection
                foreach (BaseWall baseWall in ListOfAllWalls)
                {
                    // The intersection drops the walls' references, so properties and segment
                    // materials are set again before Rebuild. Keep this order; Rebuild uses what
                    // these steps set.
                    baseWall.SetPanelingThickness();
                    baseWall.SetWallFaceLineProps();
                    baseWall.CorrectSegMatIDs();
                    baseWall.SetInnerSegmentMatIDs();
                    baseWall.Rebuild(false);
                }

                //Rebuild affected roofs
                MeUpdateRoofs(env, story, ListOfAllWalls);

                //rebuild all attached or involved floors
                foreach (BaseFloor floor in ListOfAllFloors)
                {
                    // Roofs are updated before the floors are notified, so floors that rebuild
                    // from their changed event see the new walls and roofs.
                    floor.FireChangedEvent(false);
                }
                // The nulling here only clears locals, and ListOfAllFloors is still used below, so
                // it is cleared last.
                ListOfIntersectedWalls = null;

                ListOfAllWalls = null;

                //rebuild all Clippings of involved floors
                if (!AECManager.Settings.Diverse.AutoWallClipping)
                {
                    // Without automatic wall clipping, floors are reinserted into the view
                    // managers so their clipping is redone. With it, nothing is done here.
                    foreach (BaseFloor floor in ListOfAllFloors)
                    {
                        env.Document.ViewManRemove(floor, false);
                        env.Document.ViewManInsert(floor, false);
                    }
                }

                ListOfAllFloors = null;

                return; 
            }
            catch (Exception e)
            {
                // Only the stack trace is logged, not the message.
                Logging.Log(null, e.StackTrace, LoggingType.Error);
            }
            finally
            { 
                if (viewmanwasdisabled)
                    story.Document.EnableAllViewMans(true);
            }
        }

        #region "Disable -Initialize - Enable - Rebuild - Construction"
        /// <summary>
        /// Disable viewmans
        /// </summary>
        /// <returns></returns>
        static Boolean DisableViewMansInStoriesLevelAndUpper(BEnvironment env)
        {
            // Disables view managers for near and far clipping. The return value says whether this
            // call did it, which is what the enable step needs.
            return env.Document.DisableAllViewMans(ViewManEnableToggleFlags.NearAndFarClipping);            
        }

        /// <summary>
        /// Enable viewmans if the disable/enable boolean is given
        /// </summary>
        static void EnableAllViewMans(BEnvironment env, Boolean doEnable)
        {
            // Pass the value returned by the disable step, so only the caller that disabled also
            // enables.
            if (doEnable)
                env.Document.EnableAllViewMans(true);
        }

        /// <summary>
        /// Linear Contains check; keeps the list free of duplicates at O(n) per insert.
        /// </summary>
        static void AddUniqueItemsToList(BaseObjectCollList mainList, BaseObject obj)
        {
            if (!mainList.Contains(obj))
                mainList.Add(obj);
        }

        /// <summary>
        /// Clips floors or ceilings within the level area of a roof
        /// </summary>
        static void ClipAreaWithRoof(BEnvironment env, BaseOpening baseOpening)
        {
            // An opening without a parent cannot be placed, so nothing is clipped.
            if (baseOpening.Parent == null)
                return;

            if (baseOpening.Parent is BaseRoof)
            {
                // A roof opening is cut out of every internal cladding in the document, not only
                // those below the roof.
                IIBaseObjectEnumerator enumerator = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseInternalCladding)).GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseInternalCladding floor = (BaseInternalCladding)enumerator.Current;

                    // recalculate cladding
                    env.Document.ViewManRemove(floor, false);
                    // Each cladding is taken out of the view manager before the cut and put back
                    // after, so the view picks up the new shape.
                    floor.CutOutOpening(baseOpening);
                    env.Document.ViewManInsert(floor, false);
                }
            }
            else if (baseOpening.Parent is BaseCeiling)
            {
                // A ceiling opening makes every wall in the document get clipped again against
                // roofs or ceilings.
                BaseObjectCollList walls = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseWall), true);

                // clip all walls in the document
                BaseObjectCollList wallsWithoutDuplicates = new BaseObjectCollList();
                foreach (BaseWall wall in walls)
                {                    
                    wallsWithoutDuplicates.Add(wall);
                }
                AECManager.ClipRoofOrCeilingDelegate(env, wallsWithoutDuplicates, ObjectSearchScope.Document, null);
            }
        }

        /// <summary>
        /// Calculate area of the roof
        /// </summary>
        /// <param name="env"></param>
        /// <param name="baseOpening"></param>
        static void CalculateAreaWithRoof(BEnvironment env, BaseOpening baseOpening)
        {
            // Same dispatch as ClipAreaWithRoof for ceilings. Roof openings reclip the whole
            // document instead of cutting claddings one by one.
            if (baseOpening.Parent is BaseRoof)
            {
                ClipAreaWithRoofInAllDoc(env);
                return;
            }
            if (baseOpening.Parent is BaseCeiling)
            {
                BaseObjectCollList walls = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseWall), true);

                // clip all walls in the document
                BaseObjectCollList wallsWithoutDuplicates = new BaseObjectCollList();
                foreach (BaseWall wall in walls)
                {
                    wallsWithoutDuplicates.Add(wall);
                }
                AECManager.ClipRoofOrCeilingDelegate(env, wallsWithoutDuplicates, ObjectSearchScope.Document, null);
            }
        }

        /// <summary>
        /// Clips walls with the opening of the ceiling
        /// </summary>
        static void CalculateAreaWithCeiling(BEnvironment env, BaseOpening baseOpening)
        {
            if (baseOpening.Parent is BaseRoof)
            {
                ClipAreaWithRoofInAllDoc(env);
                return;
            }
            // A wall opening on an upper story changes how the walls below it are cut. The owning
            // wall and the walls of the adjacent story are reclipped together. Openings on other
            // parents are ignored.
            if (baseOpening.Parent is BaseWall)
            {
                BStory story = GetStoryFromFoil(env.Document, baseOpening.Foil);
                // A foil with no story means there is no story context for clipping, so the method
                // stops.
                if (story == null)
                    return;                

                //walls from the current story
                BaseObjectCollList objToRecalc = new BaseObjectCollList();
                BaseWall wall = baseOpening.Parent as BaseWall;
                objToRecalc.Add(wall);//clip this wall also

                //Walls from the story containing the wall of the clipping boundary
                BaseWallList basewalls = wall.GetWallsFromAdjacentStory(wall.ParentStory, null, true, true);
                if (basewalls != null)
                {
                    IBaseWallEnumerator e = basewalls.GetEnumerator();
                    while (e.MoveNext())
                    {
                        BaseWall inWall = e.Current;
                        objToRecalc.Add(inWall);
                    }
                }
                // Ceilings come from the current building, but roofs come from the whole document.
                BaseObjectCollList ceilingList = env.GetObjects(ObjectSearchScope.CurrentBuilding, null, typeof(BaseCeiling), true);

                BaseObjectCollList roofList = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true);
                // ActDoc is true, so each wall is rebuilt before it is clipped and earlier cuts do
                // not pile up.
                AECManager.ClipCeilingDelegate(env, objToRecalc, ceilingList, roofList, true);                
                return;
            }
        }

        /// <summary>
        /// Adds terrain element and builds the scene
        /// </summary>        
        static void AddTerrainElement(BEnvironment env, AECElement aecElement)
        {
            // Only the first matching type is handled: terrain elements, then shapers. Any other
            // element leaves the terrain unchanged and no rebuild happens.
            BaseTerrainElement terrainElement = (aecElement as BaseTerrainElement);
            if (terrainElement != null)
            {
                // add terrain element
                int added = env.Terrain.TerrainElements.Add(terrainElement);
                // rebuild scene
                env.Terrain.TerrainObject.Rebuild(false);
                return;
            }

            BaseTerrainShaper terrainShaper = (aecElement as BaseTerrainShaper);
            if (terrainShaper != null)
            {
                // add terrain shaper
                int added = env.Terrain.TerrainShaper.Add(terrainShaper);
                // rebuild scene
                env.Terrain.TerrainObject.Rebuild(false);
                return;
            }
        }

        /// <summary>
        /// removes terrain element and builds the scene
        /// </summary>        
        static void RemoveTerrainElement(BEnvironment env, AECElement aecElement)
        {
            // Mirrors AddTerrainElement. The terrain object is rebuilt right after each change so
            // the scene matches the collections.
            BaseTerrainElement terrainElement = (aecElement as BaseTerrainElement);
            if (terrainElement != null)
            {
                // remove terrain element
                env.Terrain.TerrainElements.Remove(terrainElement);
                // rebuild scene
                env.Terrain.TerrainObject.Rebuild(false);
                return;
            }

            BaseTerrainShaper terrainShaper = (aecElement as BaseTerrainShaper);
            if (terrainShaper != null)
            {
                // remove terrain shaper
                env.Terrain.TerrainShaper.Remove(terrainShaper);
                // rebuild scene
                env.Terrain.TerrainObject.Rebuild(false);
                return;
            }
        }

        /// <summary>
        /// modifies terrain element and builds the scene
        /// </summary>        
        static void ModifyTerrainElement(BEnvironment env, AECElement aecElement)
        {
            // A changed terrain element or shaper is already in its collection, so only a rebuild
            // is needed.
            if (aecElement is BaseTerrainShaper || aecElement is BaseTerrainElement)
            {        
                // rebuild scene
                env.Terrain.TerrainObject.Rebuild(false);
                return;
            }
        }

        /// <summary>
        /// Sets intersected references for all walls which was intersected by the wall calculation procedure.
        /// </summary>
        /// <param name="WallsSides">List of wallsides with references</param>
        /// <param name="intersectedWalls">List of walls which was intersected</param>
        private static void SetRefForAllIntersectedWall(ArrayList WallsSides, BaseObjectCollList intersectedWalls)
        {
            // Copies the updated segments of each intersected wall back onto the matching side in
            // WallsSides. The side is found by owner and by direction.
            if (WallsSides == null || intersectedWalls == null)
                return;

            foreach (WallSide wallSide in WallsSides)
            {
                // A side whose owner was not intersected keeps its current segments.
                int idx = intersectedWalls.IndexOf(wallSide.Owner);
                if (idx >= 0)
                {
                    // get the intersected wall
                    BaseWall bWall = (BaseWall)intersectedWalls[idx];

                    // Only four wall sides are checked. The first side whose direction nearly
                    // matches wins.
                    for (int i = 0; i < 4; i++)
                    {
                        if (bWall.WallSides[i].Direction.NearEqual(wallSide.Direction))
                        {
                            // The segments are copied into a new list before the old ones are
                            // cleared, so the side never shares a segment list with the wall.
                            WallSegmentList wSegs = new WallSegmentList(bWall.WallSides[i].Segments);
                            wallSide.Segments.Clear();
                            wallSide.Segments.AddRange(wSegs);
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Collects the walls which have to be clipped against the given roofs or ceilings
        /// </summary>
        /// <param name="env">The environment of the walls</param>
        /// <param name="scope">Scope for searching for walls</param>
        /// <param name="parent">Object to search the walls in</param>
        /// <param name="clipObjIndication">Type of clipping: Ceiling or roof</param>
        /// <param name="clipObjects">Roofs or ceilings to clip with</param>
        /// <param name="wallsToClip">Receives the walls to clip</param>
        private static void CollectWallsToClip(BEnvironment env, ObjectSearchScope scope, BaseObject parent, ClipObjectType clipObjIndication, BaseObjectCollList clipObjects, BaseObjectCollList wallsToClip)
        {
            // Collects walls into wallsToClip without duplicates. The list is added to and never
            // cleared.
            if (clipObjects == null)
                return;

            BaseObjectCollList walls = env.GetObjects(scope, parent, typeof(BaseWall), true);
            if (walls.Count == 0)
                return;

            switch (clipObjIndication)
            {
                case ClipObjectType.Roof:
                    foreach (BaseWall wall in walls)
                    {
                        try
                        {
                            // A wall clipped before is always clipped again, so an earlier cut is
                            // redone even if the roof moved away.
                            if (wall.isClipped)
                            {
                                AddUniqueItemsToList(wallsToClip, wall);
                            }
                            else
                            {
                                foreach (BaseRoof roof in clipObjects)
                                {
                                    // The roof's lowest z is relative to its level, so the level
                                    // height is added. Walls whose top is below that are skipped
                                    // without a solid test.
                                    if (wall.UpperLevel >= roof.GetLevelZ() + roof.Roof.Min.z)
                                    {
                                        if (wall.IsDormerWall)
                                        {
                                            AddUniqueItemsToList(wallsToClip, wall);
                                        }
                                        else
                                        {
                                            //clip only walls reaching into the roof
                                            Solid roofSolid = GetRoofSolid(env, roof, eRoofSolidTyp.AboveConstructionLayer, true, false, false);
                                            // The roof solid is cloned before the intersection so
                                            // the cached roof solid is not changed.
                                            if (!wall.HullSolid.Intersectioned((Solid)roofSolid.Clone()).IsEmpty)
                                                AddUniqueItemsToList(wallsToClip, wall);
                                        }
                                    }
                                }
                            }
                        }
                        catch
                        {
                            // If the solid test or roof lookup fails, the wall is clipped anyway
                            // rather than left out.
                            AddUniqueItemsToList(wallsToClip, wall);
                        }
                    }
                    break;
                case ClipObjectType.Ceiling:
                    foreach (BaseWall wall in walls)
                    {
                        foreach (BaseCeiling ceiling in clipObjects)
                        {
                            //only ceilings of the wall's story
                            if (GetStoryFromFoil(ceiling.Document, ceiling.Foil) == wall.ParentStory)
                            {
                                // A wall is clipped when any point of its intersected top-view
                                // edges lies inside the contour of a ceiling on its own story.
                                if (ceiling.Contour.IsAnyPointInside(wall.TopViewEdgesIntersected))
                                    AddUniqueItemsToList(wallsToClip, wall);
                            }
                        }
                    }
                    break;
            }
        }

        /// <summary>
        /// Clips wall contours to ceilings, roofs and openings of the adjacent story
        /// </summary>
        /// <param name="Env">The environment of the walls</param>
        /// <param name="List_of_BaseWalls">Walls to clip</param>
        /// <param name="List_of_BaseCeilingObjects">Ceilings to clip with</param>
        /// <param name="List_of_BaseRoofObjects">Roofs to clip with</param>
        /// <param name="ActDoc">Rebuild the walls before clipping</param>
        private static void ClipCeilingDelegate(BEnvironment Env, BaseObjectCollList List_of_BaseWalls, BaseObjectCollList List_of_BaseCeilingObjects, BaseObjectCollList List_of_BaseRoofObjects, bool ActDoc)
        {
            // Null or empty wall list: nothing to clip, and no roof solids are built.
            if (List_of_BaseWalls == null || List_of_BaseWalls.Count == 0)
                return;

            // Create solids to clip with.
            SolidCollList roofClipWholeSolids = new SolidCollList();
            SolidCollList roofClipTopSideSolids = new SolidCollList();
            SolidCollList innerCladdingClipSolids = new SolidCollList();
            SolidCollList ceilingClipSolids = new SolidCollList();

            if (List_of_BaseRoofObjects != null)
            {
                // Four solids are built per roof, one for each clip rule below: whole roof, above
                // rafters cladding, below the internal cladding top, and the construction layer
                // without the flag.
                IIBaseObjectEnumerator enumerator = List_of_BaseRoofObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseRoof BaseRoofItem = (BaseRoof)enumerator.Current;

                    //Intersect each wall with the complete roofing solid
                    roofClipWholeSolids.Add(AECManager.GetRoofSolid(Env, BaseRoofItem, eRoofSolidTyp.AboveConstructionLayer, true, false, false));

                    //Intersect walls with the cladding layer relative to raffers
                    roofClipTopSideSolids.Add(AECManager.GetRoofSolid(Env, BaseRoofItem, eRoofSolidTyp.AboveRaftersCladding, true, false, false));

                    //List of solids of internal cladding layer clip objects
                    innerCladdingClipSolids.Add(AECManager.GetRoofSolid(Env, BaseRoofItem, eRoofSolidTyp.BelowTopSideOfIntenalCladdingLayer, false, true, false));

                    //List of solids of roof construction clip objects
                    ceilingClipSolids.Add(AECManager.GetRoofSolid(Env, BaseRoofItem, eRoofSolidTyp.AboveConstructionLayer, false, false, false));
                }
            }

            //walls
            foreach (BaseWall Wall_item in List_of_BaseWalls)
            {
                // Each wall is out of the view manager while it is rebuilt and clipped, and is
                // inserted again at the end even if clipping is off.
                Env.Document.ViewManRemove(Wall_item, false);

                if (ActDoc)
                {
                    Wall_item.Rebuild(false);
                }

                //Manage wall clipping
                if (AECManager.Settings.Diverse.AutoWallClipping)
                {
                    // The volume before clipping is compared at the end to tell whether anything
                    // was cut away.
                    double wallVolumeBeforeCutOut = Wall_item.GetVolume(null);
                    //notice: The order in which ClipAgainst_roofSolids  is called is insportant!
                    //The operation on the last wallside must be the surface, later the bottom surface will
                    //be calculated

                    if (List_of_BaseCeilingObjects != null)
                    {
                        IIBaseObjectEnumerator enumerator = List_of_BaseCeilingObjects.GetEnumerator();
                        while (enumerator.MoveNext())
                        {
                            AECElement baseCeiling = (AECElement)enumerator.Current;
                            // Dormer walls are never clipped against ceilings.
                            if (Wall_item.IsDormerWall) continue;//do not clip dormer walls against ceilings, since they are internal elements
                            Wall_item.ClipAgainstCeiling(baseCeiling.Solids);
                        }
                    }
                    if (Wall_item.IsDormerWall)
                    {
                        Wall_item.ClipAgainstRoofSolids(roofClipTopSideSolids);
                        bool topCapExists = true;
                        BaseDormer dormer = Wall_item.Parent as BaseDormer;
                        if (dormer != null)
                        {
                            // A dormer's front wall resting on a column has no top cap, so the
                            // inner cladding clip is skipped for it.
                            if (dormer.DormerProperties.SecFront.WallInfo.WallGuid == Wall_item.ObjectGuid)
                            {
                                if ( dormer.DormerProperties.SecFront.WallInfo.SupportingPointType == eSupportingPoint.Column
                                   )
                                {
                                    topCapExists = false;
                                }
                            }
                        }

                        if ( topCapExists ) 
                            Wall_item.ClipAgainstRoofSolids(innerCladdingClipSolids);
                    }
                    else if (Wall_item.IsInnerWall())//If the wall is inner wall, clip it with the complete roofing solid
                    {
                        Wall_item.ClipAgainstRoofSolids(roofClipWholeSolids);
                    }
                    else //All other type of wall are clipped with the roof construction
                    {
                        Wall_item.ClipAgainstRoofSolids(ceilingClipSolids);
                    }

                    //Now we have the clipped walls, check if the clipping remove an opening...
                    BaseOpeningList baseOpForWall = new BaseOpeningList();

                    bool foundOpenings = false;

                    // Openings in walls of the adjacent story that reach into this wall's story
                    // and hit this wall are cut from this wall as well.
                    BaseWallList basewalls = Wall_item.GetWallsFromAdjacentStory(Wall_item.ParentStory, null, false, true);
                    if (basewalls != null)
                    {
                        if (basewalls.Count > 0)
                        {
                            IBaseWallEnumerator enumerator = basewalls.GetEnumerator();
                            while (enumerator.MoveNext())
                            {
                                BaseWall w = enumerator.Current;
                                IBaseOpeningEnumerator e = w.Openings.GetEnumerator();
                                while (e.MoveNext())
                                {
                                    BaseOpening op = e.Current;
                                    if (OpeningOverlapsStory(op, w.Foil) && OpeningHitsWall(op, Wall_item))
                                    {
                                        int s = baseOpForWall.Add(op);
                                        foundOpenings = true;
                                    }
                                }

                            }
                            // Openings are collected first and cut after the loop, so cuts don't
                            // run while the adjacent walls are still being walked.
                            if (foundOpenings)
                            {
                                IBaseOpeningEnumerator e = baseOpForWall.GetEnumerator();
                                while (e.MoveNext())
                                {
                                    BaseOpening opWUp = e.Current;
                                    Wall_item.CutOutOpening(opWUp);
                                }
                            }
                        }
                    }

                    //means that the wall is clipped against the lower story cuttings
                    if (!Wall_item.isClipped)
                    {
                        // Exact comparison of doubles: any change in volume, even a tiny one,
                        // marks the wall clipped. The flag is never reset here.
                        if (Wall_item.GetVolume(null) != wallVolumeBeforeCutOut)
                            Wall_item.isClipped = true;
                    }
                }
                Env.Document.ViewManInsert(Wall_item, false);
            }
        }

        #endregion

        #endregion

        #region "Private Methods"

        /// <summary>
        /// Resets the wall and adds it to the layout of its story
        /// </summary>
        private static void AddWallToLayout(BEnvironment env, BaseWall wall, bool withIntersection, bool withCreateRooms, bool updateCeiling)
        {
            // Interim walls are never added to a layout. Dormer walls keep their state and are not
            // reset.
            if (wall == null || wall.IsInterim)
                return;

            BStory story = wall.ParentStory;
            if (!wall.IsDormerWall)
                wall.Reset();

            AECManager.AddWallToLayout(env, wall, withIntersection, withCreateRooms, updateCeiling, story);
        }

        /// <summary>
        /// Intersects the wall with its neighbours and updates the story, ceilings and roofs
        /// </summary>
        private static void AddWallToLayout(BEnvironment env, BaseWall wall, bool withIntersection, bool withCreateRooms, bool updateCeiling, BStory story)
        {
            //collect the wall for a later calculation
            if (!clippingWallAndCreateRooms)
            {
                // While q is false the wall is only queued once in u and processed later. Nothing
                // is intersected.
                if (!deletedObjects.Contains(wall))
                    deletedObjects.Add(wall);
                return;
            }

            BaseObjectCollList intersectedWalls = new BaseObjectCollList();
            // intersectedWalls receives the neighbours changed by adding this wall. Bearers are
            // intersected but not added to the story as new walls.
            WallIntersector.AddOneWall(wall, wall.Foil, IntersectionMode.Always, withIntersection, true, intersectedWalls, false);
            if (!(wall is BaseBearer))
                story.AddNewWall(wall, intersectedWalls, withCreateRooms);

            WallLayoutIntersector.IntersectAll(wall.Foil, intersectedWalls);
            wall.SetInnerSegmentMatIDs();
            // If nothing was intersected, the wall itself is still rebuilt and passed to the roof
            // update.
            if (intersectedWalls.Count == 0)
                intersectedWalls.Add(wall);

            foreach (BaseWall intersectedWall in intersectedWalls)
            {
                intersectedWall.Rebuild(false);
            }

            if (updateCeiling)
            {
                // Ceilings are updated only when both updateCeiling and automatic wall clipping
                // are on.
                if (AECManager.Settings.Diverse.AutoWallClipping)
                    story.UpdateCeiling();
            }

            //Rebuild affected roofs
            MeUpdateRoofs(env, story, intersectedWalls);
        }

        /// <summary>
        /// Adds the wall with room creation and ceiling update on.
        /// </summary>
        private static void AddWallToLayout(BEnvironment env, BaseWall wall, bool withIntersection)
        {
            AECManager.AddWallToLayout(env, wall, withIntersection, true, true);
        }

        /// <summary>
        /// Recalculates the ground plan of the story of the given foil or collects the wall for a later calculation
        /// </summary>
        private static void UpdateGroundPlanForWall(BEnvironment env, BaseWall wall, BFoil foil)
        {
            // Dormer walls, interim walls and walls that only adjust themselves never trigger a
            // story recalculation.
            if (wall == null || wall.IsDormerWall || wall.IsInterim || wall.IntersectionMode == IntersectionMode.AdjustItselfOnly)
                return;

            if (foil == null)
                return;

            BStory story = GetStoryFromFoil(wall.Document, foil);
            if (story == null)
                return;

            // When q is set, the whole story plan is recalculated right away with null as
            // wallsToIntersect. Otherwise the wall is queued once in u.
            if (clippingWallAndCreateRooms)
            {
                MeCalculateGroundPlan(story, true, null);
                return;
            }

            if (!deletedObjects.Contains(wall))
                deletedObjects.Add(wall);
        }

        #endregion	
    }



    #endregion

}
