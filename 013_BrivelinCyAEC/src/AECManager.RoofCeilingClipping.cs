#region

using System;
using System.Collections.Generic;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Model;
using Brivelin.CyCatalog;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Settings;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Collections;
using Brivelin.MeltaBex;

#endregion

namespace Brivelin.CyAEC
{
    /// <summary>
    /// AEC Element Manager
    /// </summary>
    public sealed partial class AECManager
    {
        private static bool m_DoClip;

        #region Private Methods

        #region Clip

        /// <summary>
        /// Clips given roof against given solid bodies.
        /// </summary>
        /// <param name="env">Env</param>
        /// <param name="searchScope">Search scope</param>
        /// <param name="startUnit">Start unit</param>
        /// <param name="clipObjectType">Clip object type</param>
        /// <param name="clipObject">Clip object</param>
        /// <param name="roofObjList">Objects to modify due roofs</param>
        private static void ClipRoofs(BEnvironment env, ObjectSearchScope searchScope, BaseObject startUnit, ClipObjectType clipObjectType, BaseObject clipObject, BaseObjectCollList roofObjList)
        {
            // Roofs that need processing are only appended to roofObjList; nothing is clipped in
            // this method.
            if (clipObject == null || roofObjList == null) return;

            BaseObjectCollList roofList = env.GetObjects(searchScope, startUnit, typeof (BaseRoof), true);
            if (roofList.Count == 0) return;

            BFoil foil = null;
            // Bearer, chimney and roof clip objects collect nothing.
            switch (clipObjectType)
            {
                case ClipObjectType.Bearer:
                    break;
                case ClipObjectType.Ceiling:
                    BaseCeiling ceiling = clipObject as BaseCeiling;
                    if (ceiling == null) return;

                    foil = ceiling.Foil;
                    if (foil == null) foil = env.Document.FindBaseObjectByGuid(ceiling.FoilGuid) as BFoil;
                    // The foil falls back from the ceiling's own foil to a lookup by guid and then
                    // to the active foil.
                    if (foil == null) foil = Application.ActiveFoil;

                    // Top of the ceiling in absolute z: foil plane z plus ceiling level plus
                    // thickness, e.g. 3.0 + 2.5 + 0.2 = 5.7; roofs whose lowest point is above
                    // this are skipped without building a solid.
                    double cZ = (foil.WorkingPlane.PlanePoint.z + ceiling.Level) + ceiling.Thickness;
                    foreach (BaseRoof roof in roofList)
                    {
                        if (cZ < roof.GetLevelZ() + roof.Roof.Min.z) continue;
                        Solid solid = GetRoofSolid(env, roof, eRoofSolidTyp.AboveConstructionLayer, true, false, false);
                        foreach (Solid s in ceiling.Solids)
                        {
                            // The roof solid is cloned for each test so the intersection does not
                            // alter it; one touching ceiling solid is enough to add the roof.
                            if (s.Intersectioned((Solid) solid.Clone()).IsEmpty) continue;
                            AddUniqueItemsToList(roofObjList, roof);
                            break;
                        }
                    }
                    break;
                case ClipObjectType.Chimney:
                    break;
                case ClipObjectType.Roof:
                    break;
                case ClipObjectType.Support:
                    BaseSupport support = clipObject as BaseSupport;
                    if (support == null) return;

                    foil = support.Foil;
                    if (foil == null) foil = env.Document.FindBaseObjectByGuid(support.FoilGuid) as BFoil;
                    if (foil == null) foil = Application.ActiveFoil;

                    // Top of the support in absolute z is foil plane z plus support height; it is
                    // compared with the bottom of the roof cladding rather than the roof body.
                    double cHe = (foil.WorkingPlane.PlanePoint.z + support.Height);
                    foreach (BaseRoof roof in roofList)
                    {
                        if (cHe < roof.GetLevelZ() + roof.RoofCladdingBottom.Min.z) continue;
                        Solid solid = GetRoofSolid(env, roof, eRoofSolidTyp.AboveConstructionLayer, true, false, false);
                        if (support.HullSolid.Intersectioned((Solid) solid.Clone()).IsEmpty) continue;
                        AddUniqueItemsToList(roofObjList, roof);
                    }
                    break;
                case ClipObjectType.Wall:
                    BaseWall wall = clipObject as BaseWall;
                    if (wall == null) return;
                    foreach (BaseRoof roof in roofList)
                    {
                        // UpperLevel is compared directly with the roof's lowest z, without a foil
                        // offset as for ceilings and supports.
                        if (wall.UpperLevel < roof.GetLevelZ() + roof.Roof.Min.z) continue;
                        Solid solid = GetRoofSolid(env, roof, eRoofSolidTyp.AboveConstructionLayer, true, false, false);
                        if (wall.HullSolid.Intersectioned((Solid)solid.Clone()).IsEmpty) continue;
                        AddUniqueItemsToList(roofObjList, roof);
                    }
                    break;
            }
        }

        /// <summary>
        /// Clips given roofs and all elements that are touched by them.
        /// </summary>
        /// <param name="env">Env</param>
        /// <param name="roofList">Roofs to be clipped</param>
        /// <param name="roof">Roof to take out of the roof list before clipping</param>
        private static void ClipRoofs(BEnvironment env, BaseObjectCollList roofList, BaseRoof roof)
        {
            if (roofList == null) return;
            BaseObjectCollList chimneyList = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseChimney));
            var wallObjList = new BaseObjectCollList();
            CollectWallsToClip(env, ObjectSearchScope.Document, null, ClipObjectType.Roof, roofList, wallObjList);
            BaseObjectCollList ceilingList = ClipCeilings(env, ObjectSearchScope.Document, null, true);
            BaseObjectCollList bearerList = strikeThroughObjects(env, ObjectSearchScope.Document, null, ClipObjectType.Roof, roofList);
            BaseObjectCollList upstandBeamList = GetBearers(env, ObjectSearchScope.Document, null, WallType.UpstandBeam);
            BaseObjectCollList underBeamList = GetBearers(env, ObjectSearchScope.Document, null, WallType.UnderBeam);
            var supportObjList = new BaseObjectCollList();
            collectIntersectingSupports(env, ObjectSearchScope.Document, null, ClipObjectType.Roof, roofList, supportObjList);
            var spaceObjList = new BaseObjectCollList();
            ClipRooms(env, ObjectSearchScope.Document, null, ClipObjectType.Roof, roofList, spaceObjList);
            BaseObjectCollList roofWindowList = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoofWindow));
            // The given roof is collected with the others first, so walls, ceilings, bearers,
            // supports and spaces touched by it are found, and only then is it left out of the
            // roofs to be rebuilt and used as clipping bodies.
            if (roof != null) roofList.Remove(roof);

            // Roofs are rebuilt and cut first, because the beams, ceilings, bearers, walls and
            // spaces after this are clipped against the roof solids it produces.
            ClipRoofs(env, roofList, true);
            ClipBearers(env, underBeamList, roofList, true);
            ClipCeilings(env, ceilingList, null, roofList, chimneyList, true);
            strikeThroughObjects(env, bearerList, upstandBeamList, chimneyList, supportObjList, roofList, true, true);
            ClipCeilingDelegate(env, wallObjList, ceilingList, roofList, true);
            ClipRooms(env, spaceObjList, ceilingList, roofList, supportObjList, chimneyList, true);
            // Dependent spaces are taken from the clipped spaces, so this must run after the first
            // ClipSpaces call.
            BaseObjectCollList subSpaceList = GetRoofClippedCladdings(env, spaceObjList);
            ClipInternalCladdings(env, subSpaceList, ceilingList, roofWindowList, chimneyList, supportObjList, roofList, true);
        }

        /// <summary>
        /// Clip given roof in GUI intercation
        /// </summary>
        /// <param name="env">Environment</param>
        /// <param name="roof">Roof element</param>
        private static void ClipRoofs(BEnvironment env, AECRoofElement roof)
        {
            if (roof == null) return;
            
            if (!m_DoClip) return;

            BaseObjectCollList roofList = env.GetObjects(ObjectSearchScope.Document, null, typeof (BaseRoof), true);
            var wallObjList = new BaseObjectCollList();
            CollectWallsToClip(env, ObjectSearchScope.Document, null, ClipObjectType.Roof, roofList, wallObjList);
            var ceilingObjList = new BaseObjectCollList();
            ClipCeilings(env, ObjectSearchScope.Document, null, ClipObjectType.Roof, roofList, ceilingObjList);
            BaseObjectCollList bearerList = strikeThroughObjects(env, ObjectSearchScope.Document, null, ClipObjectType.Roof, roofList);
            var supportObjList = new BaseObjectCollList();
            collectIntersectingSupports(env, ObjectSearchScope.Document, null, ClipObjectType.Roof, roofList, supportObjList);
            BaseObjectCollList underBeamList = GetBearers(env, ObjectSearchScope.Document, null, WallType.UnderBeam);
            var spaceObjList = new BaseObjectCollList();
            ClipRooms(env, ObjectSearchScope.Document, null, ClipObjectType.Roof, roofList, spaceObjList);
            BaseObjectCollList openingList = env.GetObjects(ObjectSearchScope.Document, null, typeof (BaseRoofWindow));
            BaseObjectCollList chimneyList = env.GetObjects(ObjectSearchScope.Document, null, typeof (BaseChimney));

            // Unlike the roof overload with a roof argument, geometry is not rebuilt here, and the
            // elements are clipped without geometry update after the spaces.
            ClipRoofs(env, roofList, false);
            ClipRooms(env, spaceObjList, ceilingObjList, roofList, supportObjList, chimneyList, true);
            BaseObjectCollList subSpaceList = GetRoofClippedCladdings(env, spaceObjList);
            ClipInternalCladdings(env, subSpaceList, ceilingObjList, openingList, chimneyList, supportObjList, roofList, true);
            // Chimneys are not passed here, so ceilings are clipped against roofs only.
            ClipCeilings(env, ceilingObjList, null, roofList, null, false);
            strikeThroughSupport(env, supportObjList, roofList, null, false);
            strikeThroughObjects(env, bearerList, null, null, null, roofList, false, true);
            ClipCeilingDelegate(env, wallObjList, null, roofList, false);
            ClipBearers(env, underBeamList, roofList, false);
        }

        /// <summary>
        /// Clip given roof to roof, wall, ceiling and chimney interaction
        /// </summary>
        /// <param name="env">Env</param>
        /// <param name="roof">Roof</param>
        private static void ClipRoofs(BEnvironment env, BaseRoof roof)
        {
            if (roof == null) return;
            
            if (!m_DoClip) return;

            BaseObjectCollList roofList = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true);
            // The given roof is appended in case the document query does not yet return it;
            // ClipRoofs with a roof argument then takes it out again before clipping.
            roofList.Add(roof);
            ClipRoofs(env, roofList, roof);
        }

        /// <summary>
        /// Unclip given roof to roof, wall, ceiling and chimney interaction
        /// </summary>
        /// <param name="env">Env</param>
        /// <param name="roof">Roof</param>
        /// <remarks>Its not know why there was taken a roof argument and after that its not used.</remarks>
        private static void UnclipRoofs(BEnvironment env, BaseRoof roof)
        {
            if (roof == null) return;
            
            if (!m_DoClip) return;

            BaseObjectCollList roofList = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true);
            // All document roofs are reclipped with no roof taken out, so the result reflects the
            // current set of roofs.
            ClipRoofs(env, roofList, (BaseRoof) null);
        }

        /// <summary>
        /// Clips given dormer against its children walls. Children walls can be intercepted by roof body and has to be clipped 
        /// according roof solid or in order of dormer item placement. If placement is before roof, then the roof is the upper 
        /// bound. If placement is after roof, then roof is the upper bound.
        /// </summary>
        /// <param name="env">Env</param>
        /// <param name="dormer">Dormmer to clip</param>
        private static void ClipRoofs(BEnvironment env, BaseDormer dormer)
        {
            if (dormer == null) return;
            
            if (!m_DoClip) return;

            // Only wall children of the dormer are clipped; other children are skipped.
            BaseObjectCollList walls = new BaseObjectCollList();
            foreach (AECElement element in dormer.Children)
            {
                BaseWall wallObj = element as BaseWall;
                if (wallObj == null) continue;
                walls.Add(wallObj);
            }
            ClipCeilingDelegate(env, walls, null, env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true), false);
        }

        /// <summary>
        /// Execute clipping operation
        /// </summary>
        /// <param name="env">Env</param>
        /// <param name="roofList">Roofs to be clipped</param>
        /// <param name="updateGeometry">Update geometry</param>
        private static void ClipRoofs(BEnvironment env, BaseObjectCollList roofList, bool updateGeometry)
        {
            if (roofList == null || roofList.Count == 0) return;
            IIBaseObjectEnumerator enumerator = roofList.GetEnumerator();
            {
                while (enumerator.MoveNext())
                {
                    BaseRoof roof = (BaseRoof) enumerator.Current;
                    // remove roof from view manager so that roof openings can cut the roof surface.
                    env.Document.ViewManRemove(roof, false);
                    if (updateGeometry) roof.Rebuild();

                    var upperChimneyList = new List<BaseChimney>();
                    var chimneyClippingSolidList = new SolidCollList();
                    // The out lists replace the ones created above; when no upper chimney is found
                    // the roof is inserted again without any cut.
                    bool found = roof.GetAssignedChimneys(true, out upperChimneyList, out chimneyClippingSolidList);
                    if (found) // there are upper chimneys which need a hole in roof construction layer
                    {
                        var upperOnly = new SolidCollList();
                        foreach (BaseChimney ch in upperChimneyList) // in case there are two or more chimneys in one roof
                        {
                            // Empty or non-integral chimney solids are skipped before the
                            // difference, since either would only make the cut fail.
                            if (ch.ClippingSolid.IsEmpty) continue;
                            if (!ch.ClippingSolid.IntegrityTest) continue;
                            upperOnly.Add(ch.ClippingSolid); // construction plane clipping cuts
                        }
                        // make your chimney holes in construction layer
                        foreach (Solid roofSolid in chimneyClippingSolidList)
                        {
                            foreach (Solid chimneySolid in upperOnly)
                            {
                                try
                                {
                                    // Difference acts on roofSolid itself, so each chimney hole
                                    // accumulates in the roof's construction-layer solid; the
                                    // chimney solid is cloned so the chimney's own ClippingSolid
                                    // is not consumed by the operation.
                                    roofSolid.Difference((Solid) chimneySolid.Clone());
                                }
                                catch (BaseException) // invalid diff exception occures quite often, because the cut cones are only persistent to z and x of first clipping plane <see cref="BaseChimney.CorePoint"/>, so what..
                                {
                                }
#pragma warning disable 168
                                catch (Exception err)
                                {
                                    Logging.Log(null, A.PP.L(1978), err.Message, LoggingType.Error);
                                }
#pragma warning restore 168
                            }
                        }
                    }

                    // add it again
                    env.Document.ViewManInsert(roof, false);
                }
            }
        }

        #endregion

        #region Ceiling

        /// <summary>
        /// Returns the ceiling clipping objects acc given criterier.
        /// </summary>
        /// <param name="env">Env</param>
        /// <param name="searchScope">Searching scope</param>
        /// <param name="startUnit">Scope unit</param>
        /// <param name="clipObjectType">Clipping object type</param>
        /// <param name="roofList">Clipping roofs</param>
        /// <param name="ceilingObjList">Changeable ceiling objects</param>
        private static void ClipCeilings(BEnvironment env, ObjectSearchScope searchScope, BaseObject startUnit, ClipObjectType clipObjectType, BaseObjectCollList roofList, BaseObjectCollList ceilingObjList)
        {
            if (roofList == null) return;
            BaseObjectCollList ceilingList = env.GetObjects(searchScope, startUnit, typeof (BaseCeiling));
            if (ceilingList.Count == 0) return;

            switch (clipObjectType)
            {
                case ClipObjectType.Roof:
                    #region Roof

                    foreach (BaseCeiling ceiling in ceilingList)
                    {
                        // Foil is used directly here, with no guid or active-foil fallback as in
                        // the other ceiling paths.
                        double roofRange = ceiling.Foil.WorkingPlane.PlanePoint.z + ceiling.Level + ceiling.Thickness;
                        foreach (BaseRoof roof in roofList)
                        {
                            if (roofRange < roof.GetLevelZ() + roof.RoofCladdingBottom.Min.z) continue;
                            // A ceiling is added once for each roof it reaches, so it can appear
                            // several times in ceilingObjList.
                            ceilingObjList.Add(ceiling);
                        }
                    }

                    #endregion

                    break;
            }
        }

        /// <summary>
        /// Returns the ceilings in document. Automatic generated ceilings will contain to un clipped list.
        /// </summary>
        /// <param name="env">Env</param>
        /// <param name="searchScope">Search scope</param>
        /// <param name="startUnit">Start unit</param>
        /// <param name="automatic">Automatic flag</param>
        /// <returns>Ceilings</returns>
        private static BaseObjectCollList ClipCeilings(BEnvironment env, ObjectSearchScope searchScope, BaseObject startUnit, bool automatic)
        {
            BaseObjectCollList ceilingList = env.GetObjects(searchScope, startUnit, typeof(BaseCeiling));
            // With automatic set all ceilings are returned; otherwise automatic ceilings are
            // removed, collected first because the list cannot change while it is enumerated.
            if (automatic) return ceilingList;

            var ceilingAddList = new BaseObjectCollList();
            foreach (BaseCeiling ceiling in ceilingList)
            {
                if (!ceiling.Automatic) continue;
                ceilingAddList.Add(ceiling);
            }
            foreach (BaseCeiling ceiling in ceilingAddList)
            {
                ceilingList.Remove(ceiling);
            }
            return ceilingList;
        }

        /// <summary>
        /// Executes the ceiling clipping
        /// </summary>
        /// <param name="env">Env</param>
        /// <param name="ceilingList">Clipping ceiling</param>
        /// <param name="opningList">Openings to find inside ceilings</param>
        /// <param name="roofList">Roofs to clip against</param>
        /// <param name="chimneyList">Chimneys to clip against</param>
        /// <param name="updateGeometry">Update geometry</param>
        private static void ClipCeilings(BEnvironment env, BaseObjectCollList ceilingList, BaseObjectCollList opningList,
                                         BaseObjectCollList roofList, BaseObjectCollList chimneyList, bool updateGeometry)
        {
            if (ceilingList == null || ceilingList.Count == 0) return;

            var solidList = new SolidCollList();
            if (roofList != null)
            {
                foreach (BaseRoof roof in roofList)
                {
                    // One list of clipping bodies holds roof, chimney and opening solids, and each
                    // ceiling is clipped against all of them at once.
                    int cIndex = solidList.Add(GetRoofSolid(env, roof, eRoofSolidTyp.AboveConstructionLayer, true, false, false));
                }
            }
            if (chimneyList != null)
            {
                foreach (BaseChimney chimney in chimneyList)
                {
                    int cIndex = solidList.Add(chimney.ClippingSolid);
                }
            }

            if (opningList != null)
            {
                foreach (BaseOpening op in opningList)
                {
                    int cIndex = solidList.Add(op.OpeningSolid);
                }
            }
            foreach (BaseCeiling ceiling in ceilingList)
            {
                // Ceilings without solids are skipped, so they are neither removed from nor
                // reinserted into the view manager.
                if (ceiling.Solids == null) continue;
                if (ceiling.Solids.Count == 0) continue;
                env.Document.ViewManRemove(ceiling, false);
                if (updateGeometry) ceiling.ConstructSolidGeometry();
                ceiling.ClipAgainstSolids(solidList);
                if (opningList != null)
                {
                    foreach (BaseOpening op in opningList)
                    {
                        // Openings already among the ceiling's children are not added again.
                        if (ceiling.Children.Contains(op)) continue;
                        int cIndex = ceiling.AddOpening(op);
                    }
                }
                env.Document.ViewManInsert(ceiling, false);
            }
        }

        /// <summary>
        /// Clips the ceilings that fits conditions of given element
        /// </summary>
        /// <param name="env">Env</param>
        /// <param name="ceilingObj">Ceiling that is starting point in clipping.</param>
        private static void ClipCeilings(BEnvironment env, BaseCeiling ceilingObj)
        {
            if (ceilingObj == null) return;
            
            if (!m_DoClip) return;

            var story = GetStoryFromFoil(ceilingObj.Document, ceilingObj.Foil);
            var ceilingObjList = new BaseObjectCollList(); // objects to process for ceiling
            ceilingObjList.Add(ceilingObj);
            var openingObjList = new BaseObjectCollList();
            ClipCeilings(env, ObjectSearchScope.Document, null, ClipObjectType.Ceiling, ceilingObj, openingObjList);
            var roofObjList = new BaseObjectCollList(); // objects to process for roof
            ClipRoofs(env, ObjectSearchScope.Document, null, ClipObjectType.Ceiling, ceilingObj, roofObjList);
            var chimneyObjList = new BaseObjectCollList();
            ClipChimneys(env, ObjectSearchScope.Document, null, ClipObjectType.Ceiling, ceilingObj, chimneyObjList);
            var wallObjList = new BaseObjectCollList();
            // Walls, supports and spaces are searched only in the ceiling's story, while openings,
            // roofs and chimneys are searched in the whole document.
            CollectWallsToClip(env, ObjectSearchScope.GivenObject, story, ClipObjectType.Ceiling, ceilingObjList, wallObjList);
            var supportObjList = new BaseObjectCollList();
            collectIntersectingSupports(env, ObjectSearchScope.GivenObject, story, ClipObjectType.Ceiling, ceilingObjList, supportObjList);
            var spaceObjList = new BaseObjectCollList();
            ClipRooms(env, ObjectSearchScope.GivenObject, story, ClipObjectType.Ceiling, ceilingObjList, spaceObjList);
            BaseObjectCollList openingList = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoofWindow));

            // process ceiling stuff
            ClipCeilings(env, ceilingObjList, openingObjList, roofObjList, chimneyObjList, false); // ceiling
            ClipCeilingDelegate(env, wallObjList, ceilingObjList, null, false); // wall
            strikeThroughSupport(env, supportObjList, null, ceilingObjList, false); //support
            // process objects to be modified concerning ceiling clipping 
            ClipRooms(env, spaceObjList, ceilingObjList, roofObjList, supportObjList, chimneyObjList, true);
            BaseObjectCollList subSpaceList = GetRoofClippedCladdings(env, spaceObjList);
            ClipInternalCladdings(env, subSpaceList, ceilingObjList, openingList, chimneyObjList, supportObjList, roofObjList, true);
        }

        /// <summary>
        /// Executed the ceiling unclipping for a given element
        /// </summary>
        /// <param name="env">Env</param>
        /// <param name="ceilingObj">Changed ceimling object</param>
        private static void UnclipCeilings(BEnvironment env, BaseCeiling ceilingObj)
        {
            // Automatic ceilings are not unclipped.
            if (ceilingObj == null || ceilingObj.Automatic) return;
            
            if (!m_DoClip) return;

            // ceiling clip
            var story = env.CurrentBuilding.CurrentStory;
            BFoil foil = ceilingObj.Foil;
            if (foil == null) foil = env.Document.FindBaseObjectByGuid(ceilingObj.FoilGuid) as BFoil;
            if (foil != null) story = GetStoryFromFoil(ceilingObj.Document, foil);
            var ceilingObjList = new BaseObjectCollList();
            ceilingObjList.Add(ceilingObj);
            BaseObjectCollList wallList = env.GetObjects(ObjectSearchScope.CurrentStory, null, typeof(BaseWall));
            // get modifying object lists
            var roofObjList = new BaseObjectCollList();
            ClipRoofs(env, ObjectSearchScope.Document, null, ClipObjectType.Ceiling, ceilingObj, roofObjList);
            // get objects to be modified
            ceilingObjList.Clear();
            ceilingObjList = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseCeiling));
            // Walls come from the current story, not from the story found above.
            ClipCeilingDelegate(env, wallList, ceilingObjList, roofObjList, true);
        }

        /// <summary>
        /// Unclipping the roofs for a given ceiling
        /// </summary>
        /// <param name="env">Env</param>
        /// <param name="ceilingObj">Modifying element for cliping operation</param>
        private static void UnclipRoofs(BEnvironment env, BaseCeiling ceilingObj)
        {
            if (ceilingObj == null) return;
            
            if (!m_DoClip) return;

            BaseObjectCollList roofList = env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true);
            // All document roofs are reclipped; the ceiling argument is only checked for null.
            ClipRoofs(env, roofList, (BaseRoof) null);
        }

        #endregion

        #endregion
    }
}
