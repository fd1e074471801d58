using Brivelin.CyAEC.Elements;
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
    }
}
