/*
 * Event handlers that keep a document's architectural model consistent. On load, OnDocumentLoaded
 * adds view properties to older documents, re-registers walls with their stories while wall and
 * room clipping is suspended, and recalculates ground plans and ceilings. It then drops rooms,
 * floors, claddings and ceilings that no longer fit, reattaches room texts, rebuilds the terrain
 * and subscribes OnDocumentBaseObjectChanged. Remove and insert events arrive as before/after
 * pairs sharing one args object. For a plain remove or insert, the before-handler suspends
 * clipping and stores that args object in wallAndRoomClippingDisabledBy, and only the
 * after-handler given the same object turns clipping back on. For other kinds, CollectTreeElements
 * fills the event's second and third result lists beforehand, and the after-handler uses them to
 * detach or reattach tree elements and rebuild the affected trees.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyCatalog;

using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Collections;


#pragma warning disable 162

namespace Brivelin.CyAEC
{
  /// <summary>
  /// AECManager class
  /// </summary>
  public sealed partial class AECManager
    {

    /// <summary>
    /// Kinds of objects that take part in clipping
    /// </summary>
    public enum ClipObjectType
      {
      /// <summary>
      /// Members take implicit values counting up from zero in this order, so Wall is 2 and Support
      /// is 5, and inserting a member shifts the values of those after it.
      /// </summary>
      Roof,//0
      Ceiling,
      Wall,
      Bearer,
      Chimney,
      Support
      }


    /// <summary>
    /// Document, view and element tree event handlers
    /// </summary>
    private sealed partial class DocumentEventListener
      {


        /// <summary>
        /// First integer property
        /// </summary>
        public int TheProperty1 { get; set; }

        /// <summary>
        /// Second integer property
        /// </summary>
        public int TheProperty2 { get; set; }


        /// <summary>
        /// Prepares a loaded document: view properties, walls, rooms, floors, ceilings, room texts and terrain
        /// </summary>
        private static void OnDocumentLoaded(Brivelin.CyCore.DocumentEventArgs e)
          {
          // Only documents with VersionHigh 0 and VersionLow 5 or less get this pass; version 0.5
          // does, while 0.6 and 1.0 skip it.
          if (e.Document.VersionHigh == 0)
            {
            if (e.Document.VersionLow <= 5)
              {
              foreach (Brivelin.CyCore.IView view in e.Document.Views)
                {
                if (view != null)
                  {
                  if (view.ViewMap != null)
                    {
                    Brivelin.CyCore.BView2D view2D = view.ViewMap.ViewFoil as Brivelin.CyCore.BView2D;
                    if (view2D != null)
                      {
                      ViewAECProperties viewProperties = null;
                      // The existing ViewAECProperties of the foil is looked up first, so a view
                      // that already has one keeps its settings and no duplicate is added.
                      viewProperties = ((Brivelin.CyCore.BaseObject)view2D).Properties.GetTypedObject(typeof(ViewAECProperties)) as ViewAECProperties;
                      if (viewProperties == null)
                        {
                        viewProperties = new ViewAECProperties();
                        // New properties are filled from the dialog defaults before being
                        // attached, and the foil is flagged Modified so the added data counts as a
                        // change to it.
                        viewProperties.ReadDefaults(new CyDialogDefaultsEventArgs(viewProperties, false));
                        ((Brivelin.CyCore.BaseObject)view.ViewMap.ViewFoil).Properties.Add(viewProperties);
                        ((BFoil)view.ViewMap.ViewFoil).Modified = true;
                        }
                      }
                    }
                  }
                }
              }
            }

          // Without an environment the method returns here, so none of the later steps run,
          // including the event subscription and terrain validation.
          Brivelin.CyAEC.Model.BEnvironment environment = AECManager.GetEnvironment(e.Document);
          if (environment == null)
            {
            return;
            }
          // RebuildMode is saved and restored in the finally block, so the caller's value comes
          // back even if a step below throws.
          bool previousState = environment.RebuildMode;
          try
            {

            // The wall list is gathered once and reused at the end to insert every wall into the
            // view manager.
            BaseObjectCollList walls = environment.GetObjects(Brivelin.CyAEC.Model.ObjectSearchScope.Document, (Brivelin.CyCore.BaseObject)null, typeof(Brivelin.CyAEC.Elements.BaseWall), true);

            // Clipping stays suspended while each wall is handed to its story, and is turned back
            // on right after the loop.
            AECManager.DisableWallsAndRoomClipping();

            Brivelin.CyAEC.Collections.RoomList allRooms;
            // The empty catch discards any exception from the loop, so EnableWallsAndRoomClipping
            // below still runs and loading continues with the walls handled so far.
            try
              {
              foreach (Brivelin.CyAEC.Elements.BaseWall wall in walls)
                {
                BStory parentStory = wall.ParentStory;
                if (parentStory != null)
                  {
                  parentStory.LoadedWall(wall);
                  }
                // Both ends of every loaded wall are set to intersect with neighbouring walls.
                wall.intersectAtBeginning = true;
                wall.intersectAtEnd = true;
                }
              }
            catch {}

            AECManager.EnableWallsAndRoomClipping();

            // These are separate passes, so every story's ground plan is recalculated before any
            // story's ceiling is updated.
            foreach (var building in environment.Buildings)
              {
              foreach (BStory story in building.Stories)
                {
                AECManager.MeCalculateGroundPlan(story, true, (BaseObjectCollList)null);
                }
              }

            foreach (var building in environment.Buildings)
              {
              foreach (BStory story in building.Stories)
                {
                story.UpdateCeiling();
                }
              }

            // allRooms records every room listed on any story before removals, so the floor check
            // below can tell whether a floor's room was in a story list at all.
            allRooms = new Brivelin.CyAEC.Collections.RoomList();

            foreach (var building in environment.Buildings)
              {
              foreach (BStory story in building.Stories)
                {
                Brivelin.CyAEC.Collections.RoomList roomsToRemove = new Brivelin.CyAEC.Collections.RoomList();

                foreach (BRoom room in story.Rooms)
                  {
                  allRooms.Add(room);
                  // A room is kept only when GetOneSegment(true) gives a segment whose Reference
                  // has the room's own ObjectGuid; any other room, including one with no segment,
                  // is removed after the loop so story.Rooms isn't changed while it is enumerated.
                  Elements.Wall.WallSegment segment = room.GetOneSegment(true);
                  if ((segment != null) && (segment.Reference != null))
                    {
                    if (segment.Reference.ObjectGuid == room.ObjectGuid)
                      {
                      continue;
                      }
                    }
                  roomsToRemove.Add(room);
                  }

                foreach (BRoom room in roomsToRemove)
                  {
                  story.RemoveRoom(room);
                  }
                // The list is cleared and reused for the second pass over the story's foils.
                roomsToRemove.Clear();

                // Second pass: rooms found as children of the story's foils but missing from
                // story.Rooms are removed too. Each foil is cast to BFoil and then BGroup, so a
                // foil of another type throws here.
                foreach (IBaseObject foil in story.Foils.BaseObjectList)
                  {
                  foreach (IBaseObject child in ((BGroup)(BFoil)foil).BaseObjectList)
                    {
                    Brivelin.CyAEC.Model.BRoom foilRoom = (Brivelin.CyCore.BaseObject)child as Brivelin.CyAEC.Model.BRoom;
                    if (foilRoom != null)
                      {
                      if (!story.Rooms.Contains(foilRoom))
                        {
                        roomsToRemove.Add(foilRoom);
                        }
                      }
                    }
                  }

                foreach (Brivelin.CyAEC.Model.BRoom room in roomsToRemove)
                  {
                  story.RemoveRoom(room);
                  }
                }
              }

            // Internal claddings that have no room are removed from the document.
            foreach (Brivelin.CyAEC.Elements.BaseInternalCladding cladding in environment.GetObjects(Brivelin.CyAEC.Model.ObjectSearchScope.Document, (Brivelin.CyCore.BaseObject)null, typeof(BaseInternalCladding)))
              {
              if (cladding.Room == null)
                {
                e.Document.Remove(cladding);
                }
              }

            // A floor without a room is removed; a floor whose room was not in any story's room
            // list instead has that room removed from the room's own story, if it has one.
            foreach (Brivelin.CyAEC.Elements.BaseFloor floor in environment.GetObjects(Brivelin.CyAEC.Model.ObjectSearchScope.Document, (Brivelin.CyCore.BaseObject)null, typeof(Brivelin.CyAEC.Elements.BaseFloor)))
              {
              if (floor.Room == null)
                {
                e.Document.Remove(floor);
                continue;
                }
              if (!allRooms.Contains(floor.Room))
                {
                if (floor.Room.Story != null)
                  {
                  floor.Room.Story.RemoveRoom(floor.Room);
                  }
                }
              }

            foreach (Brivelin.CyAEC.Elements.BaseCeiling ceiling in environment.GetObjects(Brivelin.CyAEC.Model.ObjectSearchScope.Document, (Brivelin.CyCore.BaseObject)null, typeof(BaseCeiling)))
              {
              // A ceiling whose contour area is near zero is removed, but its openings are still
              // processed below.
              if (Brivelin.CyMath.Util.NearZero(ceiling.Contour.Area))
                {
                e.Document.Remove(ceiling);
                }
              // Openings whose parent is a wall are collected first and removed afterwards, so
              // ceiling.Openings isn't changed while being enumerated.
              BaseObjectCollList wallOpenings = new BaseObjectCollList();
              foreach (Brivelin.CyAEC.Elements.BaseOpening opening in ceiling.Openings)
                {
                if (opening.Parent != null)
                  {
                  if (opening.Parent is BaseWall)
                    {
                    wallOpenings.Add(opening);
                    }
                  }
                }
              foreach (Brivelin.CyAEC.Elements.BaseOpening opening in wallOpenings)
                {
                ceiling.RemoveOpening(opening);
                }
              }

            // Each unparented object is cast to BRoomText and given the first room on the same
            // foil whose contour contains the text's origin. A text with no such room keeps no
            // parent, and the list is cleared in any case.
            foreach (Brivelin.CyAEC.Model.BRoomText roomText in AECManager.UnparentedObjects)
              {
              foreach (Brivelin.CyAEC.Model.BRoom room in allRooms)
                {
                if (room.Foil == ((Brivelin.CyCore.BaseObject)roomText).Foil)
                  {
                  Vector2 origin = new Vector2(((Brivelin.CyCore.BaseObject)roomText).Transformation.Matrix.Origin);
                  if (room.Contour.IsPointInside(origin, false, false))
                    {
                    roomText.Parent = room;
                    break;
                    }
                  }
                }
              }
            AECManager.UnparentedObjects.Clear();
            // ChangedStory is reset once the loading work is done.
            environment.ChangedStory = null;

            // The terrain is rebuilt only when a terrain object exists.
            if (environment.Terrain.TerrainObject != null)
              {
              environment.Terrain.TerrainObject.Rebuild(false);
              }

            foreach (Brivelin.CyAEC.Elements.BaseWall wall in walls)
              {
              environment.Document.ViewManInsert(wall, false);
              }
            // The handler is subscribed only after the loading work above, so changes made during
            // loading don't reach it through this subscription.
            e.Document.DocumentBaseObjectModified += new Brivelin.CyCore.Document.DocumentBaseObjectEventHandler(OnDocumentBaseObjectChanged);
            }
          finally
            {
            environment.RebuildMode = previousState;
            }

          // Terrain validation runs after RebuildMode has been restored.
          environment.Terrain.ValidateLoadedTerrain();
          }


        /// <summary>
        /// Sets up a newly created view
        /// </summary>
        private static void OnViewCreated(Brivelin.CyCore.ViewEventArgs e)
          {
          // Views without a view map are left untouched.
          if (e.View != null)
            {
            if (e.View.ViewMap != null)
              {
              Brivelin.CyAEC.Model.BEnvironment environment = AECManager.GetEnvironment(e.View.Document);
              // The new view starts on the current foil of the current story of the current
              // building.
              e.View.ViewMap.ActiveFoil = environment.CurrentBuilding.CurrentStory.CurrentFoil;

              if (e.View.ViewMap.ViewFoil != null)
                {
                if (e.View.ViewMap.ViewFoil is Brivelin.CyCore.BView2D)
                  {
                  // Every 2D view foil receives a fresh ViewAECProperties filled from the dialog
                  // defaults.
                  ViewAECProperties viewProperties = new ViewAECProperties();
                  viewProperties.ReadDefaults(new CyDialogDefaultsEventArgs(viewProperties, false));
                  ((Brivelin.CyCore.BaseObject)e.View.ViewMap.ViewFoil).Properties.Add(viewProperties);
                  }
                }

              // Ceilings are hidden only when the view excludes no types yet; a view that already
              // has exclusions keeps its list unchanged.
              if (e.View.ViewMap.ViewMan.ViewVisibilities.ExcludedBaseObjectTypes.Count == 0)
                {
                e.View.ViewMap.ViewMan.ViewVisibilities.ExcludedBaseObjectTypes.Add(typeof(Brivelin.CyAEC.Elements.BaseCeiling));
                }
              e.View.ViewMap.ViewMan.AdjustVisibility();
              }
            }
          }


        /// <summary>
        /// Registers stories inserted into the document
        /// </summary>
        private static void OnDocumentBaseObjectChanged(Brivelin.CyCore.Document document, BaseObjectEventArgs e)
          {
          // AEC elements are ignored here; only a story with an Insert description is registered
          // through AddStory, and every other change is ignored.
          if (e.Sender is AECElement)
            {
            return;
            }
          BStory story = e.Sender as BStory;
          if (story != null)
            {
            if (e.Description == BaseObjectEventDescription.Insert)
              {
              AECManager.AddStory(story);
              }
            return;
            }
          }


        /// <summary>
        /// Separates tree elements from the given objects and collects the elements whose trees must be rebuilt
        /// </summary>
        private static void CollectTreeElements(object sender, BaseObjectCollList objects, BaseObjectCollList removedElements, BaseObjectCollList rebuildElements)
          {
          // With a null list the output lists are left as they are; otherwise they are cleared
          // first, so they end up empty when no tree element is found.
          if (objects == null)
            {
            return;
            }
          removedElements.Clear();
          rebuildElements.Clear();

          BaseObjectCollList treeElements = new BaseObjectCollList();
          BaseObjectCollList nestedElements = new BaseObjectCollList();
          BaseObjectCollList rebuildCandidates = new BaseObjectCollList();

          foreach (IBaseObject item in objects)
            {
            // Every item is cast to BaseObject, so an item of another type throws here.
            BaseObject baseObject = (BaseObject)item;

            AECElement element = baseObject as AECElement;
            if (element != null)
              {
              // Only elements that are both tree elements and part of a tree are taken out of the
              // ordinary handling.
              if (element.IsTreeElement && element.IsPartOfTree)
                {
                  treeElements.Add(baseObject);
                }
              }
            }

          if (treeElements.Count == 0)
            {
            return;
            }

          // Tree elements are removed from the input list, so the caller's ordinary processing no
          // longer sees them and they are handled through the result lists instead.
          foreach (BaseObject treeElement in treeElements)
            {
            objects.Remove(treeElement);
            }

          // Every element is tested against every element, itself included, so n tree elements
          // cost n×n FindParent calls. other counts as nested when other.FindParent(element) gives
          // an AECElement that isn't other itself, and nested ones are dropped below.
          foreach (BaseObject treeElement in treeElements)// we must compare all trees with all other trees
            {
            AECElement element = (AECElement)treeElement;
            foreach (IBaseObject otherItem in treeElements)
              {
              AECElement other = (AECElement)otherItem;
              AECElement parent = other.FindParent(element) as AECElement;
              if (parent != null)
                {
                if (!parent.Equals(other))
                  {                  
                  if (nestedElements.IndexOf(other) < 0)
                    {
                    nestedElements.Add(other);
                    }
                  }
                }
              }
            }
          foreach (BaseObject nestedElement in nestedElements)
            {
            treeElements.Remove(nestedElement);
            }
          // For each remaining element, the rebuild element for a removal becomes a candidate if
          // it is a different AECElement. If it is the element itself, the element's parent is
          // used instead. Non-AEC results are ignored, and Contains keeps the candidates free of
          // duplicates.
          foreach (BaseObject treeElement in treeElements)
            {
            AECElement element = (AECElement)treeElement;
            object rebuildObject = element.Tree.GetRebuildElement(TreeMutationReason.Removed);
            if (rebuildObject != null)
              {
              if (rebuildObject is AECElement)
                {
                AECElement rebuildElement = rebuildObject as AECElement;

                if (!element.Equals(rebuildElement))
                  {
                  if (!rebuildCandidates.Contains(rebuildElement))
                    {
                    rebuildCandidates.Add(rebuildElement);
                    }
                  }
                else
                  {
                  if (element.Parent != null)
                    {                    
                    if (!rebuildCandidates.Contains(element.Parent))
                      {
                      rebuildCandidates.Add(element.Parent);
                      }
                    }
                  }
                }
              }
            }

          // ResultList2 receives the remaining tree elements and ResultList3 the elements whose
          // trees must be rebuilt.
          removedElements.AddRange(treeElements);//what got actually removed.
          rebuildElements.AddRange(rebuildCandidates);
          }


        /// <summary>
        /// Called before objects are removed
        /// </summary>
        private static void OnBeforeRemoveObjects(object sender, Brivelin.CyCore.RemoveObjectsEventArgs e)
          {
          // A normal removal only suspends wall and room clipping. The returned flag is kept in wallAndRoomClippingDisabledBy
          // so that the after-handler re-enables clipping only if this call actually disabled it.
          if (e.Type == RemoveObjectsEventArgs.RemoveType.Default)
            {
            if (AECManager.DisableWallsAndRoomClipping())
              AECManager.wallAndRoomClippingDisabledBy = e;
            return;
            }
          
          // Any other removal type has its tree elements split out of ResultList1 into ResultList2
          // and ResultList3 before the removal.
          CollectTreeElements(sender, e.ResultList1, e.ResultList2, e.ResultList3);
          }


        /// <summary>
        /// Called after objects were removed
        /// </summary>
        private static void OnAfterRemoveObjects(object sender, Brivelin.CyCore.RemoveObjectsEventArgs e)
          {
          // Any exception is logged with its stack trace at Information level and not rethrown.
          try
            {
            if (e.Type == RemoveObjectsEventArgs.RemoveType.Default)
              {
              // Clipping is re-enabled only by the after-event that carries the same args object
              // that disabled it.
              if (AECManager.wallAndRoomClippingDisabledBy == e)
                {
                AECManager.wallAndRoomClippingDisabledBy = null;
                AECManager.EnableWallsAndRoomClipping();
                }
              }
            else
              {
              // First the trees of all rebuild candidates are taken out of the document, before
              // the removed elements are detached.
              if (e.ResultList3 != null)
                {
                if (e.ResultList3.Count > 0)
                  {
                  foreach (IBaseObject item in e.ResultList3)
                    {
                    ((AECElement)item).RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);
                    }
                  }
                }
              
              if (e.ResultList2 != null)
                {
                if (e.ResultList2.Count > 0)
                  {
                  foreach (IBaseObject item in e.ResultList2)
                    {
                    AECElement element = (AECElement)item;
                    // A removed element is recorded in the open undo entry, but not when the
                    // removal itself comes from undo or when no entry is open.
                    if (!e.FromUndo)
                      {
                      if (element.Document.DocUndoManager.CurrentEntry != null)
                        {
                        element.Document.DocUndoManager.AddElement(element);
                        }
                      }

                    AECElement parent = element.Parent as AECElement;
                    if (parent != null)
                      {
                      // After RemoveChildElement the Parent property is assigned back, so the
                      // element still refers to its former parent after the call.
                      parent.RemoveChildElement(element, false);
                      element.Parent = parent;//do not remove this line!
                      }
                    else if (element.IsRootOfTree)
                      {
                      // A parentless root is removed from the document only if it isn't also a
                      // rebuild candidate, whose tree was already removed above.
                      if (!e.ResultList3.Contains(element))
                        {
                        element.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);
                        }
                      }
                    }
                  }
                }

              // Last, each candidate that is a tree element is rebuilt with its removal update
              // data and reinserted on the foil found by its FoilGuid.
              if (e.ResultList3 != null)
                {
                if (e.ResultList3.Count > 0)
                  {
                  foreach (IBaseObject item in e.ResultList3)
                    {
                    AECElement element = (AECElement)item;
                    IAECTreeElement treeElement = element as IAECTreeElement;
                    if (treeElement != null)
                      {
                      object updateData = element.GetUpdateData(TreeMutationReason.Removed);
                      treeElement.RebuildTree(element, updateData);
                      BFoil foil = element.Document.FindBaseObjectByGuid(element.FoilGuid) as BFoil;
                      element.InsertTreeToDocument(TreeArgs.defaultTreeArgs, foil, true);
                      }
                    }
                  }
                }
              }
            }
          catch (Exception ex)
            {
            Brivelin.PrilaZo.Logging.Log(null, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Information);
            }
          }


        /// <summary>
        /// Called before objects are inserted
        /// </summary>
        private static void OnBeforeInsertObjects(object sender, Brivelin.CyCore.InsertObjectsEventArgs e)
          {
          // A plain insert only suspends clipping, recording the args object so the matching
          // after-event re-enables it; any other insert type has its tree elements split out as
          // for removal.
          if (e.EventType == Brivelin.CyCore.InsertObjectsEventArgs.InsertType.Insert)
            {
            if (AECManager.DisableWallsAndRoomClipping())
              AECManager.wallAndRoomClippingDisabledBy = e;
            return;
            }

          CollectTreeElements(sender, e.ResultList1, e.ResultList2, e.ResultList3);
          }


        /// <summary>
        /// Called after objects were inserted
        /// </summary>
        private static void OnAfterInsertObjects(object sender, Brivelin.CyCore.InsertObjectsEventArgs e)
          {
          try
            {
            if (e.EventType == Brivelin.CyCore.InsertObjectsEventArgs.InsertType.Insert)
              {
              if (AECManager.wallAndRoomClippingDisabledBy == e)
                {
                AECManager.wallAndRoomClippingDisabledBy = null;
                // Here the inserted objects are passed along when clipping is turned back on.
                AECManager.EnableWallsAndRoomClipping(e.Objects);
                }
              }
            else
              {
              // parents stays index-aligned with ResultList2, one entry per element and null where
              // there is no AEC parent, so the loop below can pair parents[index] with
              // ResultList2[index]. Parents are read before any tree is removed.
              List<AECElement> parents = new List<AECElement>();

              if (e.ResultList2 != null)
                {
                if (e.ResultList2.Count > 0)
                  {
                  foreach (IBaseObject item in e.ResultList2)
                    {
                    AECElement parent = ((AECElement)item).Parent as AECElement;
                    if (parent != null)
                      {
                      if (parent.Foil == null)
                        {
                        // A parent without a foil is replaced by the document object with the same
                        // GUID, which is null if none is found or it isn't an AECElement.
                        parent = parent.Document.FindBaseObjectByGuid(parent.ObjectGuid) as AECElement;
                        }

                      parents.Add(parent);
                      }
                    else
                      {
                      // A trace message is written and a null entry added so the alignment with
                      // ResultList2 holds.
                      Trace.Write(A.PP.L(87870));
                      parents.Add(null);
                      }
                    }
                  }
                }

              if (e.ResultList3 != null)
                {
                if (e.ResultList3.Count > 0)
                  {
                  // As after removal, candidate trees leave the document before elements are
                  // attached.
                  foreach (IBaseObject item in e.ResultList3)
                    {
                    ((AECElement)item).RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);
                    }
                  }
                }
              

              if (e.ResultList2 != null)
                {
                if (e.ResultList2.Count > 0)
                  {
                  for(int index = 0; index < e.ResultList2.Count; index++)
                    {
                    AECElement element = e.ResultList2[index] as AECElement;
                    AECElement parent = parents[index];

                    if (parent != null)
                      {
                      // An element with a parent is added back as its child, and the parent's
                      // delegates are then set up for an insertion.
                      parent.AddChildElement(element, false);
                      parent.InitDelegates(TreeMutationReason.Inserted);//we can not do this in the add child element since we do not know the TreeMutationReason
                      }
                    else if (element != null)
                      {
                      // A parentless root that isn't a rebuild candidate is inserted on its own
                      // foil, and skipped if it has none.
                      if (element.IsRootOfTree) 
                        {
                        if (!e.ResultList3.Contains(element))
                          {
                          BFoil foil = element.Foil;
                          if (foil != null)
                            {
                            element.InsertTreeToDocument(TreeArgs.defaultTreeArgs, foil, true);
                            }
                          }
                        }
                      }
                    }
                  }
                }

              if (e.ResultList3 != null)
                {
                if (e.ResultList3.Count > 0)
                  {

                  foreach (IBaseObject item in e.ResultList3)
                    {
                    AECElement element = (AECElement)item;
                    IAECTreeElement treeElement = element as IAECTreeElement;

                    if (treeElement != null)
                      {
                      object updateData = element.GetUpdateData(TreeMutationReason.Removed);
                      // Each candidate tree element is rebuilt and reinserted on the foil found by
                      // its FoilGuid, as after removal, but RebuildTree receives null instead of
                      // update data.
                      treeElement.RebuildTree(element, null);
                      BFoil foil = element.Document.FindBaseObjectByGuid(element.FoilGuid) as BFoil;
                      element.InsertTreeToDocument(TreeArgs.defaultTreeArgs, foil, true);
                      }
                    }
                  }
                }
              }
            }
          catch (Exception ex)
            {
            Brivelin.PrilaZo.Logging.Log(null, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Information);
            }
          }


        /// <summary>
        /// Adds the opening page to a chunk edit dialog
        /// </summary>
        private static void OnChunkEditDialogCreated(object sender, System.EventArgs e)
          {
          // Only chunk edit dialogs get the opening page; any other sender is ignored.
          ChunkEditDialog dialog = sender as ChunkEditDialog;
          if (dialog != null)
            {
            dialog.AddChunkDataPage(new Brivelin.CyAEC.Elements.Openings.OpeningElementChunkPage(dialog));
            }
          }
      }
    }
}
#pragma warning restore 162
