using Brivelin.CyAEC.Elements;
using Brivelin.CyCore.Collections;
using Brivelin.CySolid.Collections;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;

namespace Brivelin.CyAEC
{
    /// <summary>
    /// The per-element steps InsertElement, RemoveElement and ChangeElement dispatch to: each hands
    /// the element to this version's clipping step for its kind.
    /// </summary>
    public sealed partial class AECManager
    {
        // Room texts that had no parent room when the document was read; after loading each joins
        // the room whose contour holds its origin.
        internal static BaseObjectCollList UnparentedObjects = new BaseObjectCollList();

        // A wall joins the layout through the wall post-processing (intersection, rooms, bearers).
        private static void InsertWall(BEnvironment env, BaseWall wall, bool performIntersection)
        {
            AddWallPostProcessing(env, wall, performIntersection, false);
        }

        // A reactive change (caused by another element) does not intersect again.
        private static void ChangeWall(BEnvironment env, BaseWall wall, bool transformed, bool reactive)
        {
            MoveWallPostProcessing(env, wall, !reactive, false, transformed);
        }

        private static void RemoveWall(BEnvironment env, BaseWall wall, BFoil foil)
        {
            UpdateGroundPlanForWall(env, wall, foil);
        }

        private static void InsertBearer(BEnvironment env, BaseBearer bearer) { ClipBearers(env, bearer); }
        private static void ChangeBearer(BEnvironment env, BaseBearer bearer) { ClipBearers(env, bearer); }
        private static void RemoveBearer(BEnvironment env, BaseBearer bearer, BFoil foil) { ClipBearers(env, bearer, foil); }

        private static void InsertRoofElement(BEnvironment env, Elements.Roof.AECRoofElement roof) { ClipRoofs(env, roof); }
        private static void ChangeRoof(BEnvironment env, BaseRoof roof) { ClipRoofs(env, roof); }
        private static void ChangeDormer(BEnvironment env, BaseDormer dormer) { ClipRoofs(env, dormer); }
        private static void RemoveRoof(BEnvironment env, BaseRoof roof) { UnclipRoofs(env, roof); }

        private static void InsertDoorWindow(BEnvironment env, BaseOpening opening) { ClipAreaWithRoof(env, opening); }
        private static void ChangeDoorWindow(BEnvironment env, BaseOpening opening) { ClipAreaWithRoof(env, opening); }
        private static void RemoveDoorWindow(BEnvironment env, BaseOpening opening) { ClipAreaWithRoof(env, opening); }

        private static void InsertOpeningInCeiling(BEnvironment env, BaseCeiling ceiling) { ClipCeilings(env, ceiling); }
        private static void ChangeOpeningInCeiling(BEnvironment env, BaseCeiling ceiling) { ClipCeilings(env, ceiling); }
        private static void RemoveOpeningInCeiling(BEnvironment env, BaseCeiling ceiling) { UnclipCeilings(env, ceiling); }

        private static void InsertChimney(BEnvironment env, BaseChimney chimney) { ClipCladdingsChimneys(env, chimney); }
        private static void ChangeChimney(BEnvironment env, BaseChimney chimney) { ClipCladdingsChimneys(env, chimney); }
        private static void RemoveChimney(BEnvironment env, BaseChimney chimney) { ClipCladdingsChimneys(env, chimney); }

        private static void InsertSupport(BEnvironment env, BaseSupport support) { strikeThroughSupport(env, support); }
        private static void ChangeSupport(BEnvironment env, BaseSupport support) { strikeThroughSupport(env, support); }
        private static void RemoveSupport(BEnvironment env, BaseSupport support, BFoil foil) { strikeThroughSupport(env, support, foil); }

        // A floor is struck through by upstand beams, the roofs over it and its own storey's elements.
        private static void InsertBaseFloor(BEnvironment env, BaseFloor floor) { ChangeBaseFloor(env, floor); }
        private static void ChangeBaseFloor(BEnvironment env, BaseFloor floor)
        {
            strikeThroughUpstandBeam(env, floor);
            strikeThroughRoof(env, floor);
            strikeThroughFloor(env, floor);
        }

        private static void ChangeInternalCladding(BEnvironment env, BaseInternalCladding cladding) { AdjustForInternalCladdingChange(env, cladding); }
        private static void ChangeStair(BEnvironment env, BaseStair stair) { strikeThroughStair(env, stair); }

        // Terrain elements and shapers change the terrain: it is built again.
        private static void ChangeTerrainElement(BEnvironment env, AECElement element)
        {
            if (env.Terrain != null && env.Terrain.TerrainObject != null)
                env.Terrain.TerrainObject.Rebuild(false);
        }

        // The roofs the given walls reach (each wall against every roof of the document, since a
        // roof may stand on a storey above the walls') are clipped again with their geometry rebuilt.
        private static void MeUpdateRoofs(BEnvironment env, BStory story, BaseObjectCollList walls)
        {
            if (!clipping || walls == null || walls.Count == 0) return;
            BaseObjectCollList roofs = new BaseObjectCollList();
            foreach (BaseWall wall in walls)
                ClipRoofs(env, ObjectSearchScope.Document, null, ClipObjectType.Wall, wall, roofs);
            ClipRoofs(env, roofs, true);
        }

        // The walls are rebuilt and clipped against the ceilings and roofs of the scope.
        private static void ClipRoofOrCeilingDelegate(BEnvironment env, BaseObjectCollList walls, ObjectSearchScope scope, BaseObject parent)
        {
            ClipCeilingDelegate(env, walls, env.GetObjects(scope, parent, typeof(BaseCeiling)), env.GetObjects(scope, parent, typeof(BaseRoof), true), true);
        }

        // Every room's internal cladding in the document is built again and cut by all roofs,
        // ceilings, roof windows, chimneys and supports.
        private static void ClipAreaWithRoofInAllDoc(BEnvironment env)
        {
            if (!clipping) return;
            BaseObjectCollList claddings = GetRoofClippedCladdings(env, env.GetObjects(ObjectSearchScope.Document, null, typeof(BRoom)));
            ClipInternalCladdings(env, claddings, env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseCeiling)),
                env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoofWindow)), env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseChimney)),
                env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseSupport)), env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true), true);
        }

        // The sides 0 and 2 of the walls the intersection touched join the sides the rooms are
        // built from again (a null list is left as it is: the caller seeds it later).
        private static void AddToUpdateRooms(System.Collections.ArrayList wallSides, BaseObjectCollList relatedComponents)
        {
            if (wallSides == null || relatedComponents == null) return;
            foreach (object obj in relatedComponents)
            {
                BaseWall wall = obj as BaseWall;
                if (wall == null) continue;
                for (int i = 0; i < 4; i += 2)
                    if (!wallSides.Contains(wall.WallSides[i])) wallSides.Add(wall.WallSides[i]);
            }
        }

        // Floors (rebuilt first when asked) cut by the walls, chimneys, supports and, when asked,
        // the construction layer of the roofs.
        private static void ClipFloors(BEnvironment env, BaseObjectCollList floors, BaseObjectCollList walls, BaseObjectCollList chims, BaseObjectCollList supports, BaseObjectCollList roofs, bool rebuild, bool withRoofs)
        {
            if (floors == null || floors.Count == 0) return;
            if (rebuild)
            {
                foreach (object obj in floors)
                {
                    BaseFloor floor = obj as BaseFloor;
                    if (floor == null) continue;
                    env.Document.ViewManRemove(floor, false);
                    floor.ConstructSolidGeometry();
                    env.Document.ViewManInsert(floor, false);
                }
            }
            SolidCollList roofSolids = new SolidCollList();
            if (withRoofs && roofs != null)
                foreach (BaseRoof roof in roofs)
                    roofSolids.Add(GetRoofSolid(env, roof, Elements.Roof.eRoofSolidTyp.AboveConstructionLayer, true, false, false));
            ClipFloors(env, walls, floors, chims, supports, roofSolids);
        }

        // The bearers among the given components are clipped again against the document's roofs.
        private static void ClipBearers(BEnvironment env, BaseObjectCollList components)
        {
            BaseObjectCollList bearers = new BaseObjectCollList();
            foreach (object obj in components)
                if (obj is BaseBearer) bearers.Add((BaseBearer)obj);
            ClipBearers(env, bearers, env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true), false);
        }
    }
}
