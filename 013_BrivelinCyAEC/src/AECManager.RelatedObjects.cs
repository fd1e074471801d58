/*
 * Post-processes walls and bearers after they are added or moved on a story. A wall is
 * re-intersected with its neighbours, its rooms are rebuilt, its inner-side materials are
 * restored, and bearers, ceilings, floors and roofs are clipped against each other. On the full
 * wall path, every component touched by intersection is gathered into one list. That list then
 * goes through layout intersection, bearer clipping and RelationUpdate. Bearer helpers take an
 * object out of the view manager before changing its geometry and insert it again afterwards,
 * while the roof solids built at the end are what bearers are cut against. The static clipping and
 * clippingWallAndCreateRooms flags gate parts of this work.
 */
using System;
using System.Collections;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CySolid;

using Brivelin.CyCore.Collections;
using Brivelin.CyMath.Collections;
using Brivelin.CySolid.Collections;

using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Settings;



namespace Brivelin.CyAEC {
  public sealed partial class AECManager {

#region HandlingRelatedObjects

    /// <summary>
    /// Runs after a wall is added; null and interim walls are ignored. An isolated wall, or one
    /// whose mode only adjusts itself, just refreshes its own rooms and clipping. Any other wall is
    /// fully re-intersected within its foil's story.
    /// </summary>
    private static void AddWallPostProcessing(CyAEC.Model.BEnvironment pEnv, BaseWall pWall, bool pPerformIntersection, bool pIsolated, bool pMatchTopSegs)
    {
      if (pWall == null || pWall.IsInterim)
      {
         return;
      }

      // Isolated path: neighbours are not re-intersected. Room updates are skipped for bearers,
      // and clipping runs only when the clipping flag is set.
      if (pIsolated || pWall.IntersectionMode == IntersectionMode.AdjustItselfOnly)
      {
        if ((pWall is CyAEC.Elements.BaseBearer) == false)
        {
          UpdateRooms(pWall);
        }

        if (clipping == true)
        {
          // A one-element list, because ClipCeilingDelegate and strikeThroughObjects take
          // collections.
          BaseObjectCollList walls          = new BaseObjectCollList();
          walls.Add(pWall);

          // The bearers of the wall's story (searched recursively) and every roof in the document
          // are the partners against which this single wall's ceilings are clipped.
          BaseObjectCollList bearers        = AECManager.GetBearers(pEnv, ObjectSearchScope.GivenObject, pWall.ParentStory, true);
          BaseObjectCollList roofs          = pEnv.GetObjects(ObjectSearchScope.Document, null, typeof(CyAEC.Elements.BaseRoof), true);
          
          AECManager.ClipCeilingDelegate(pEnv, walls, bearers, roofs, true);

          // strikeThroughObjects first returns the story bearers affected by the wall, and the
          // second call clips only those bearers.
          BaseObjectCollList bearersToClip  = AECManager.strikeThroughObjects(pEnv, ObjectSearchScope.GivenObject, pWall.ParentStory, AECManager.ClipObjectType.Wall, walls);
          AECManager.strikeThroughObjects(pEnv, bearersToClip, null, null, null, null, false, true);
        }
      }
      else
      {
        // A wall without its own foil is processed on the current foil of the current story; if
        // that foil has no story, nothing more is done.
        BFoil                             foil                = pWall.Foil == null ? pEnv.CurrentBuilding.CurrentStory.CurrentFoil : pWall.Foil;
        BStory                            story               = AECManager.GetStoryFromFoil(pWall.Document, foil);

        if (story == null)
	      {
           return;
	      }

        BaseObjectCollList                relatedComponents   = new BaseObjectCollList();

        // Built from the wall's materials and texture transforms before the wall is reset, so
        // recorded material IDs can be looked up after the rooms are rebuilt.
        Transform3DList                   texTransList        = new Transform3DList(pWall.Props.TextureTransformList);
        AECMaterialList                   materialList        = new AECMaterialList(pWall.Props.Materials);
        ArrayList                         innerMatIDList      = new ArrayList();
        ArrayList                         deletedWallSides    = null;
        int                               i;

        // Only sides 0 and 2 are scanned, since i steps by 2. The MatID of every inside segment is
        // recorded in encounter order, and that order is what the restore loop below consumes.
        for (i = 0; i < 4; i += 2)
	      {
          IWallSegmentEnumerator      segEnum   = pWall.WallSides[i].Segments.GetEnumerator();
          WallSegment                 wallSeg;

	        while (segEnum.MoveNext())
	        {
            wallSeg                           = segEnum.Current;
            
            if (wallSeg.IsInside)
	          {
              innerMatIDList.Add(wallSeg.MatID);
	          }
	        }
	      }

        if (pMatchTopSegs == true)
        {
          // The list DeleteWall returns is later passed as the wall sides for room building; it
          // may be null, which is handled after intersection.
          deletedWallSides  = story.DeleteWall(pWall);
        }
        
        // With intersection, the wall is reset, removed from its neighbours and added again with
        // mode Always, so every joint is recomputed. Otherwise it is reset with the second flag
        // set and updated in place. Both paths collect the touched objects in relatedComponents.
        if (pPerformIntersection == true)
        {
          pWall.Reset(true, false);
          WallIntersector.RemoveOneWallEx(pWall, foil, story, pPerformIntersection, relatedComponents);
          WallIntersector.AddOneWall(pWall, foil, CyAEC.Elements.IntersectionMode.Always, false, true, relatedComponents, true);
        }
        else
        {
          pWall.Reset(true, true);
          WallIntersector.UpdateOneWallEx(pWall, foil, story, true, relatedComponents);
        }

        // Receives both lists; deletedWallSides is still null here when pMatchTopSegs is false.
        AECManager.AddToUpdateRooms(deletedWallSides, relatedComponents);

        if (pMatchTopSegs == true)
        {
          // Fallback when DeleteWall gave nothing: sides 0 and 2, the same sides that were scanned
          // for inner materials.
          if (deletedWallSides == null)
          {
            deletedWallSides  = new ArrayList();
            deletedWallSides.Add(pWall.WallSides[0]);
            deletedWallSides.Add(pWall.WallSides[2]);
          }

          story.BuildRoomsFromWallSides(pWall, deletedWallSides, true, false);

          // Each segment on all four sides that has a Reference takes the next recorded MatID. For
          // example, with recorded [3,1] and five materials, the first referenced segment gets
          // material 3, the second gets material 1, and later ones keep theirs. An ID not below
          // materialList.Count is skipped but still uses up its slot.
          int                       innerMatIndex       = 0;

          for (i = 0; i < 4; i++)
          {
            IWallSegmentEnumerator  segEnum   = pWall.WallSides[i].Segments.GetEnumerator();
            WallSegment             wallSeg;

            while (segEnum.MoveNext())
            {
              wallSeg                         = segEnum.Current;
              
              if (wallSeg.Reference != null)
              {
                if (innerMatIndex < innerMatIDList.Count)
                {
                  if (materialList.Count > (int)innerMatIDList[innerMatIndex])
                  {
                    wallSeg.SetInnerMat((AECMaterial)materialList[(int)innerMatIDList[innerMatIndex]]);
                    // When a saved transform exists for that ID, its values are copied into the
                    // last entry of the wall's texture transform list.
                    if ((int)innerMatIDList[innerMatIndex] < texTransList.Count)
	                  {
                      pWall.Props.TextureTransformList[pWall.Props.TextureTransformList.Count - 1].CopyValuesFrom(texTransList[(int)innerMatIDList[innerMatIndex]]);
	                  }
                  }
                  innerMatIndex++;
                }
              }
            }
          }
        }

        // Layout intersection runs over everything touched so far. The wall itself is then added
        // to the list only if absent, so it appears exactly once whether or not the intersectors
        // included it.
        WallLayoutIntersector.IntersectAll(foil, relatedComponents);

        if (relatedComponents.Contains(pWall) == false)
	      {
          relatedComponents.Add(pWall);
	      }

        // Only ordinary walls clip bearers, and they refresh the story ceiling only when
        // AutoWallClipping is on.
        if ((pWall is CyAEC.Elements.BaseBearer) == false)
	      {          
          AECManager.ClipBearers(pEnv, relatedComponents);

          if (Settings.Diverse.AutoWallClipping == true)
	        {
            story.UpdateCeiling();
	        }
	      }

        // RelationUpdate casts each entry to BaseWall, so relatedComponents must hold walls only.
        AECManager.RelationUpdate(pEnv, story, relatedComponents);

        // Work around to keep the terrain's hatch up to date
        if (pEnv.Terrain.TerrainObject != null)
        {
          // The terrain is rebuilt only when the story spans its top level, i.e. Level < TopLevel
          // <= Level + Height. For example, Level 0, Height 2.8 and TopLevel 0.5 triggers a
          // rebuild, while Level 3 does not.
          double stepLevel  = story.Level + story.Height;
          
          if (story.Level < pEnv.Terrain.TopLevel)
          {
            if (stepLevel >= pEnv.Terrain.TopLevel)
            {
              pEnv.Terrain.TerrainObject.Rebuild(false);
            }
          }
        }
       }
    }


    /// <summary>
    /// Follows the same pipeline as AddWallPostProcessing, preceded by move-specific steps. In the
    /// non-intersecting branch it calls UpdateOneWall instead of UpdateOneWallEx.
    /// </summary>
    private static void MoveWallPostProcessing(CyAEC.Model.BEnvironment pEnv, BaseWall pWall, bool pPerformIntersection, bool pIsolated, bool pMatchTopSegs)
    {
      if (pWall == null || pWall.IsInterim)
      {
        return;
      }

      // Unless intersection is disabled, the mode is re-derived from the wall type: Moveable walls
      // adjust only themselves and all others always intersect. This decides which branch below
      // runs.
      if (pWall.Props.IntersectionMode != IntersectionMode.Never)
      {
        pWall.Props.IntersectionMode = pWall.Props.WallType == WallType.Moveable ? IntersectionMode.AdjustItselfOnly : IntersectionMode.Always;
      }
      
      // A pending centre-line adjustment longer than 1e-06 moves the wall and each of its openings
      // by the same vector. It is then zeroed so it cannot be applied a second time.
      if (pWall.Props.CenterLineAdjustment.Length > 1e-06)
      {
        Vector3   translationVector = pWall.Props.CenterLineAdjustment;

        pWall.Move(translationVector, false);
        
        foreach (BaseOpening opening in pWall.Openings)
        {
          opening.Move(translationVector, false);
        }

        pWall.Props.CenterLineAdjustment.CopyValuesFrom(Vector3.zeroVector);
      }

      // When clippingWallAndCreateRooms is off, the wall is queued once in deletedObjects and no
      // intersection, room or clipping work happens here.
      if (clippingWallAndCreateRooms == false)
      {
        if (deletedObjects.Contains(pWall) == false)
        {
          deletedObjects.Add(pWall);
        }

        return;
      }

      if (pIsolated || pWall.IntersectionMode == IntersectionMode.AdjustItselfOnly)
      {
        if ((pWall is CyAEC.Elements.BaseBearer) == false)
        {
          UpdateRooms(pWall);
        }

        if (clipping == true)
        {
          BaseObjectCollList walls          = new BaseObjectCollList();
          walls.Add(pWall);

          BaseObjectCollList bearers        = AECManager.GetBearers(pEnv, ObjectSearchScope.GivenObject, pWall.ParentStory, true);
          BaseObjectCollList roofs          = pEnv.GetObjects(ObjectSearchScope.Document, null, typeof(CyAEC.Elements.BaseRoof), true);

          AECManager.ClipCeilingDelegate(pEnv, walls, bearers, roofs, true);

          BaseObjectCollList bearersToClip  = AECManager.strikeThroughObjects(pEnv, ObjectSearchScope.GivenObject, pWall.ParentStory, AECManager.ClipObjectType.Wall, walls);
          AECManager.strikeThroughObjects(pEnv, bearersToClip, null, null, null, null, false, true);
        }
      }
      else
      {
        BFoil                               foil                = pWall.Foil == null ? pEnv.CurrentBuilding.CurrentStory.CurrentFoil : pWall.Foil;
        BStory                              story               = AECManager.GetStoryFromFoil(pWall.Document, foil);

        if (story == null)
	      {
           return;
	      }

        // The capture, intersection and material-restore steps below mirror AddWallPostProcessing.
        BaseObjectCollList                  relatedComponents   = new BaseObjectCollList();

        Transform3DList                     texTransList        = new Transform3DList(pWall.Props.TextureTransformList);
        AECMaterialList                     materialList        = new AECMaterialList(pWall.Props.Materials);
        ArrayList                           innerMatIDList      = new ArrayList();

        ArrayList                           deletedWallSides    = null;

        for (int i = 0; i < 4; i += 2)
	      {
          IWallSegmentEnumerator      segEnum   = pWall.WallSides[i].Segments.GetEnumerator();
          WallSegment                 wallSeg;

	        while (segEnum.MoveNext())
	        {
            wallSeg                           = segEnum.Current;
            
            if (wallSeg.IsInside)
	          {
              innerMatIDList.Add(wallSeg.MatID);
	          }
	        }
	      }

        if (pMatchTopSegs == true)
        {
          deletedWallSides  = story.DeleteWall(pWall);
        }
        
        if (pPerformIntersection == true)
        {
          pWall.Reset(true, false);
          WallIntersector.RemoveOneWallEx(pWall, foil, story, pPerformIntersection, relatedComponents);
          WallIntersector.AddOneWall(pWall, foil, CyAEC.Elements.IntersectionMode.Always, false, true, relatedComponents, true);
        }
        else
        {
          pWall.Reset(true, true);
          // pPerformIntersection, which is false on this branch, is passed through to
          // UpdateOneWall.
          WallIntersector.UpdateOneWall(pWall, foil, story, pPerformIntersection, relatedComponents);
        }

        AECManager.AddToUpdateRooms(deletedWallSides, relatedComponents);

        if (pMatchTopSegs == true)
        {
          if (deletedWallSides == null)
          {
             deletedWallSides  = new ArrayList();
             deletedWallSides.Add(pWall.WallSides[0]);
             deletedWallSides.Add(pWall.WallSides[2]);
          }

          story.BuildRoomsFromWallSides(pWall, deletedWallSides, true, false);

          int                       innerMatIndex       = 0;
          IWallSegmentEnumerator    segEnum;
          WallSegment               wallSeg;

          // Referenced segments on all four sides consume the recorded inner MatIDs in order; an
          // out-of-range ID is skipped but still advances the index.
          for (int i = 0; i < 4; i++)
          {
            segEnum           = pWall.WallSides[i].Segments.GetEnumerator();
            
            while (segEnum.MoveNext())
            {
              wallSeg         = segEnum.Current;

              if (wallSeg.Reference != null)
              {
                if (innerMatIndex < innerMatIDList.Count)
                {
                  if (materialList.Count > (int)innerMatIDList[innerMatIndex])
                  {
                    wallSeg.SetInnerMat((AECMaterial)materialList[(int)innerMatIDList[innerMatIndex]]);
                    if ((int)innerMatIDList[innerMatIndex] < texTransList.Count)
	                  {
                      pWall.Props.TextureTransformList[pWall.Props.TextureTransformList.Count - 1].CopyValuesFrom(texTransList[(int)innerMatIDList[innerMatIndex]]);
	                  }
                  }
                  innerMatIndex++;
                }
              }
            }
          }
        }

        WallLayoutIntersector.IntersectAll(foil, relatedComponents);

        if (relatedComponents.Contains(pWall) == false)
        {
          relatedComponents.Add(pWall);
        }

        if ((pWall is CyAEC.Elements.BaseBearer) == false)
	      {
          AECManager.ClipBearers(pEnv, relatedComponents);

          if (Settings.Diverse.AutoWallClipping == true)
	        {
            story.UpdateCeiling();
	        }
	      }

        AECManager.RelationUpdate(pEnv, story, relatedComponents);

        // Work around to keep the terrain's hatch up to date
        if (pEnv.Terrain.TerrainObject != null)
        {
          double stepLevel  = story.Level + story.Height;
          
          if (story.Level < pEnv.Terrain.TopLevel)
          {
            if (stepLevel >= pEnv.Terrain.TopLevel)
            {
              pEnv.Terrain.TerrainObject.Rebuild(false);
            }
          }
        }

      }

    }


    #region StoryLevelOperations

    
    /// <summary>
    /// Refreshes clipping relations for a set of walls on one story and then recomputes derived
    /// data for each wall. With clipping on, walls to clip are collected against the story's
    /// ceilings and every document roof, and ceilings are clipped with the story bearers. With
    /// AutoWallClipping also on, the story floors are struck through by the roofs.
    /// </summary>
    private static void RelationUpdate(CyAEC.Model.BEnvironment pEnv, BStory pStory, BaseObjectCollList pWalls)
    {
      if (clipping == true)
      {
        BaseObjectCollList storeyBearers    = AECManager.GetBearers(pEnv, ObjectSearchScope.GivenObject, pStory, true);
        BaseObjectCollList roofs            = pEnv.GetObjects(ObjectSearchScope.Document, null, typeof(CyAEC.Elements.BaseRoof), true);
        AECManager.CollectWallsToClip(pEnv, ObjectSearchScope.GivenObject, pStory, AECManager.ClipObjectType.Ceiling, pEnv.GetObjects(ObjectSearchScope.GivenObject, pStory, typeof(BaseCeiling)), pWalls);
        AECManager.CollectWallsToClip(pEnv, ObjectSearchScope.GivenObject, pStory, AECManager.ClipObjectType.Roof, roofs, pWalls);

        AECManager.ClipCeilingDelegate(pEnv, pWalls, storeyBearers, roofs, true);

        if (Settings.Diverse.AutoWallClipping == true)
	      {
          BaseObjectCollList  storeyFloors    = pEnv.GetObjects(ObjectSearchScope.GivenObject, pStory, typeof(CyAEC.Elements.BaseFloor));
          AECManager.strikeThroughObjects(pEnv, storeyFloors, null, null, null, roofs, false, true);
	      }
      }

      // Runs whether or not clipping is on, and each entry is cast to BaseWall.
      IIBaseObjectEnumerator        wallEnum            = pWalls.GetEnumerator();

      while (wallEnum.MoveNext() == true)
      {
        BaseWall                    wall                = (BaseWall)wallEnum.Current;
        
        wall.SetInnerSegmentMatIDs();
        wall.SetPanelingThickness();
        wall.SetWallFaceLineProps();
      }
    }

    #endregion
         
	  
    /// <summary>
    /// A four-argument form that delegates to MoveWallPostProcessing with pMatchTopSegs set to
    /// true. It therefore also runs the move steps: re-deriving the intersection mode, applying the
    /// centre-line adjustment, and possibly deferring the wall.
    /// </summary>
    private static void AddWallPostProcessing(CyAEC.Model.BEnvironment pEnv, BaseWall pWall, bool pPerformIntersection, bool pIsolated)
    {
      AECManager.MoveWallPostProcessing(pEnv, pWall, pPerformIntersection, pIsolated, true);
    }


    /// <summary>
    /// Returns only bearers whose wall type equals pWallType; an empty list if none match.
    /// </summary>
    /// <summary>
    /// All bearers in the scope (pRecursive as for GetObjects).
    /// </summary>
    private static BaseObjectCollList GetBearers(CyAEC.Model.BEnvironment pEnv, ObjectSearchScope pSearchScope, BaseObject pParent, bool pRecursive)
    {
      return pEnv.GetObjects(pSearchScope, pParent, typeof(CyAEC.Elements.BaseBearer), pRecursive);
    }

    /// <summary>
    /// Filters the bearers under pParent by exact wall type, returning an empty list when none
    /// match. GetObjects is called here without the recursive flag.
    /// </summary>
    private static BaseObjectCollList GetBearers(CyAEC.Model.BEnvironment pEnv, ObjectSearchScope pSearchScope, BaseObject pParent, WallType pWallType)
    {
      BaseObjectCollList          bearers             = new BaseObjectCollList();
      IIBaseObjectEnumerator      bearerEnum          = pEnv.GetObjects(pSearchScope, pParent, typeof(CyAEC.Elements.BaseBearer)).GetEnumerator();

      while (bearerEnum.MoveNext() == true)
      {
        CyAEC.Elements.BaseBearer bearer                            = (CyAEC.Elements.BaseBearer)bearerEnum.Current;
        if (bearer.Props.WallType == pWallType)
	      {
          bearers.Add(bearer);
	      }
      }

      return bearers;
    }


    /// <summary>
    /// Clips each entry of pWalls, cast to BaseBearer, against solids of the given roofs taken
    /// above the construction layer. Null or empty pWalls does nothing, and null pRoofs leaves the
    /// solid list empty. Each bearer is out of the view manager while its geometry changes.
    /// </summary>
    private static void ClipBearers(CyAEC.Model.BEnvironment pEnv, BaseObjectCollList pWalls, BaseObjectCollList pRoofs, bool pBearerGeometryUpdate)
    {
      if (pWalls == null || pWalls.Count == 0)
      {
        return;
      }

      SolidCollList                   solids              = new SolidCollList();

      if (pRoofs != null)
      {
        IIBaseObjectEnumerator        objEnum             = pRoofs.GetEnumerator();

        while (objEnum.MoveNext() == true)
        {
          BaseRoof                    roof                = (BaseRoof)objEnum.Current;
          solids.Add(AECManager.GetRoofSolid(pEnv, roof, CyAEC.Elements.Roof.eRoofSolidTyp.AboveConstructionLayer, true, false, false));
        }
      }

      IIBaseObjectEnumerator          bearerEnum          = pWalls.GetEnumerator();
      
      while (bearerEnum.MoveNext() == true)
      {
        CyAEC.Elements.BaseBearer   bearer                  = (CyAEC.Elements.BaseBearer)bearerEnum.Current;
        pEnv.Document.ViewManRemove(bearer, false);
        if (pBearerGeometryUpdate == true)
        {
          // Solid geometry is rebuilt first only on request; the single-bearer overload passes
          // false.
          bearer.ConstructSolidGeometry();
        }
        bearer.ClipAgainstSolids(solids);
        pEnv.Document.ViewManInsert(bearer, false);
      }
    }


    #region SingleObjectDependecyClipping

    /// <summary>
    /// Bearers of the same story that are react on this walls must be clipped
    /// </summary>
    private static void ClipBearers(CyAEC.Model.BEnvironment pEnv, CyAEC.Elements.BaseBearer pBearer)
    {
      // AddOneWall collects the bearers this one meets into collection. An upstand beam also has
      // the story floors struck through with it. The bearer is then clipped against all roofs, and
      // every collected bearer is rebuilt, each cast to BaseBearer.
      if (pBearer == null) return;
      if (clipping == false) return;

      BStory                          story               = AECManager.GetStoryFromFoil(pBearer.Document, pBearer.Foil);
      BaseObjectCollList              collection          = new BaseObjectCollList();

      WallIntersector.AddOneWall(pBearer, pBearer.Foil, IntersectionMode.Always, true, false, collection);

      BaseObjectCollList              componentToSetSolid = new BaseObjectCollList();
      componentToSetSolid.Add(pBearer);

      if (pBearer.Props.WallType == WallType.UpstandBeam)
      {
        BaseObjectCollList            bearerToClip        = pEnv.GetObjects(ObjectSearchScope.GivenObject, story, typeof(CyAEC.Elements.BaseFloor));
        AECManager.strikeThroughObjects(pEnv, bearerToClip, componentToSetSolid, null, null, null, false, true);
      }

      BaseObjectCollList              roofs               = pEnv.GetObjects(ObjectSearchScope.Document, null, typeof(CyAEC.Elements.BaseRoof), true);
      // Passes false, so the bearer's geometry is not reconstructed before clipping.
      AECManager.ClipBearers(pEnv, componentToSetSolid, roofs, false);

      foreach (IBaseObject o in collection)
      {
        BaseBearer                    bearer              = (BaseBearer)o;
        pEnv.Document.ViewManRemove(bearer, false);
        bearer.Rebuild(false);
        pEnv.Document.ViewManInsert(bearer, false);
      }
    }
    
    
    /// <summary>
    /// Clips the story's floors against the story's other bearers, all chimneys and roofs in the
    /// document, and the story's supports. It stops on a null bearer or foil, when clipping is off,
    /// or when no story is found.
    /// </summary>
    private static void ClipBearers(CyAEC.Model.BEnvironment pEnv, BaseBearer pBearer, BFoil pFoil)
    {
      if (pBearer == null) return;
      if (clipping == false) return;
      if (pFoil == null) return;


      BStory story = AECManager.GetStoryFromFoil(pBearer.Document, pFoil);
      if (story == null) return; 

      BaseObjectCollList bearers = pEnv.GetObjects(ObjectSearchScope.GivenObject, story, typeof(CyAEC.Elements.BaseBearer));
      // The bearer itself is excluded from its own clipping partners.
      bearers.Remove(pBearer);

      BaseObjectCollList chimneys     = pEnv.GetObjects(ObjectSearchScope.Document, null, typeof(CyAEC.Elements.BaseChimney));
      BaseObjectCollList roofsInDoc   = pEnv.GetObjects(ObjectSearchScope.Document, null, typeof(CyAEC.Elements.BaseRoof), true);
      BaseObjectCollList supportsList = pEnv.GetObjects(ObjectSearchScope.GivenObject, story, typeof(CyAEC.Elements.BaseSupport));
      BaseObjectCollList floorsList   = pEnv.GetObjects(ObjectSearchScope.GivenObject, story, typeof(CyAEC.Elements.BaseFloor));

      // do the process
      AECManager.strikeThroughObjects(pEnv, floorsList, bearers, chimneys, supportsList, roofsInDoc, true, true);
    }


    /// <summary>
    /// Resets and rebuilds the bearer, clips its story neighbours through the foil overload, and
    /// then clips the bearer itself, all while it is out of the view manager.
    /// </summary>
    private static void MoveBearer(CyAEC.Model.BEnvironment pEnv, CyAEC.Elements.BaseBearer pBearer)
    {
      if (pBearer == null) return;
      if (clipping == false) return;

      pEnv.Document.ViewManRemove(pBearer, false);

      pBearer.Reset(true, true);
      pBearer.Rebuild(false);

      AECManager.ClipBearers(pEnv, pBearer, pBearer.Foil);     
      AECManager.ClipBearers(pEnv, pBearer);

      pEnv.Document.ViewManInsert(pBearer, false);
    }
    #endregion

    #region ClippingUtilityFunctions

    /// <summary>
    /// Computes the elevation offset passed to the roof solid. AboveInternalCladding adds the
    /// default crease rafter height when pRefreshRoofSections is true.
    /// BelowTopSideOfIntenalCladdingLayer sets the offset to the story's CladdingThicknessPreset
    /// (finding the story from the foil when ParentStory is null) and may add the rafter height, so
    /// a preset of 0.03 plus a rafter of 0.2 gives 0.23. Both cases require
    /// pAppendConstructionSurface, and otherwise the offset stays 0.
    /// </summary>
    private static Solid GetRoofSolid(CyAEC.Model.BEnvironment pEnv, BaseRoof pRoof, CyAEC.Elements.Roof.eRoofSolidTyp pRoofSolidTyp, bool pBuildElevatedSolid, bool pAppendConstructionSurface, bool pRefreshRoofSections)
    {
      double                      constructLayerElevation             = 0.0;

      if (pAppendConstructionSurface == true)
	    {
        if (pRoofSolidTyp == CyAEC.Elements.Roof.eRoofSolidTyp.AboveInternalCladding)
	      {
          if (pRefreshRoofSections == true)
	        {
            constructLayerElevation += pRoof.RoofProps.DefaultCrease.Rafter.Height;
	        }
	      }

        if (pRoofSolidTyp == CyAEC.Elements.Roof.eRoofSolidTyp.BelowTopSideOfIntenalCladdingLayer)
	      {
          BStory  story                           = pRoof.ParentStory;
          if (story == null)
	        {
            story   = AECManager.GetStoryFromFoil(pEnv.Document, pRoof.Foil);
	        }
          if (story != null)
	        {
            constructLayerElevation               = story.Props.CladdingThicknessPreset;
	        }
          if (pRefreshRoofSections == true)
	        {
            constructLayerElevation               += pRoof.RoofProps.DefaultCrease.Rafter.Height;
	        }
	      }
	    }

      // A roof with no sections has its surfaces rebuilt before its solid is requested.
      if (pRoof.Roof.Sections.Count < 1)
	    {
        bool refresh  = pRoof.RebuildSurfaces();
	    }

      return pRoof.GetRoofSolid(pRoofSolidTyp, constructLayerElevation, pBuildElevatedSolid);
    }

    /// <summary>
    /// Collects roof solids within the scope, searched recursively, keeping only those that are
    /// non-null, non-empty and pass IntegrityTest.
    /// </summary>
    private static SolidCollList GetRoofSolid(CyAEC.Model.BEnvironment pEnv, ObjectSearchScope pSearchScope, CyAEC.Elements.Roof.eRoofSolidTyp pRoofSolidTyp, bool pBuildElevatedSolid, bool pRefreshRoofSections, bool pAppendConstructionSurface)
    {
      BaseObjectCollList                roofs               = pEnv.GetObjects(pSearchScope, null, typeof(CyAEC.Elements.BaseRoof), true);
      SolidCollList                     solids              = new SolidCollList();

      IIBaseObjectEnumerator            roofEnum            = roofs.GetEnumerator();

      while (roofEnum.MoveNext() == true)
      {
        BaseRoof                        roofItem            = (BaseRoof)roofEnum.Current;

        Solid solidInfo =  AECManager.GetRoofSolid(pEnv, roofItem, pRoofSolidTyp, pBuildElevatedSolid, pRefreshRoofSections, pAppendConstructionSurface);
        if (solidInfo != null)
	      {
          if (solidInfo.IsEmpty == false)
	        {
            if (solidInfo.IntegrityTest == true)
	          {
              solids.Add(solidInfo);
	          }
	        }
	      }
      }

      return solids;
    }
    #endregion
  }
#endregion
}
