/*
 * Clips floors and supports against the building elements that cut through them. Two collecting
 * methods, one for floors and one for supports, pick out the candidates that touch given roofs,
 * walls, bearers, chimneys, supports or ceilings. The clipping methods then take each candidate
 * out of the view manager, rebuild its base geometry if asked, clip it against the gathered solids
 * and put it back. The entry points return at once when the static clipping flag is off and
 * resolve the story from the object's foil. They first clip floors or supports, then pass the same
 * element lists to ClipRooms, GetRoofClippedCladdings and ClipInternalCladdings for rooms and
 * their claddings.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Model;

namespace Brivelin.CyAEC
{
    public sealed partial class AECManager
    {

        #region strikeThroughObjects
        /// <summary>
        /// Returns the floors in the search scope that one of intersectObjects touches, using a
        /// test chosen by clipObjectType. Returns null when intersectObjects is null or empty.
        /// Returns the empty floor list itself when the scope has no floors, and otherwise a new
        /// list, which is empty when nothing matches or when clipObjectType has no case here. Each
        /// typed foreach casts every item, so intersectObjects must hold only the type the chosen
        /// case expects.
        /// </summary>
        private static BaseObjectCollList strikeThroughObjects(BEnvironment env, ObjectSearchScope searchScope, BaseObject baseObject, ClipObjectType clipObjectType, BaseObjectCollList intersectObjects)
        {
            if (intersectObjects == null)
                return null;
            if (intersectObjects.Count == 0)
                return null;
            // Only BaseFloor objects are fetched, so every floor loop below can cast without a
            // type check.
            BaseObjectCollList retVal = env.GetObjects(searchScope, baseObject, typeof(BaseFloor));
            if (retVal.Count == 0)
                return retVal;
            BaseObjectCollList intersectedObj = new BaseObjectCollList();
            double floorZi;
            switch (clipObjectType)
            {
                case ClipObjectType.Roof:
                    foreach (BaseFloor f in retVal)
                    {
                        // Height of the floor's top face: foil plane height plus floor level plus
                        // thickness. For example, 0 + 2.5 + 0.2 gives 2.7.
                        floorZi = f.Foil.WorkingPlane.PlanePoint.z + f.Level + f.Thickness;
                        foreach (BaseRoof r in intersectObjects)
                        {
                            // This is a pure height test with no plan-view overlap. Against a roof
                            // whose level is 2.0 and whose cladding bottom has a minimum z of 0.5,
                            // the floor top of 2.7 reaches 2.5, so the floor is taken. Each roof
                            // that passes adds the floor again through AddUniqueItemsToList.
                            if (floorZi >= (r.GetLevelZ() + r.RoofCladdingBottom.Min.z))
                            {
                                AddUniqueItemsToList(intersectedObj, f);
                            }
                        }
                    }
                    break;
                case ClipObjectType.Wall:
                    foreach (BaseFloor f in retVal)
                    {
                        foreach (BaseWall w in intersectObjects)
                        {
                            // Walls only count when they belong to the story that is the parent of
                            // the floor's room. Walls of other stories are never tested in plan.
                            if ((f.Room.Parent as BStory) == w.ParentStory)
                            {
                                // The plan test asks whether any point of the wall's intersected
                                // top-view edges lies inside the floor contour.
                                if (f.Contour.IsAnyPointInside(w.TopViewEdgesIntersected))
                                {
                                    AddUniqueItemsToList(intersectedObj, f);
                                }
                            }
                        }
                    }
                    break;
                case ClipObjectType.Bearer:
                    foreach (BaseFloor f in retVal)
                    {
                        foreach (BaseBearer rasten in intersectObjects)
                        {
                            // Bearers of type UnderBeam are passed over, so they never select a
                            // floor. Every other bearer type goes through the same story and plan
                            // test as walls.
                            if (rasten.Props.WallType == WallType.UnderBeam)//#18677 ..Clippen von Deckenobjekten an Aufsparrenrasten in der Wiederholung Klasse 8 383 Einträge nicht möglich
                                continue;
                            if ((f.Room.Parent as BStory) == rasten.ParentStory)
                            {
                                if (f.Contour.IsAnyPointInside(rasten.TopViewEdgesIntersected))
                                {
                                    AddUniqueItemsToList(intersectedObj, f);
                                }
                            }
                        }
                    }
                    break;
                case ClipObjectType.Chimney:
                    foreach (BaseFloor f in retVal)
                    {
                        foreach (BaseChimney scht in intersectObjects)
                        {
                            // The chimney footprint is built as a rectangle centred on the origin,
                            // with Width along x and Depth along y, and is then moved into place
                            // by the chimney's transformation. For Width 0.4 and Depth 0.6 the
                            // corners are (-0.2,-0.3), (0.2,-0.3), (0.2,0.3) and (-0.2,0.3).
                            Poly2 scht2d = new Poly2();
                            int pCorner01 = scht2d.Points.Add(new Vector2(-scht.Width / 2, -scht.Depth / 2));
                            int pCorner02 = scht2d.Points.Add(new Vector2(scht.Width / 2, -scht.Depth / 2));
                            int pCorner03 = scht2d.Points.Add(new Vector2(scht.Width / 2, scht.Depth / 2));
                            int pCorner04 = scht2d.Points.Add(new Vector2(-scht.Width / 2, scht.Depth / 2));
                            scht2d.Transform(scht.Transformation.Matrix);
                            // There is no story check here. A chimney whose footprint reaches into
                            // the contour selects floors on every story that the scope returned.
                            if ((f.Contour.IsAnyPointInside(scht2d)))
                            {
                                AddUniqueItemsToList(intersectedObj, f);
                            }
                        }
                    }
                    break;
                case ClipObjectType.Support:
                    foreach (BaseFloor f in retVal)
                    {
                        foreach (BaseSupport support in intersectObjects)
                        {
                            // The support's plan rectangle is built from SupportProps in the same
                            // way as the chimney footprint, centred on the origin and then
                            // transformed.
                            Poly2 supp2dBB = new Poly2();
                            int pCorner01 = supp2dBB.Points.Add(new Vector2(-support.SupportProps.Width / 2, -support.SupportProps.Depth / 2));
                            int pCorner02 = supp2dBB.Points.Add(new Vector2(support.SupportProps.Width / 2, -support.SupportProps.Depth / 2));
                            int pCorner03 = supp2dBB.Points.Add(new Vector2(support.SupportProps.Width / 2, support.SupportProps.Depth / 2));
                            int pCorner04 = supp2dBB.Points.Add(new Vector2(-support.SupportProps.Width / 2, support.SupportProps.Depth / 2));
                            supp2dBB.Transform(support.Transformation.Matrix);
                            if ((f.Contour.IsAnyPointInside(supp2dBB)))
                            {
                                AddUniqueItemsToList(intersectedObj, f);
                            }
                        }
                    }
                    break;
            }

            return intersectedObj;
        }

        /// <summary>
        /// Clips each floor in toStrikeObj against the solids of the given bearers, chimneys,
        /// supports and roofs, and of the walls in the floor's own room. Any of the element lists
        /// may be null, in which case it is left out. includeWalls is only passed on to
        /// AdjustContourToOpenings, and adjustContour decides whether that call runs before
        /// clipping.
        /// </summary>
        private static void strikeThroughObjects(BEnvironment env, BaseObjectCollList toStrikeObj, BaseObjectCollList intersectingUpstandBearers, BaseObjectCollList intersectingChimneys, BaseObjectCollList intersectingSupport, BaseObjectCollList intersectingRoof, bool includeWalls, bool adjustContour)
        {
            if (toStrikeObj == null)
                return;
            if (toStrikeObj.Count == 0)
                return;
            foreach (BaseFloor f in toStrikeObj)
            {
                // The floor stays out of the view manager while its contour and solids change, and
                // is inserted again once clipping is done.
                env.Document.ViewManRemove(f, false);
                if (adjustContour)
                    f.AdjustContourToOpenings(includeWalls, null);
                // The solid list is rebuilt for every floor, because the walls of the floor's room
                // differ from floor to floor.
                SolidCollList analyzeSolids = new SolidCollList();
                if (intersectingUpstandBearers != null)
                {
                    foreach (BaseWall w in intersectingUpstandBearers)
                    {
                        // Only BaseBearer entries contribute solids. Any other wall in this list
                        // is skipped, even though the loop casts it to BaseWall.
                        if (w is BaseBearer)
                        {
                            analyzeSolids.AddRange(w.Solids);
                        }
                    }
                }
                if (intersectingChimneys != null)
                {
                    foreach (BaseChimney ch in intersectingChimneys)
                    {
                        // A chimney's clipping solid is only used when it is non-empty and passes
                        // IntegrityTest.
                        if (ch.ClippingSolid.IsEmpty == false)
                        {
                            if (ch.ClippingSolid.IntegrityTest == true)
                            {
                                int ii = analyzeSolids.Add(ch.ClippingSolid);
                            }
                        }
                    }
                }
                if (intersectingSupport != null)
                {
                    foreach (BaseSupport s in intersectingSupport)
                    {
                        foreach (Solid sol in s.Solids)
                        {
                            analyzeSolids.Add(sol);
                        }
                    }
                }
                if (intersectingRoof != null)
                {
                    SolidCollList roofSolids = new SolidCollList();
                    foreach (BaseRoof r in intersectingRoof)
                    {
                        // GetRoofSolid runs once per roof for each floor, asking for the part
                        // above the construction layer.
                        int i = roofSolids.Add(AECManager.GetRoofSolid(env, r, Elements.Roof.eRoofSolidTyp.AboveConstructionLayer, true, false, false));
                    }
                    analyzeSolids.AddRange(roofSolids);
                }
                // A null type filter fetches every object under the floor's room. Only walls are
                // used from that result.
                BaseObjectCollList subObjectsFromSameRoom = env.GetObjects(ObjectSearchScope.GivenObject, f.Room, (ObjectTypeFilter)null);
                foreach (BaseObject go in subObjectsFromSameRoom)
                {
                    BaseWall wall = go as BaseWall;
                    if (wall != null)
                    {
                        // Bearers, DivideRoomWall instances and dormer walls are left out of the
                        // room's walls. Bearers only come in through the upstand list above.
                        if (!(wall is BaseBearer) && !(wall is DivideRoomWall) && !wall.IsDormerWall)
                        {
                            foreach (Solid sol in wall.Solids)
                            {
                                // Wall solids are skipped when they are empty, fail IntegrityTest
                                // or have a volume within 0.00001 of zero.
                                if (!(sol.IsEmpty) && sol.IntegrityTest && !Brivelin.CyMath.Util.NearZero(sol.Volume(), 0.00001)) analyzeSolids.Add(sol);
                            }
                        }
                    }
                }
                f.ClipAgainstSolids(analyzeSolids);
                env.Document.ViewManInsert(f, false);
            }
        }


        /// <summary>
        /// Clips a single floor against the supports and upstand bearers of its story and against
        /// every chimney in the document, with no roof solids. Both contour adjustment and wall
        /// openings are switched on.
        /// </summary>
        private static void strikeThroughUpstandBeam(BEnvironment env, BaseFloor obj)
        {
            if (obj == null)
                return;
            if (!clipping)
                return;
            BStory st = GetStoryFromFoil(obj.Document, obj.Foil);
            BaseObjectCollList toClipObject = new BaseObjectCollList();
            int ind1 = toClipObject.Add(obj);
            BaseObjectCollList intersectingSupport = env.GetObjects(ObjectSearchScope.GivenObject, st, typeof(BaseSupport));
            BaseObjectCollList intersectingChimneys = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseChimney));
            BaseObjectCollList intersectingUpstandBearers = GetBearers(env, ObjectSearchScope.GivenObject, st, WallType.UpstandBeam);

            strikeThroughObjects(env, toClipObject, intersectingUpstandBearers, intersectingChimneys, intersectingSupport, null, true, true);
        }
        private static void strikeThroughFloor(BEnvironment env, BaseFloor obj)
        {
        }
        /// <summary>
        /// Clips a floor against upstand bearers, chimneys, the supports of its story and all roofs
        /// in the document. The floor's room is then clipped through ClipRooms, and the claddings
        /// returned by GetRoofClippedCladdings are clipped through ClipInternalCladdings.
        /// </summary>
        private static void strikeThroughRoof(BEnvironment env, BaseFloor obj)
        {
            if (obj == null)
                return;
            if (!clipping)
                return;
            BStory st = GetStoryFromFoil(obj.Document, obj.Foil);
            BaseObjectCollList toClipObject = new BaseObjectCollList();
            toClipObject.Add(obj);
            // The GetBearers result with the true flag travels as the second list argument to
            // ClipRooms and ClipInternalCladdings. Only that list and the roof-window list are
            // fetched for the room and cladding pass alone.
            BaseObjectCollList intersectingSupport = GetBearers(env, ObjectSearchScope.GivenObject, st, true);
            BaseObjectCollList intersectingRoofs = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true);
            BaseObjectCollList intersectingUpstandBearers = GetBearers(env, ObjectSearchScope.GivenObject, st, WallType.UpstandBeam);
            BaseObjectCollList intersectingChimneys = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseChimney));
            BaseObjectCollList intersectingSupports = env.GetObjects(ObjectSearchScope.GivenObject, st, typeof(BaseSupport));
            BaseObjectCollList intersectingRoofWindows = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoofWindow));

            //raus
            strikeThroughObjects(env, toClipObject, intersectingUpstandBearers, intersectingChimneys, intersectingSupports, intersectingRoofs, true, true);

            //rein
            BaseObjectCollList inMagicRoom = new BaseObjectCollList();
            // The room is wrapped in a one-item list because ClipRooms and GetRoofClippedCladdings
            // both work on lists. The cladding list is derived from the room list that has just
            // gone through ClipRooms.
            int i = inMagicRoom.Add(obj.Room);
            ClipRooms(env, inMagicRoom, intersectingSupport, intersectingRoofs, intersectingSupports, intersectingChimneys, true);
            BaseObjectCollList carryOn = GetRoofClippedCladdings(env, inMagicRoom);
            ClipInternalCladdings(env, carryOn, intersectingSupport, intersectingRoofWindows, intersectingChimneys, intersectingSupports, intersectingRoofs, true);
        }
        /// <summary>
        /// For a stair, the only action is to update its story's ceiling when the stair has an
        /// Aperture. No solids are clipped here.
        /// </summary>
        private static void strikeThroughStair(BEnvironment env, BaseStair obj)
        {
            if (obj == null)
                return;
            if (!clipping)
                return;
            BStory st = GetStoryFromFoil(obj.Document, obj.Foil);
            if (obj.Aperture != null)
                st.UpdateCeiling();
        }
        /// <summary>
        /// Clips the floors, rooms and claddings around a support against the support and its
        /// neighbours, with the story taken from the given foil. It returns early when the support
        /// is null, clipping is off, the foil is null or no story is found.
        /// </summary>
        private static void strikeThroughSupport(BEnvironment env, BaseSupport obj, BFoil foil)
        {
            if (obj == null)
                return;
            if (!clipping)
                return;
            if (foil == null)
                return;
            BStory st = GetStoryFromFoil(obj.Document, foil);
            if (st == null)
                return;
            BaseObjectCollList sameStorySupports = env.GetObjects(ObjectSearchScope.GivenObject, st, typeof(BaseSupport));
            // The support itself is removed from the story's supports, so it only enters the later
            // clips through the lists built from it.
            sameStorySupports.Remove(obj);
            BaseObjectCollList toClipObject = new BaseObjectCollList();
            toClipObject.Add(obj);
            // The returned list holds floors of the story whose contour takes in a point of the
            // support's plan rectangle. It is null if toClipObject were empty, and
            // strikeThroughObjects then does nothing.
            BaseObjectCollList interSecSupports = strikeThroughObjects(env, ObjectSearchScope.GivenObject, st, ClipObjectType.Support, toClipObject);
            BaseObjectCollList objects = new BaseObjectCollList();
            // ClipRooms fills objects, which is later used both for room clipping and as the
            // source of the claddings.
            ClipRooms(env, ObjectSearchScope.GivenObject, st, ClipObjectType.Support, toClipObject, objects);
            BaseObjectCollList intersectingUpstandBearers = GetBearers(env, ObjectSearchScope.GivenObject, st, WallType.UpstandBeam);
            BaseObjectCollList intersectingChimneys = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseChimney));
            BaseObjectCollList tmpObjs3 = new BaseObjectCollList();
            // ClipRoofs fills tmpObjs3, which is then handed on wherever a roof list is expected.
            ClipRoofs(env, ObjectSearchScope.Document, null, ClipObjectType.Support, obj, tmpObjs3);
            BaseObjectCollList carryOn2 = GetBearers(env, ObjectSearchScope.GivenObject, st, true);
            BaseObjectCollList intersectingRoofWindows = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoofWindow));

            //raus
            strikeThroughObjects(env, interSecSupports, intersectingUpstandBearers, intersectingChimneys, sameStorySupports, tmpObjs3, true, true);

            //rein
            ClipRooms(env, objects, carryOn2, tmpObjs3, sameStorySupports, intersectingChimneys, true);
            // The claddings are taken from objects, the room list already passed to ClipRooms in
            // the call before.
            BaseObjectCollList carryOn3 = GetRoofClippedCladdings(env, objects);
            ClipInternalCladdings(env, carryOn3, carryOn2, intersectingRoofWindows, intersectingChimneys, sameStorySupports, tmpObjs3, true);
        }



        #endregion strikeThroughObjects



        #region collectIntersectingSupports




        /// <summary>
        /// Adds to sachen each support in the scope that one of intersectObjects touches, and
        /// returns sachen. When intersectObjects is null or empty it returns null. When the scope
        /// has no supports it returns that empty support list, not sachen. A clipObjectType other
        /// than Roof or Ceiling leaves sachen unchanged.
        /// </summary>
        private static BaseObjectCollList collectIntersectingSupports(BEnvironment env, ObjectSearchScope searchScope, BaseObject baseObject, ClipObjectType clipObjectType, BaseObjectCollList intersectObjects, BaseObjectCollList sachen)
        {
            if (intersectObjects == null)
                return null;
            if (intersectObjects.Count == 0)
                return null;
            BaseObjectCollList retVal = env.GetObjects(searchScope, baseObject, typeof(BaseSupport));
            if (retVal.Count == 0)
                return retVal;
            BStory storey;
            switch (clipObjectType)
            {
                case ClipObjectType.Roof:
                    foreach (BaseSupport s in retVal)
                    {
                        storey = GetStoryFromFoil(env.Document, s.Foil);
                        foreach (BaseRoof r in intersectObjects)
                        {
                            // A cheap height check comes first. With a story level of 3.0 and a
                            // support height of 2.6, the support top of 5.6 is compared with the
                            // roof's level plus its cladding bottom minimum z. Only supports that
                            // reach that height get the costly solid test.
                            if ((storey.Level + s.Height) >= (r.GetLevelZ() + r.RoofCladdingBottom.Min.z))
                            {
                                Solid sRoof = AECManager.GetRoofSolid(env, r, Elements.Roof.eRoofSolidTyp.AboveConstructionLayer, true, false, false);
                                // The roof solid is rebuilt for every support and roof pair. The
                                // support counts only if its hull intersected with a clone of that
                                // solid is not empty.
                                if (!(s.HullSolid.Intersectioned((Solid)sRoof.Clone())).IsEmpty)
                                {
                                    AddUniqueItemsToList(sachen, s);
                                }
                            }
                        }
                    }
                    break;
                case ClipObjectType.Ceiling:
                    foreach (BaseSupport s in retVal)
                    {
                        BStory s_story = GetStoryFromFoil(env.Document, s.Foil);
                        foreach (BaseCeiling c in intersectObjects)
                        {
                            // A ceiling is tested only when its foil resolves to the same story as
                            // the support. The test then uses the support's plan rectangle against
                            // the ceiling contour.
                            if (GetStoryFromFoil(c.Document, c.Foil) == s_story)
                            {
                                Poly2 supp2dBB = new Poly2();
                                int pCorner01 = supp2dBB.Points.Add(new Vector2(-s.SupportProps.Width / 2, -s.SupportProps.Depth / 2));
                                int pCorner02 = supp2dBB.Points.Add(new Vector2(s.SupportProps.Width / 2, -s.SupportProps.Depth / 2));
                                int pCorner03 = supp2dBB.Points.Add(new Vector2(s.SupportProps.Width / 2, s.SupportProps.Depth / 2));
                                int pCorner04 = supp2dBB.Points.Add(new Vector2(-s.SupportProps.Width / 2, s.SupportProps.Depth / 2));
                                supp2dBB.Transform(s.Transformation.Matrix);
                                if ((c.Contour.IsAnyPointInside(supp2dBB)))
                                {
                                    AddUniqueItemsToList(sachen, s);
                                }
                            }
                        }
                    }
                    break;
            }

            return sachen;
        }
        /// <summary>
        /// Clips every support in toStrikeObj against one shared list, made of the
        /// above-construction-layer solids of the given roofs and all solids of the given ceilings.
        /// Either source list may be null. When adjustHull is true, each support's solid geometry
        /// is rebuilt before clipping.
        /// </summary>
        private static void strikeThroughSupport(BEnvironment env, BaseObjectCollList toStrikeObj, BaseObjectCollList intersectingRoof, BaseObjectCollList intersectingCeilings, bool adjustHull)
        {
            if (toStrikeObj == null)
                return;
            if (toStrikeObj.Count == 0)
                return;
            // The clip list is filled once, before the loop, because it does not depend on the
            // support being clipped.
            SolidCollList toClipRoof = new SolidCollList();
            if (intersectingRoof != null)
            {
                foreach (BaseRoof r in intersectingRoof)
                {
                    int i = toClipRoof.Add(AECManager.GetRoofSolid(env, r, Elements.Roof.eRoofSolidTyp.AboveConstructionLayer, true, false, false));
                }
            }
            if (intersectingCeilings != null)
            {
                foreach (BaseCeiling c in intersectingCeilings)
                {
                    toClipRoof.AddRange(c.Solids);
                }
            }

            foreach (BaseSupport s in toStrikeObj)
            {
                // As with floors, the support is out of the view manager while
                // ConstructSolidGeometry and ClipAgainstSolids change it.
                env.Document.ViewManRemove(s, false);
                if (adjustHull)
                    s.ConstructSolidGeometry();

                s.ClipAgainstSolids(toClipRoof);
                env.Document.ViewManInsert(s, false);
            }
        }


        #endregion collectIntersectingSupports

        /// <summary>
        /// Clips a support against the roofs it reaches and the bearers of its story, and then
        /// clips the story's floors, the support's rooms and their claddings against that support
        /// alone.
        /// </summary>
        private static void strikeThroughSupport(BEnvironment env, BaseSupport obj)
        {
            if (obj == null)
                return;
            if (!clipping)
                return;
            BStory st = GetStoryFromFoil(obj.Document, obj.Foil);
            BaseObjectCollList toClipSup = new BaseObjectCollList();
            int ind3 = toClipSup.Add(obj);
            BaseObjectCollList interSecSupports = new BaseObjectCollList();
            // ClipRoofs fills interSecSupports, which is then passed as the roof list to the
            // support clip.
            ClipRoofs(env, ObjectSearchScope.Document, null, ClipObjectType.Support, obj, interSecSupports);
            BaseObjectCollList interSecCeilings = GetBearers(env, ObjectSearchScope.GivenObject, st, true);
            BaseObjectCollList interSecFloors = env.GetObjects(ObjectSearchScope.GivenObject, st, typeof(BaseFloor));
            BaseObjectCollList toStrike = new BaseObjectCollList();
            ClipRooms(env, ObjectSearchScope.GivenObject, st, ClipObjectType.Support, toClipSup, toStrike);

            //raus
            strikeThroughSupport(env, toClipSup, interSecSupports, interSecCeilings, false);
            // Every floor of the story is passed, not just overlapping ones, and each is clipped
            // against the support's solids only. adjustContour is on, but includeWalls is off.
            strikeThroughObjects(env, interSecFloors, null, null, toClipSup, null, false, true);

            //rein
            ClipRooms(env, toStrike, null, null, toClipSup, null, true);
            BaseObjectCollList toStrike2 = GetRoofClippedCladdings(env, toStrike);
            // The support is the only element given here, and the final flag is false, unlike the
            // other entry points.
            ClipInternalCladdings(env, toStrike2, null, null, null, toClipSup, null, false);
        }

        /// <summary>
        /// Runs both support passes for the same support. First come the neighbouring floors, rooms
        /// and claddings of its own foil's story, then the support itself and its surroundings.
        /// Each pass checks clipping and null input again on its own.
        /// </summary>
        private static void strikeThroughSupportComplete(BEnvironment env, BaseSupport obj)
        {
            if (obj == null)
                return;
            if (!clipping)
                return;
            strikeThroughSupport(env, obj, obj.Foil);
            strikeThroughSupport(env, obj);
        }

    }
}
