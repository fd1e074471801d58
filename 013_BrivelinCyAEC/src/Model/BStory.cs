/*
 * Models one story of a building: its foils, its numbered rooms and the StoryProperties giving
 * level and height, from which it derives rooms, an automatic ceiling and volume, area and length
 * results. Wall edits trace closed contours along the Next links of wall segments, move the rooms
 * those segments referenced into deletedRooms and deletedRoomTexts, create rooms into newRooms,
 * and BuildContoursFromWallSegments then hands floors, texts and properties to the new rooms by
 * position. Property edits compute offsets in OnApplyingData and apply them in OnAppliedData or
 * UpdateModified. After deserialization foils and rooms exist only as GUIDs until
 * OnReconstructReferences resolves them.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.Serialization;

using Infragistics.Win;
using Infragistics.Win.UltraWinTree;

using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.CyCore;
using Brivelin.CySolid;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.Ceiling;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Materials;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CySolid.Collections;
using Brivelin.CyCore.Quantities;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC.Model
{
	/// <summary>
	/// Serialization stores foils, rooms and the current foil and room as GUID lists through
	/// GetObjectData; the protected SerializationInfo constructor reads them back, and the live
	/// foils and rooms collections stay null until OnReconstructReferences runs.
	/// </summary>
	[Serializable]
	public class BStory : AECModelNode, IVolumeProvider,
		IAreaProvider, ILengthProvider
	{
		/// <summary>
		/// Foils of the story; CreateDefaultFoil, AddFoil and OnReconstructReferences add to its
		/// BaseObjectList, and RemoveAllFoils takes the foils out of the document while leaving
		/// them in this group so InsertAllFoils can put them back.
		/// </summary>
		private BGroup foils;
		/// <summary>
		/// GUIDs of the foils as read from the stream; GetObjectData rebuilds it from the current
		/// foils plus foilGuidsNotFound before writing.
		/// </summary>
		private GuidCollList foilGuids;
		/// <summary>
		/// Foil GUIDs that Document.FindBaseObjectByGuid could not resolve in
		/// OnReconstructReferences; GetObjectData appends them to the written list so those
		/// references are kept across a save.
		/// </summary>
		private GuidCollList foilGuidsNotFound;
		/// <summary>
		/// Foil that new rooms, floors and ceilings are inserted into (CreateOneRoom,
		/// InsertCeiling); MeCalculateGroundPlan reads its walls from it.
		/// </summary>
		private BFoil currentFoil;
		/// <summary>
		/// GUID of the current foil from the stream; Guid.Empty makes the first resolved foil
		/// current.
		/// </summary>
		private Guid currentFoilGuid;
		/// <summary>
		/// Rooms of the story; null after deserialization until OnReconstructReferences creates and
		/// fills it.
		/// </summary>
		private RoomList rooms = null;
		private GuidCollList roomGuids = null;
		/// <summary>
		/// Current room; restored by GUID in OnReconstructReferences, while the copy constructor
		/// sets it to the first room.
		/// </summary>
		private BRoom currentRoom;
		private Guid currentRoomGuid;
		/// <summary>
		/// Rooms removed during the current wall edit, filled together with deletedRoomTexts by the
		/// DeleteOverlappedRooms overloads and BuildRoomsFromWallSides;
		/// BuildContoursFromWallSegments reads them by index and removes entries as it hands their
		/// data to newRooms.
		/// </summary>
		private RoomList deletedRooms = new RoomList();
		/// <summary>
		/// Texts of removed rooms; CreateOneRoom takes entry 0 and reparents it to the next new
		/// room, so texts go to new rooms in the order their rooms were removed. An entry is null
		/// when the removed room had no child text, and then a new text is made instead.
		/// </summary>
		private ArrayList deletedRoomTexts = new ArrayList();
		/// <summary>
		/// Rooms added through AddRoom during one edit; AddNewWall and BuildRoomsFromWallSides
		/// clear it at their start and end, and BuildContoursFromWallSegments pairs it index by
		/// index with deletedRooms.
		/// </summary>
		private RoomList newRooms = new RoomList();
		/// <summary>
		/// Room numbers in use; NextRoomNumber reserves the smallest free positive number, AddRoom
		/// registers a room's number and RemoveRoom releases it.
		/// </summary>
		private ArrayList roomNumbers;
		private Poly2 outerContour = null;
		/// <summary>
		/// Ceiling outline computed by UpdateCeilingContour; UpdateAutomaticCeiling and
		/// InsertCeiling read it, and null or two points or fewer means no automatic ceiling.
		/// </summary>
		private Poly2 ceilingContour = null;
		/// <summary>
		/// Target minus current level from ApplyProperties; OnApplyingData resets it, and
		/// OnAppliedData and UpdateModified move the foil contents by it when it is not near zero.
		/// </summary>
		private double offsetLevel = 0;
		/// <summary>
		/// Target minus current height from ApplyProperties, applied through AdjustHeight in the
		/// same places as offsetLevel.
		/// </summary>
		private double offsetHeight = 0;
		/// <summary>
		/// Set when this story receives a CreatedNew modification event; FinalizeInsert then
		/// reinserts the foils and clears it.
		/// </summary>
		private bool reInsertFoils = false;
		private int reInsertIndex = -1;

		#region CTOR

		/// <summary>
		/// Creates a new instance of Model BStory
		/// </summary>
		/// <param name="doc">The document</param>
		/// <param name="parentNode">Parent node</param>
		/// <param name="properties">floor and wall properties</param>
		/// <param name="level">story level</param>
		/// <param name="createDefaultFoil">create a default foil for the story</param>
		public BStory(Document doc, IAECModelNode parentNode, 
			StoryProperties properties, double level, bool createDefaultFoil) : base(doc, parentNode)
		{
			// A fresh StoryProperties is filled from the argument when one is given, a null
			// argument keeps the defaults, and in both cases the level parameter sets Level.
			StoryProperties props = new StoryProperties();

			if (properties != null)
			{
				props.CopyValuesFrom (properties);
			}

			props.Level = level;

			// Registers the properties so the Props getter can find them by type; this has to
			// happen before CreateDefaultFoil, which places the foil's plane at Level read through
			// Props.
			int index = objectProps.Add (props);

			rooms = new RoomList();

			// The group must exist before CreateDefaultFoil, because that call ends in AddFoil,
			// which adds to this group and makes the new foil current.
			foils = new BGroup(doc);
			if (createDefaultFoil)
			{
				CreateDefaultFoil();
			}

			currentRoom = null;
			roomNumbers = new ArrayList();

			// All three constructors subscribe this handler, so undo reinsertions of the story or
			// its foils rebuild the terrain.
			Document.InsertedObjects +=new Document.InsertObjectsEventHandler(OnInsertedObjects);
		}

		public BStory(BStory source) : base (source)
		{
			// Copy used by CloneUndo and Clone; rooms and foils come from Clone calls on the
			// source's lists, and the current room and foil are set to the first entries rather
			// than the source's selections, staying null when a list is empty.
			rooms = source.Rooms.Clone() as RoomList;
			if (rooms.Count > 0)
			{
				currentRoom = rooms[0];
			}

			foils = source.Foils.Clone() as BGroup;
			if (foils.BaseObjectList.Count > 0)
			{
				currentFoil = foils.BaseObjectList[0] as BFoil;
			}

			// A new ArrayList holds the numbers so reserving or releasing numbers in the copy does
			// not change the source's list.
			roomNumbers = new ArrayList(source.roomNumbers);

			Document.InsertedObjects += new Document.InsertObjectsEventHandler(OnInsertedObjects);
		}

		protected BStory(SerializationInfo info, StreamingContext context) : base (info, context)
		{
			// Only GUIDs are read here; foils and rooms stay null and the current foil and room
			// unresolved until OnReconstructReferences.
			foils = null;
			foilGuids = (GuidCollList) info.GetValue ("FoilGuids", typeof(GuidCollList));
			currentFoil = null;
			currentFoilGuid = (Guid) info.GetValue ("CurrentFoilID", typeof(Guid));
			rooms = null;
			roomGuids = (GuidCollList) info.GetValue ("RoomGuids", typeof(GuidCollList));
			currentRoom = null;
			currentRoomGuid = (Guid) info.GetValue ("CurrentRoomID", typeof(Guid));
			roomNumbers = (ArrayList) info.GetValue ("RoomNumbers", typeof(ArrayList));
			// A stored null room-number list is replaced by an empty one so NextRoomNumber and
			// RemoveRoom can use it.
			if (roomNumbers == null)
			{
				roomNumbers = new ArrayList();
			}

			Document.InsertedObjects += new Document.InsertObjectsEventHandler(OnInsertedObjects);
		}

		#endregion CTOR

		#region IModel Members

		/// <summary>
		/// Reacts to modification events of the story. RenderingProperties is forwarded to the
		/// automatic ceiling; Properties re-applies the level and height of the BStory passed as
		/// Data, moves the foil contents by the resulting offsets, resets the ceiling from the
		/// snapshot values, rebuilds ceiling and clipping and puts this instance into the
		/// building's story list.
		/// </summary>
		public override void UpdateModified (BaseObjectEventArgs eventArgs)
		{
			if (eventArgs.Description == BaseObjectEventDescription.RenderingProperties)
			{
				BaseCeiling ceiling = GetCeiling();
				if (ceiling != null)
				{
					ceiling.UpdateModified(new BaseObjectEventArgs(this, BaseObjectEventDescription.RenderingProperties, null));
				}
			}

			if (eventArgs.Description == BaseObjectEventDescription.Properties)
			{
				// DisableAllViewMans reports whether this call switched the views off; only then
				// does the finally block switch them on again, so a call made while the views are
				// already off leaves them off.
				bool enable = Document.DisableAllViewMans(ViewManEnableToggleFlags.NoUpdateView);

				try
				{
					// Data is expected to be a BStory; ApplyProperties compares its Props with
					// this story's Props, stores target minus current in offsetLevel and
					// offsetHeight, and lets the building relocate adjacent stories with
					// fromModified set.
					BStory oldProps = eventArgs.Data as BStory;
					if (oldProps != null)
					{
						bool updateProps = ApplyProperties(oldProps.Props, true);
					}

					// Offsets near zero skip the move, since AdjustLevel and AdjustHeight take
					// every affected object out of the views and put it back.
					if (!Util.NearZero(this.offsetLevel))
					{
						AdjustLevel(this.offsetLevel);
					}

					if (!Util.NearZero(this.offsetHeight))
					{
						AdjustHeight(this.offsetHeight);
					}

					BaseCeiling ceiling = GetCeiling();
					if (ceiling != null && oldProps != null)
					{
						ceiling.Thickness = oldProps.Props.CeilingHeightPreset;
						// The ceiling level is relative to the story: with a snapshot height of
						// 2.8 and ceiling preset 0.2 the thickness becomes 0.2 and the ceiling
						// level 2.6; UpdateAutomaticCeiling then places the ceiling at Level plus
						// this value.
						ceiling.CeilingProps.Level = oldProps.Height - oldProps.Props.CeilingHeightPreset;
					}
					this.UpdateCeiling();
					AECManager.UpdateClipping(Document);

					// Replaces the building's entry carrying this story's GUID with this instance,
					// so the building's list holds the object that just applied the properties;
					// the loop stops at the first match.
					for (int i = 0; i < Building.Stories.Count; i++)
					{
						if (Building.Stories[i].ObjectGuid.Equals (this.ObjectGuid))
						{
							Building.Stories[i] = this;
							break;
						}
					}
				}
				finally
				{
				  if (enable)
				  {
					Document.EnableAllViewMans(true);
				  }
				}
			}
		}

		public override bool IsMutableBy (Modifications modification)
		{
			return false;
		}

		/// <summary>
		/// Only three name cases have story-specific resources; PluralLower reads the short plural
		/// key, and every other case falls back to the base implementation.
		/// </summary>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch(nameCase)
			{
				case TypeNameCase.LongCapital:
					return ResourceHelper.GetString("CyAEC.Model.BStory.PropertyType.LongCapital");
				case TypeNameCase.PluralLower:
					return ResourceHelper.GetString("CyAEC.Model.BStory.PropertyType.ShortPlural");
				case TypeNameCase.PluralCapital:
					return ResourceHelper.GetString("CyAEC.Model.BStory.PropertyType.LongPlural");
				default:
					return base.GetTypeName(nameCase);
			}
		}

		/// <summary>
		/// Applies data made by user to properties
		/// </summary>
		/// <param name="eventArgs">data fields</param>
		protected override void OnApplyingData (ApplyingDataCancelEventArgs eventArgs)
		{
			// Offsets are reset first so that, when ApplyProperties does not run below,
			// OnAppliedData does not reapply offsets left from an earlier edit.
			offsetLevel = 0;
			offsetHeight = 0;

			base.OnApplyingData (eventArgs);

			// With no DataObjects the target StoryProperties come in Data; otherwise the first
			// DataObject is used, and any other type leaves the offsets at zero.
			if (eventArgs.DataObjects == null || eventArgs.DataObjects.Count == 0) 
			{
				if (eventArgs.Data != null && eventArgs.Data is StoryProperties)
				{
					StoryProperties oldProps = (StoryProperties) eventArgs.Data;
					if (oldProps != null)
					{
						// A false result from the building's relocation of adjacent stories
						// cancels the whole apply.
						if (ApplyProperties (oldProps, false) == false)
						{
							eventArgs.Cancel = true;
						}
					}
				}
			} 
			else 
			{
				if (eventArgs.DataObjects != null) 
				{
					if (eventArgs.DataObjects.Count > 0) 
					{
						StoryProperties props;

						props = eventArgs.DataObjects[0] as StoryProperties;
						if (props != null) 
						{
							if (ApplyProperties (props, false) == false)
							{
								eventArgs.Cancel = true;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// adjusts the children to the applied level, height and ceiling values
		/// </summary>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			// Second half of a property edit: applies the offsets that OnApplyingData computed,
			// sets the automatic ceiling's thickness and level from the applied properties and
			// rebuilds the ceiling, with views and wall clipping switched off meanwhile.
			bool enable = Document.DisableAllViewMans(ViewManEnableToggleFlags.NoUpdateView);

			// Clipping is disabled during the moves and re-enabled and updated once in the finally
			// block, so walls are clipped against the final geometry only.
			AECManager.DisableClipping();

			try
			{
				if (!Util.NearZero(this.offsetLevel))
				{
					AdjustLevel(this.offsetLevel);
				}

				if (!Util.NearZero(this.offsetHeight))
				{
					AdjustHeight(this.offsetHeight);
				}

				StoryProperties props = null;
				if (eventArgs.Data != null && eventArgs.Data is StoryProperties)
				{
					props = (StoryProperties) eventArgs.Data;
				}

				// A StoryProperties in DataObjects[0] takes precedence over Data; if
				// DataObjects[0] is of another type, props becomes null and the ceiling thickness
				// and level stay as they were.
				if (eventArgs.DataObjects != null)
				{
					if (eventArgs.DataObjects.Count > 0)
					{
						props = eventArgs.DataObjects[0] as StoryProperties;
					}
				}

				if (props != null)
				{
					BaseCeiling ceiling = GetCeiling();
					if (ceiling != null)
					{
						ceiling.Thickness = props.CeilingHeightPreset;
						// Example: with a height of 3.0 and a preset of 0.25 the ceiling gets
						// thickness 0.25 and relative level 2.75.
						ceiling.CeilingProps.Level = Height - ceiling.Thickness;
					}
				}

				this.UpdateCeiling();
			}
			finally
			{
				// Enable the Cliping and Update
				if (!AECManager.ClippingEnabled())
				{
					// Clipping is enabled only if it is still off, but the document's clipping is
					// updated in every case, including after an exception.
					AECManager.EnableClipping();
				}
				AECManager.UpdateClipping(Document);

				if (enable)
				{
					Document.EnableAllViewMans(true);
				}
			}
		}

		public override void FinalizeUpdate (bool initializeResult)
		{
			base.FinalizeUpdate (initializeResult);
		}
		
		/// <summary>
		/// move all foils
		/// </summary>
		/// <param name="translation">translation</param>
		/// <param name="createUndoEntry"></param>
		public override void Move (Vector3 translation, bool createUndoEntry)
		{
			// Only translation.z changes the level and the working planes; the x and y parts reach
			// only objects that are not AEC elements.
			Props.Level += translation.z; // adapt the property value

			foreach (BFoil foil in this.Foils.BaseObjectList)
			{
				if (foil != null)
				{
					// The working plane of each foil is raised by the same amount as the story
					// level.
					foil.WorkingPlane.PlanePoint.z += translation.z;

					// un/rebuild the solid geometry in own context:
					foreach (BaseObject objInFoil in new BaseObjectCollList(foil.BaseObjectList))
					{
						// Each object leaves the views before it changes and is put back after the
						// try block, even when the change threw, so the views do not keep a
						// removed object missing.
						Document.ViewManRemove (objInFoil, false);
						try
						{
							if (objInFoil is AECElement)
							{
								AECElement aecElement = objInFoil as AECElement;
								// Elements with a parent are skipped; parentless AEC elements move
								// themselves through OnStoryLevelChanged with the z offset, while
								// other objects get the full vector through Move.
								if (aecElement.Parent == null)
								{
									aecElement.OnStoryLevelChanged (this, translation.z);
								}
							}
							else
							{
								objInFoil.Move (translation, false);
							}
						} 
						catch (Exception exception) 
						{
							// A failure is logged and the loop continues with the next object, so
							// one failing element does not stop the rest of the story from moving.
							Logging.Log (this, "Story2CanvasAtLevel: ", exception, LoggingType.Error);
						}
						Document.ViewManInsert (objInFoil, false);
					}
				}
			}
		}

		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{

		}

		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
					
		}

		public override void Mirror(Plane plane, bool createUndoEntry)
		{
					
		}

		public override void Transform (Matrix4 matrix, bool createUndoEntry)
		{

			
		}

		#endregion		
		
		#region events

		/// <summary>
		/// rebuild the terrain when the story or one of its foils is inserted from undo
		/// </summary>
		/// <param name="inserted"></param>
		/// <param name="eventArgs"></param>
		private void OnInsertedObjects (object inserted, InsertObjectsEventArgs eventArgs)
		{
			// Handles the document's InsertedObjects event in every story; only inserts coming
			// from undo are considered.
			if (!eventArgs.FromUndo) 
			{
				return;
			}

			bool foundStory = false;
			bool foundFoil = false;
			bool foundAssociated = false;

			// Main Insert Loop / list has everything inserted
			foreach (BaseObject obj in eventArgs.Objects) 
			{
				// Get Subclasses
				BFoilAEC foil = obj as BFoilAEC;
				BStory story = obj as BStory;

				// An object counts when it is this story or a BFoilAEC whose Story is this story;
				// at the first such object the terrain is rebuilt and the loop ends, so an undo
				// restoring several associated objects rebuilds the terrain a single time.
				if (foil != null || story != null) 
				{
					if ((story != null) && (story == this)) 
					{
						foundStory = true;
					}

					if (foil != null) 
					{
						if (foil.Story == this) 
						{
							foundFoil = true;
						}
					}

					if (foundStory || foundFoil) 
					{
						foundAssociated = true;
					}

					if (foundAssociated) 
					{
						// Terrain 
						BEnvironment env = AECManager.GetEnvironment(Document);
						// Without an environment or terrain object nothing is rebuilt, but the
						// loop still ends.
						if (env != null) 
						{
							if (env.Terrain.TerrainObject != null) 
							{
								// Rebuild
								env.Terrain.TerrainObject.Rebuild(false);
							}
						}
						break;
					}
				}
			}
		}

		/// <summary>
		/// remove or reinsert the foils of the story
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="eventArgs"></param>
		protected override void OnDocumentBaseObjectModified (Document sender, BaseObjectEventArgs eventArgs)
		{
			base.OnDocumentBaseObjectModified (sender, eventArgs);

			if (eventArgs == null) 
			{
				return;
			}

			// Only events sent by this story are handled; events about other objects return after
			// the base handler.
			if (eventArgs.Sender != this) 
			{
				return;
			}

			// SwitchedView, After_Remove_Level and Properties take the foils out of the document
			// with no undo entry while keeping them in the foils group; CreatedNew only marks them
			// for FinalizeInsert to reinsert.
			switch (eventArgs.Description) 
			{
				case BaseObjectEventDescription.SwitchedView:
				case BaseObjectEventDescription.After_Remove_Level:
				case BaseObjectEventDescription.Properties:
					RemoveAllFoils (Document.UndoMode.None);
					break;

				case BaseObjectEventDescription.CreatedNew:
					reInsertFoils = true;
					break;
			}
		}

		/// <summary>
		/// find the parent building of the story after the references are reconstructed
		/// </summary>
		private void OnReconstructedReferences (object sender, EventArgs eventArgs)
		{
			// Runs once the foil's references are rebuilt, when the story had no parent: it looks
			// for the building whose Stories already contains the story, and otherwise attaches it
			// to the first building of the environment and adds it to that building's stories.
			if (parent == null)
			{
				BEnvironment env = AECManager.GetEnvironment (objectDocument);

				foreach (BBuilding building in env.Buildings)
				{
					if (building.Stories.Contains (this))
					{
						parent = building;
						break;
					}
				}

				// With no buildings at all the parent stays null.
				if (parent == null)
				{
					if (env.Buildings.Count > 0)
					{
						parent = env.Buildings[0];
						int storyIndex = env.Buildings[0].Stories.Add (this);
					}
				}

				// The handler unsubscribes itself so it runs once for the reconstruction it was
				// registered for.
				objectFoil.ReconstructedReferences -= new EventHandler (OnReconstructedReferences);
			}
		}

		/// <summary>
		/// create a default foil if the story has no foil after the references are reconstructed
		/// </summary>
		private void OnAssReconstructedReferences (object sender, EventArgs eventArgs)
		{
			// Registered by OnReconstructReferences when no foil was resolved; at the next
			// document ReconstructedReferences a default foil is created and becomes current, and
			// the handler unsubscribes. If foils is null or already filled it stays subscribed and
			// does nothing.
			if (foils != null)
			{
				if (foils.BaseObjectList.Count == 0)
				{
					CreateDefaultFoil();
					currentFoil = (BFoil)foils.BaseObjectList[0];
					objectDocument.ReconstructedReferences -= new EventHandler (OnAssReconstructedReferences);
				}
			}
		}

		#endregion events
				
		#region BaseObject methods

		/// <summary>
		/// Undo copy built by the copy constructor; unlike Clone, no new GUID is assigned
		/// afterwards.
		/// </summary>
		public override object CloneUndo()
		{
			return new BStory(this);
		}

		public override void OnReconstructReferences ()
		{
			// Resolves the GUIDs read by the deserialization constructor into foils, rooms,
			// current foil and current room; entries already present are not added twice, so a
			// repeated call leaves the lists as they are.
			base.OnReconstructReferences ();

			// without parent the building of the story has to be found later
			if (parent == null) 
			{
				objectFoil.ReconstructedReferences += new EventHandler (OnReconstructedReferences);
			}

			// Foils are null after deserialization; the group is created here before it is filled.
			if (foils == null)
			{
				foils = new BGroup (Document);
			}

			// The not-found list is cleared so GUIDs that resolve on this pass drop out of it and
			// a repeated pass adds no duplicates.
			if (foilGuidsNotFound != null)
			{
				foilGuidsNotFound.Clear();
			}

			// Process all guid Foils
			foreach (Guid guid in foilGuids) 
			{
				// Find the BaseObject
				BaseObject bObject = Document.FindBaseObjectByGuid (guid) as BaseObject;
				// A GUID that resolves to an object other than a BFoil is neither added nor
				// recorded as not found.
				if (bObject != null)
				{
					if (bObject is BFoil)
					{
						if (!foils.BaseObjectList.Contains(bObject))
						{
							int returnedIndex = foils.BaseObjectList.Add (bObject);
						}
					}
				} 
				else
				{
					// Add to not found Associations
					if (foilGuidsNotFound == null)
					{
						foilGuidsNotFound = new GuidCollList();
					}
            
					int returnedIndex = foilGuidsNotFound.Add (guid);
				}
			}

			// if no foil, so at least the context ReconstructedReferences must be received!
			if (foils.BaseObjectList.Count == 0)
			{
				// With no resolved foil no current foil can be chosen yet, so the document-level
				// ReconstructedReferences event is used to create a default foil afterwards.
				objectDocument.ReconstructedReferences += new EventHandler (OnAssReconstructedReferences);
			} 
			else 
			{
				// Associate CurrentFoil saved by GUID
				if (currentFoilGuid == Guid.Empty)
				{
					// An empty saved GUID selects the first foil; a saved GUID matching none of
					// the foils leaves currentFoil unchanged, which after deserialization is null.
					currentFoil = (BFoil)foils.BaseObjectList[0];
				}
				else
				{
					foreach (BaseObject obj in foils.BaseObjectList) 
					{
						if (obj is BFoil) 
						{
							if (obj.ObjectGuid == currentFoilGuid) 
							{
								currentFoil = obj as BFoil;
								break;
							}
						}
					}
				}
			}

			// Rooms are null after deserialization and are created here.
			if (rooms == null)
			{
				rooms = new RoomList();
			}

			// Associate all rooms
			foreach (Guid guid in roomGuids) 
			{
				// Find the BaseObject
				BaseObject bObject = Document.FindBaseObjectByGuid (guid) as BaseObject;
				// GUIDs that do not resolve to a BRoom are dropped, unlike foil GUIDs, so the next
				// GetObjectData writes only the rooms found here.
				if (bObject is BRoom) 
				{
					if (!rooms.Contains(bObject as BRoom))
					{
						rooms.Add (bObject as BRoom);
					}
				}
			}

			// Associate the current room
			foreach (BRoom room in rooms)
			{
				// If no room carries the saved GUID, currentRoom keeps its previous value, which
				// after deserialization is null.
				if (room.ObjectGuid == currentRoomGuid) 
				{
					currentRoom = room;
					break;
				}
			}
		}

		public override object Clone ()
		{
			BStory clone = new BStory (this);
			// Unlike CloneUndo, the copy receives a new GUID.
			clone.objectGuid = System.Guid.NewGuid();
			return clone;
		}

		#endregion BaseObject methods	

		#region Commands Section

		public override string DialogTitle
		{
			get	{ return this.Props.ObjectName; }
		}

		/// <summary>
		/// Returns null for null args; otherwise the pages come from AddDialogPages and the data
		/// and defaults events of the page dialog are handled together.
		/// </summary>
		public override IList PreparePageDialog (CyDialogPageArgs args)
		{
			if (args == null)
				return null;

			IList templatePageDialogArray = AddDialogPages(args);

			args.PageDialog.DataEventHandling = PageEventHandlingType.Together;
			args.PageDialog.DefaultsEventHandling = PageEventHandlingType.Together;

			return templatePageDialogArray;
		}

		#endregion Commands Section	
		
		#region Public

		/// <summary>
		/// CC or CU
		/// </summary>
		public override void FinalizeInsert ()
		{
			// Called when the story is inserted: after the base insert, foils removed by a
			// CreatedNew notification are put back, the flag is cleared, the automatic ceiling is
			// rebuilt and the story is registered with AECManager.
			base.FinalizeInsert ();

			if (reInsertFoils == true)
			{
				InsertAllFoils();
			}
			reInsertFoils = false;

			UpdateCeiling();

			AECManager.AddStory (this);
		}

		#endregion Public
		
		#region Properties
		
		public override double Level
		{
			get
			{
				return this.Props.Level;
			}
		}

		/// <summary>
		/// The Insert Index for Undo!!
		/// </summary>
		public int ReInsertIndex
		{
			get
			{
				return reInsertIndex;
			}
			set
			{
				reInsertIndex = value;
			}
		}

		/// <summary>
		/// Foil List for Story Object
		/// </summary>
		public BGroup Foils
		{
			get
			{
				return foils;
			}
		}

		/// <summary>
		/// this is the ObjProps
		/// </summary>
		public StoryProperties Props
		{
			get
			{
				// Looked up by type on every access; LevelAtPos checks for null in case no
				// StoryProperties is registered.
				StoryProperties theProps = this.objectProps.GetTypedObject (typeof(StoryProperties)) as StoryProperties;
				return theProps;
			}
		}

		/// <summary>
		/// access to the Parent Building
		/// </summary>
		public BBuilding Building
		{
			get
			{
				// Null when the parent is not a BBuilding or not yet set;
				// OnReconstructedReferences fills the parent after loading.
				return parent as BBuilding;
			}
		}

		/// <summary>
		/// The List of Rooms
		/// </summary>
		public RoomList Rooms
		{
			get { return rooms; }
		}

		/// <summary>
		/// Gets / Sets CurrentRoom
		/// </summary>
		public BRoom CurrentRoom
		{
			get
			{
				return currentRoom;
			}
			set
			{
				currentRoom = value;
			}
		}

		/// <summary>
		/// Gets / Sets CurrentFoil
		/// </summary>
		public BFoil CurrentFoil
		{
			get
			{
				return currentFoil;
			}
			set
			{
				currentFoil = value;
			}
		}

		/// <summary>
		/// Gets / Sets the Height
		/// </summary>
		public double Height 
		{
			get { return this.Props.Height; }
			// Setting the height changes only the property; the contents of the foils follow only
			// through AdjustHeight in the apply flow.
			set { this.Props.Height = value; }
		}

		/// <summary>
		/// Returns the outer contour of the story
		/// </summary>
		public Poly2 OuterContour 
		{
			get { return outerContour; }
		}

		/// <summary>
		/// returns the deleted Room List for 'rememeber logic'
		/// </summary>
		public RoomList DeletedRooms 
		{
			get { return deletedRooms; }
		}

		#endregion Properties
	
		#region Methods

		/// <summary>
		/// Collects the objects of every foil in foil order; with transformBuilding set, floors,
		/// ceilings, rooms and room texts are left out, so a foil holding a wall and its room
		/// yields only the wall.
		/// </summary>
		public BaseObjectCollList GetObjects(bool transformBuilding)
		{
			BaseObjectCollList objects = new BaseObjectCollList();
			foreach (BFoil bFoil in this.Foils.BaseObjectList)
			{
				foreach (BaseObject obj in bFoil.BaseObjectList)
				{
					if (transformBuilding)
					{
						if(obj is BaseFloor || 
							obj is BaseCeiling ||
							obj is BRoom || 
							obj is BRoomText)
						{
							//skip objects in building
							continue;
						}
					}
					objects.Add (obj);
				}
			}

			return objects;

		}

		public bool RoomContourFormed (WallSegment startSeg, WallSegmentList segments, Poly2 roomContour)
		{
			if ((Line2)startSeg == null)
				throw new BaseArgumentNullException ("startSeg");

			if (segments == null)
				throw new BaseArgumentNullException ("segments");

			if (roomContour == null)
				throw new BaseArgumentNullException ("roomContour");

			// Only validation happens here; the trace, including clearing and filling roomContour
			// and segments, is done by ConstructRoomContour_Sweep.
			return ConstructRoomContour_Sweep (startSeg, roomContour, segments);

		}

		public void InsertAllFoils()
		{
			// Adds every foil of the group to the document's foil list; entries that are not BFoil
			// are looked up by this story's FoilGuid instead, and nothing is added when that
			// lookup fails.
			foreach (BaseObject foil in foils.BaseObjectList )
			{
				BFoil theFoil = foil as BFoil;

				if (theFoil == null)
				{
					theFoil = Document.FindBaseObjectByGuid (this.FoilGuid) as BFoil;
				}

				if (theFoil != null)
				{
					Document.AddFoil (theFoil, true);
				}
			}
		}

		public BRoom RoomFromContour (Poly2 poly)
		{
			 // Returns the first room whose contour has the same points as poly, or null when none
			 // matches or there are no rooms.
			 RoomList roomList = rooms;

			 foreach (BRoom aRoom in roomList)
			 {
				 // The room contour is copied so the winding change below does not alter the room;
				 // matching the winding to poly lets AllPointsEqual compare two contours that list
				 // the same corners in the same direction.
				 Poly2 roomPoly = new Poly2 (aRoom.Contour);

				 roomPoly.Winding = poly.Winding;
				 
				 if (roomPoly.AllPointsEqual (poly, true))
				 {
					return aRoom;
				 }
			 }

			 return null;
		}

		/// <summary>
		/// Rebuilds, creates or removes the automatic ceiling with no vanished segments given.
		/// </summary>
		public void UpdateCeiling()
		{
			//update ceiling
			UpdateAutomaticCeiling (null);
		}


		/// <summary>
		/// Función para obtener el área de una planta (salvo el vacío de la escalera).
		/// La llamada del método debe ser fuera de un undo loop
		/// </summary>
		/// <returns></returns>
		public double GetOutlineArea (BaseObjectCollList handledWalls)
		{
			// Walks the outer boundary of the story from one outer wall and sums the GetArea
			// values of the segments met. Walls reached are added to handledWalls, so a later call
			// with the same list starts at an outer wall of another, separate outline; with no
			// suitable wall or start segment the result is 0.
			double res = 0;

			// The environment is searched for BaseWall objects of this story; walls completely
			// outside, not outer, or already handled cannot start the walk.
			BaseObjectCollList walls = 
				AECManager.GetEnvironment(Document).GetObjects(
				ObjectSearchScope.GivenObject, this, typeof(BaseWall));

			BaseWall outerWall = null;
			foreach (BaseWall wall in walls)
			{
				if (wall.IsCompleteOutside())
					continue;
				if (!wall.IsOuterWall())
					continue;
				if (handledWalls.Contains(wall))
					continue;
				outerWall = wall;
				break;
			}

			// Esto solo sucede cuando no hay paredes exteriores en el story actual
			if (outerWall == null)
			{
				return 0;
			}

			// Busca un lado de la pared que no sea interna (que no de a una habitación)
			// Busca por el lado derecho (0) y el izquierdo (2)
			WallSegment first = null;
			for (int side = 0; side < 4; side += 2)
			{
				foreach (WallSegment seg in outerWall.WallSides[side].Segments)
				{
					if (seg.IsInside) continue;

					first = seg;
					break;
				}
				if (first != null)
					break;
			}
			if (first == null)
			{
				return 0;
			}

			// Se recorren los segmentos hasta cerrar
			ArrayList widths = new ArrayList(2);
			// GetArea receives the same two-entry list, true then false, for every segment; the
			// returned indices are not used.
			int twInside = widths.Add(true);
			int twOutside = widths.Add(false);

			res += first.GetArea(widths);

			WallSegment current = first.Next;
			WallSegmentList globe = new WallSegmentList();
			globe.Add(first);
			if (!handledWalls.Contains(first.WallSide.Owner))
				handledWalls.Add(first.WallSide.Owner);
			// The walk ends when Next is null, when it returns to the first segment, or when a
			// segment repeats, so broken or looping chains stop instead of running forever.
			while(current != null && current != first && !globe.Contains(current))
			{
				globe.Add(current);
				if (!handledWalls.Contains(current.WallSide.Owner))
					handledWalls.Add(current.WallSide.Owner);
				
				// A segment with the same end points as the first one also closes the loop, even
				// if it is a different object.
				if (current.p1.NearEqual(first.p1) && current.p2.NearEqual(first.p2))
					break;

				// Zero-length segments contribute nothing and are stepped over.
				if (Util.NearZero(current.Length))
					current = current.Next;
				else
				{
					// Reaching an inside segment ends the walk and returns the area summed so far.
					if (current.IsInside) return res;
					res += current.GetArea(widths);
				
					current = current.Next;
				   
				}
			}

			return res;
		}

		public double GetOutlineArea()
		{
			// A fresh list leaves every outer wall available as a start.
			BaseObjectCollList dummyList = new BaseObjectCollList();
			return GetOutlineArea(dummyList);
		}

		/// <summary>
		/// Función para obtener el vaciado del story eliminando los huecos interiores 
		/// </summary>
		/// <returns>Poly2 of the outside contour, null if no contour is found</returns>
		public Poly2 GetOutlineContour(BaseObjectCollList handledWalls)
		{
			// Builds the outer outline of the story from the start points of the segments met
			// while walking Next links from an outer wall, with the same start-wall rules as
			// GetOutlineArea. It returns null when the story has no rooms, no start segment is
			// found, or fewer than three points result.
			Poly2 res = new Poly2();

			BaseObjectCollList walls = 
				AECManager.GetEnvironment(Document).GetObjects(
				ObjectSearchScope.GivenObject, this, typeof(BaseWall));

			BaseWall outerWall = null;

			// The wall query above still runs, but with no rooms the method returns null before
			// any wall is examined.
			if (this.rooms.Count == 0)
			{
				return null;
			}

			foreach (BaseWall wall in walls)
			{  
				if (wall.IsCompleteOutside())
					continue;
				if (!wall.IsOuterWall())
					continue;
				if (handledWalls.Contains(wall))
					continue;
				outerWall = wall;
				break;
			}

			// Esto solo sucede cuando no hay paredes exteriores en el story actual
			if (outerWall == null)
			{
				return null;
			}

			// Busca un lado de la pared que no sea interna (que no de a una habitación)
			// Busca por el lado derecho (0) y el izquierdo (2)
			WallSegment first = null;
			for (int side = 0; side < 4; side += 2)
			{
				foreach (WallSegment seg in outerWall.WallSides[side].Segments)
				{
					if (seg.IsInside) continue;

					first = seg;
					break;
				}
				if (first != null)
					break;
			}
			if (first == null)
			{
				return null;
			}

			// Se recorren los segmentos hasta cerrar
			int twIndex = res.Points.Add (first.p1);

			// Segments already visited are kept in globe to detect loops; the walls met go into
			// handledWalls for GetOutlineContours.
			WallSegment current = first.Next;
			WallSegmentList globe = new WallSegmentList();
			int segIndex = globe.Add(first);
			if (!handledWalls.Contains(first.WallSide.Owner))
				handledWalls.Add(first.WallSide.Owner);

			// Filtro para los huecos que generarían recortes de paredes 
			if (current != null && current.WallSide.Owner is DivideRoomWall)
			{
				// When the next segment belongs to a DivideRoomWall, the walk jumps to a segment
				// starting at the first segment's end point, found by GetBigWall, and keeps the
				// original next segment if none is found.
				WallSegment newSeg = GetBigWall (walls, first);
				if (newSeg != null)
				{
					current = newSeg;
				}
			}
			
			while(current != null && current != first && !globe.Contains(current))
			{
				BaseWall wall = current.WallSide.Owner;

				// The wall's edges are rebuilt from its segments before the matching segment on
				// the same side is looked up below.
				wall.BuildEdgesFromSegments(false);

				int sideIndex = 0;
				// WallSides are indexed by face: Right is 0 (the default here), Rear 1, Left 2,
				// Front 3; the side loops and ConnectWalls use the same numbering.
				switch (current.WallSide.Location)
				{
					case WallFaceLocation.Rear:
						sideIndex = 1;
						break;
					case WallFaceLocation.Left:
						sideIndex = 2;
						break;
					case WallFaceLocation.Front:
						sideIndex = 3;
						break;
				}

				if (wall.WallSides[sideIndex].Segments != null)
				{
					// The current segment is swapped for a segment of the same side that shares
					// its start but ends elsewhere, or ends at the same point but starts
					// elsewhere; at the end of a chain, where Next is null, an exact match by both
					// end points is taken. The first match wins.
					foreach (WallSegment modifSeg in wall.WallSides[sideIndex].Segments)
					{
						if (modifSeg.p1.NearEqual(current.p1))
						{
							if (!modifSeg.p2.NearEqual(current.p2))
							{
								current = modifSeg;
								break;
							}
						}
						if (!modifSeg.p1.NearEqual(current.p1))
						{
							if (modifSeg.p2.NearEqual(current.p2))
							{
								current = modifSeg;
								break;
							}
						}
						if (current.Next == null)
						{
							if (modifSeg.p1.NearEqual(current.p1))
							{
								if (modifSeg.p2.NearEqual(current.p2))
								{
									current = modifSeg;
									break;
								}
							}
						}
					}
				}

				int verIndex = globe.Add(current);
				if (!handledWalls.Contains(current.WallSide.Owner))
					handledWalls.Add(current.WallSide.Owner);

				// Reaching a segment with the same end points as the first closes the outline.
				if (current.p1.NearEqual(first.p1) && current.p2.NearEqual(first.p2))
					break;

				// Walls in AdjustItselfOnly mode and zero-length segments add no point; only other
				// segments add their start point.
				if (wall.IntersectionMode == IntersectionMode.AdjustItselfOnly)
				{
					current = current.Next;
				}
				else if (Util.NearZero(current.Length))
				{
					current = current.Next;
				}
				else
				{
					int twIndex2 = res.Points.Add (current.p1);
					current = current.Next;
				}
			}

			// Fewer than three points enclose no area, so null is returned.
			if (res.PointCount >= 3)
			{
				return res;
			}

			return null;
		}

		public Poly2 GetOutlineContour()
		{
			BaseObjectCollList dummyList = new BaseObjectCollList();
			return GetOutlineContour(dummyList);
		}

		public Poly2List GetOutlineContours()
		{
			// Collects every separate outline of the story. Each GetOutlineContour call marks the
			// walls of the outline it walked in handledWalls, so the next call starts from an
			// outer wall not yet met; the loop ends at the first null result. A story with two
			// detached wings yields two polygons, a story without rooms an empty list.
			Poly2List resList = new Poly2List();
			BaseObjectCollList handledWalls = new BaseObjectCollList();

			// Must provide a check for the 'handledWalls'
			Poly2 tempOutlineContour = GetOutlineContour(handledWalls);
			while (tempOutlineContour != null)
			{
				int rl_Index = resList.Add (tempOutlineContour);
				tempOutlineContour = GetOutlineContour (handledWalls);
			}

			return resList;
		}

		/// <summary>
		/// Shift objects (of Document and of each foil) by offset
		/// </summary>
		public void AdjustLevel (double offset)
		{
			// Moves the story's contents up or down by offset in the same way as Move, without
			// changing Props.Level: each foil's working plane is shifted, parentless AEC elements
			// are told through OnStoryLevelChanged and other objects are moved by (0, 0, offset).
			bool enable = Document.DisableAllViewMans(ViewManEnableToggleFlags.NoUpdateView);

			try
			{
				foreach (BFoilAEC foil in Foils.BaseObjectList)
				{
					if (foil != null)
					{
						//set the foil workingplane to new height
						foil.WorkingPlane.PlanePoint.z += offset;

						// un/rebuild the solid geometry in own context:
						foreach (BaseObject objInFoil in new BaseObjectCollList(foil.BaseObjectList))
						{
							// Taken out of the views before the change and reinserted after the
							// try block, so a throwing object is still shown again.
							Document.ViewManRemove (objInFoil, false);
							try
							{
								if (objInFoil is AECElement)
								{
									AECElement aecElement = objInFoil as AECElement;
									if (aecElement.Parent == null)
									{
										aecElement.OnStoryLevelChanged (this, offset);
									}
								}
								else
								{
									objInFoil.Move (new Vector3 (0, 0, offset), false);
								}
							} 
							catch (Exception exception) 
							{
								// Errors are logged per object and the loop goes on.
								Logging.Log (this, "Story2CanvasAtLevel: ", exception, LoggingType.Error);
							}
							Document.ViewManInsert (objInFoil, false);
						}
					}
				}
			}
			finally
			{
				if (enable)
				{
					Document.EnableAllViewMans(true);
				}
			}
		}

		/// <summary>
		/// Passes a height change to the parentless AEC elements of every foil through
		/// OnStoryHeightChanged; working planes, elements with a parent and non-AEC objects are not
		/// changed.
		/// </summary>
		public void AdjustHeight (double offset)
		{
			bool enable = Document.DisableAllViewMans(ViewManEnableToggleFlags.NoUpdateView);

			try
			{
				foreach (BFoilAEC foil in Foils.BaseObjectList)
				{
					if (foil != null)
					{
						//change floor height
						foreach (BaseObject objInFoil in foil.BaseObjectList)
						{
							if (objInFoil is AECElement)
							{
								AECElement aecElement = objInFoil as AECElement;
								if (aecElement.Parent == null)
								{
									Document.ViewManRemove (objInFoil, false);
									aecElement.OnStoryHeightChanged (this, offset);
									Document.ViewManInsert (objInFoil, false);
								}
							}
						}
					}
				}
			}
			finally
			{
				if (enable)
				{
					Document.EnableAllViewMans(true);
				}
			}
		}

		/// <summary>
		/// Calculate the lowest Level from the foils
		/// </summary>
		/// <returns>The Lowest Level</returns>
		public double GetLowestLevel()
		{
			// Returns the lowest working-plane height among the foils; with no BFoil in the group
			// the result is double.MaxValue.
			double minLevel = double.MaxValue;
			foreach (BaseObject obj in foils.BaseObjectList)
			{
				BFoil foil = obj as BFoil;
				if (foil != null)
				{
					minLevel = Util.Min(minLevel, foil.WorkingPlane.PlanePoint.z);
				}
			}
			return minLevel;
		}

		/// <summary>
		/// remove it from Document, also remove it from the rooms list
		/// </summary>
		/// <param name="room"></param>
		public void RemoveRoom (BRoom room)
		{
			// Detaches a room from the story: it leaves every apartment of its building that lists
			// it, its number is released, it leaves rooms and newRooms, and it is removed from the
			// document; null is ignored.
			if (room == null)
				return;

			foreach (BApartment bApartment in room.Building.Apartments)
			{
				if (bApartment.Props.Rooms.Contains(room))
				{
					bApartment.Props.Rooms.Remove(room);
				}
			}

			// Releasing the number lets NextRoomNumber hand it out again: with rooms 1, 2 and 3,
			// removing room 2 makes 2 the next number.
			roomNumbers.Remove(room.Number);
			Rooms.Remove(room);

			if (newRooms.Contains(room)) 
			{
				newRooms.Remove(room);
			}

			// The document removal is recorded with UndoMode.None.
			Document.UndoMode undo = Document.UndoMode.None;
			if (Document.DocUndoManager.CurrentEntry != null)
			{
				if (Document.DocUndoManager.CurrentEntry.TheType == UndoManager.UndoType.RebuildUndo) 
				{
					undo = Document.UndoMode.None;
				}
			}

			Document.Remove(room, undo);	
		}

		/// <summary>
		/// remove the foil from Document
		/// </summary>
		public void RemoveAllFoils(Document.UndoMode undoMode)
		{
			// Takes every foil out of the document with the given undo mode but leaves it in the
			// foils group, which is what lets InsertAllFoils bring them back.
			foreach (BaseObject obj in foils.BaseObjectList)
			{
				BFoil foil = obj as BFoil;
				if (foil == null)
				{
					continue;
				}
				Document.Remove (foil, undoMode);
			}
		}

		/// <summary>
		/// remove the foil from Story and Document
		/// </summary>
		public void RemoveFoil(BFoil foil, bool removeLastFoil, Document.UndoMode undoMode)
		{
			//if multi fois switch to another before remove:
			if (foils.BaseObjectList.Count > 1)
			{
				// With more than one foil a neighbour becomes current first: removing the foil at
				// index 0 selects index 1, any other index selects the one before, so removing the
				// third of three foils selects the second. The active view map follows the new
				// current foil.
				int index = foils.BaseObjectList.IndexOf (foil);
				if (index == 0)
				{
					index++;
				}
				else
				{
					index--;
				}

				currentFoil = (BFoil)foils.BaseObjectList [index];
				Application.ActiveViewMap.ActiveFoil = currentFoil;
			}
            
			//remove actual foil
			Document.Remove (foil, undoMode);
			// The foil leaves the document before it leaves the group.
			foils.BaseObjectList.Remove(foil);

			//create a foil if this is the last and not removeLastFoil
			if (!removeLastFoil)
			{
				// When removeLastFoil is false, removing the only foil is followed by a new
				// default foil, so the story keeps at least one.
				if (foils.BaseObjectList.Count == 0)
				{
					this.CreateDefaultFoil();
				}
			}
		}


		/// <summary>
		/// Computes the z coordinate of the requested level type at documented position
		/// </summary>
		/// <param name="pos"></param>
		/// <param name="levelType"></param>
		/// <returns></returns>
		public double LevelAtPos (Vector2 pos, StoryLevelType levelType, bool relative)
		{
			// Returns the height of the requested level at a plan position, absolute or, with
			// relative set, measured from the story level. The environment comes from the parent
			// building, or from the document when there is none.
			BEnvironment env = null;

			// Gets the Environment of the Story
			if (Building != null)
			{
				env = Building.Environment;
			}

			if (env == null)
			{
				env = AECManager.GetEnvironment(Document);
			}

			StoryProperties props = this.Props;

			// Without StoryProperties a warning is logged and 0 is returned for every level type.
			if (props == null)
			{
				Logging.Log (this, "getLevelAtPosition", "no story properties", LoggingType.Warning);
				return 0.0;
			}

			switch (levelType)
			{
				// The unfinished floor is the story level itself, so its relative value is 0.
				case StoryLevelType.UnfinishedFloor:
					if (relative == true)
					{
						return 0;
					}
					else
					{
						return Level;
					}

				// Any level type not listed gets the finished-floor value, because default shares
				// this case.
				case StoryLevelType.FinishedFloor:
				default:
					BRoom room = env.GetObjectAtPos (
						ObjectSearchScope.GivenObject, 
						this, 
						typeof(BRoom),
						pos) as BRoom;

					// A room at pos gives its own level; without a room the floor preset is added:
					// with a story level of 3.0 and a preset of 0.1 the result is 3.1, or 0.1
					// relative.
					if (room != null)
					{
						if (relative)
						{
							return room.Level - this.Level;
						}
						else
						{
							return room.Level;
						}
					}
					else
					{
						if (relative)
						{
							return props.FloorHeightPreset;
						}
						else
						{
							return this.Level + props.FloorHeightPreset;
						}
					}

				case StoryLevelType.FinishedCeiling:
				case StoryLevelType.UnfinishedCeiling:
					BaseCeiling ceiling = env.GetObjectAtPos ( 
						ObjectSearchScope.GivenObject, 
						this, 
						typeof(BaseCeiling), 
						pos) as BaseCeiling;

					// The ceiling level is treated as relative to the story: a ceiling level of
					// 2.6 on a story at 3.0 gives 5.6 absolute.
					if (ceiling != null)
					{
						if (relative)
						{
							return ceiling.Level;
						}
						else
						{
							return this.Level + ceiling.Level;
						}
					}

					// without ceiling the top level of the story is used
					if (relative)
					{
						return this.Height;
					}
					else
					{
						return this.Level + this.Height;
					}

				// The top of the story is its level plus its height, for example 3.0 + 2.8 = 5.8.
				case StoryLevelType.StoryTopLevel:
					if (relative)
					{
						return this.Height;
					}
					else
					{
						return this.Level + this.Height;
					}
			}
		}

		public int NextRoomNumber()
		{
			// Returns the smallest positive number not yet in roomNumbers and reserves it: with 1,
			// 2 and 4 in use the result is 3, and 3 is added to the list.
			int res = 1;
			while (roomNumbers.Contains(res))
			{
				res++;
			}

			int idx = roomNumbers.Add (res);

			return res;
		}

		/// <summary>
		/// added for copy/paste by user
		/// </summary>
		/// <param name="foil"></param>
		public void AddFoil (BFoil foil)
		{
			// A foil already in the group is not added again, but it still becomes current.
			if (!foils.BaseObjectList.Contains (foil))
			{
				foils.BaseObjectList.Add(foil);
			}

			this.currentFoil = foil;
		}

		/// <summary>
		/// added for copy/paste by user
		/// </summary>
		/// <param name="roof"></param>
		public void AddRoof (BaseRoof roof)
		{
			if (roof == null)
			{
				throw new BaseArgumentNullException ("roof");
			}

			// Null roofs are rejected before AddReferenceTo links the roof to the story.
			this.AddReferenceTo (roof);
		}

		public void AddNewWall (BaseWall wall, BaseObjectCollList affectedWalls, bool clearDeletedRooms)
		{
			// Rebuilds rooms after a wall was added: every segment on the wall's Right face and
			// then its Left face starts a contour trace, rooms on the traced segments are removed
			// into the deleted lists, and each closed contour gets a new room. Walls whose faces
			// bound a new room are collected in affectedWalls. Dormer walls are ignored.
			if (wall == null)
			{
				throw new BaseArgumentNullException ("wall");
			}
			if (affectedWalls == null)
			{
				throw new BaseArgumentNullException ("affectedWalls");
			}

			if(wall.IsDormerWall)
			{
				return;
			}
			//reset the new roomList
			newRooms.Clear();

			// The segment lists are reused for every trace; ConstructRoomContour clears them
			// before each one.
			WallSegmentList rightWallSegments = new WallSegmentList();
			WallSegmentList leftWallSegments = new WallSegmentList();

			for (int i = 0; i < wall.WallSides[(int)WallFaceLocation.Right].Segments.Count; i++) 
			{
				Poly2 contour = new Poly2();

				if (ConstructRoomContour (wall, i, WallFaceLocation.Right, contour, rightWallSegments)) 
				{
					// Rooms referenced by the traced segments are removed and stored with their
					// texts, so CreateOneRoom and BuildContoursFromWallSegments can give their
					// text, floor and properties to the new rooms.
					this.DeleteOverlappedRooms (rightWallSegments, clearDeletedRooms);

					//delete the references in wallsegments
					foreach(WallSegment segment in rightWallSegments)
					{
						// The old references are cleared before the new room is built on these
						// segments.
						segment.Reference = null;
					}

					BRoom room = CreateOneRoom (contour, rightWallSegments);
					if (room != null)
					{
						foreach (WallSegment segment in rightWallSegments)
						{
							// Only segments on faces other than Front and Rear report their wall,
							// and only walls without a parent are added, each once.
							if (segment.WallSide.Location != WallFaceLocation.Front &&
							   segment.WallSide.Location != WallFaceLocation.Rear)
							{
								if (!affectedWalls.Contains (segment.WallSide.Owner))
								{
									if (segment.WallSide.Owner.Parent == null)
									{
										affectedWalls.Add(segment.WallSide.Owner);
									}
								}
							}
						}
					}
				}
			}

			for (int i = 0; i < wall.WallSides[(int)WallFaceLocation.Left].Segments.Count; i++) 
			{
				Poly2 contour = new Poly2();

				if (ConstructRoomContour (wall, i, WallFaceLocation.Left, contour, leftWallSegments)) 
				{
					this.DeleteOverlappedRooms (leftWallSegments, clearDeletedRooms);

					//delete the references in wallsegments
					foreach(WallSegment segment in leftWallSegments)
					{
						segment.Reference = null;
					}

					BRoom room = CreateOneRoom (contour, leftWallSegments);
					if (room != null)
					{
						foreach (WallSegment segment in leftWallSegments)
						{
							if (segment.WallSide.Location != WallFaceLocation.Front &&
								segment.WallSide.Location != WallFaceLocation.Rear)
							{
								if (!affectedWalls.Contains (segment.WallSide.Owner))
								{
									if (segment.WallSide.Owner.Parent == null)
									{
										affectedWalls.Add(segment.WallSide.Owner);
									}
								}
							}
						}
					}
				}
			}

			// update the modified rooms in new way
			if (newRooms.Count > 0)
			{
				// Only when new rooms were created are the removed rooms' data handed on, room
				// references refreshed for all walls of the story, and room materials applied to
				// the wall segments.
				BuildContoursFromWallSegments ();
				UpdateRoomDependencies();
				ApplyCurrentPropertiesToWalls (wall, false);
			}

			// reset the new roomList
			newRooms.Clear();
			// With clearDeletedRooms false the removed rooms and texts survive this call, so a
			// following call can still hand them on.
			if (clearDeletedRooms)
			{
				deletedRooms.Clear();
				deletedRoomTexts.Clear();
			}
		}

		public void AddNewWall (BaseWall wall, BaseObjectCollList affectedWalls)
		{
			AddNewWall (wall, affectedWalls, true);
		}				

		public BaseCeiling GetCeiling()
		{
			// Returns the first automatic ceiling found for this story, or null when there is no
			// environment or no automatic ceiling; manual ceilings are not returned.
			BEnvironment env = AECManager.GetEnvironment (Document);

			if (env == null)
			{
				return null;
			}

			foreach (BaseObject obj in env.GetObjects(ObjectSearchScope.GivenObject, this, typeof(BaseCeiling)))
			{
				BaseCeiling ceiling = (BaseCeiling)obj;
				if (ceiling.Automatic)
				{
					return ceiling;
				}
			}
			return null;
		}

		public void LoadedWall (BaseWall wall)
		{
			// Links the room contours of a loaded wall to rooms; the whole step is skipped unless
			// AECManager.ClippingWallAndCreateRooms is set.
			if (!AECManager.ClippingWallAndCreateRooms)
				return;

			if (wall == null)
			{
				throw new BaseArgumentNullException ("wall");
			}

			if (wall.IsDormerWall)
			{
				return;
			}

			WallSegmentList rightWallSegments = new WallSegmentList();
			WallSegmentList leftWallSegments = new WallSegmentList();

			for (int i = 0; i < wall.WallSides[(int)WallFaceLocation.Right].Segments.Count; i++) 
			{
				Poly2 contour = new Poly2();

				if (ConstructRoomContour (wall, i, WallFaceLocation.Right, contour, rightWallSegments)) 
				{
					// Each closed contour is matched to an existing room by its points or gets a
					// new room; unlike AddNewWall no rooms are removed here.
					bool del = AssignToRoom (contour, rightWallSegments);
				}
			}

			for (int i = 0; i < wall.WallSides[(int)WallFaceLocation.Left].Segments.Count; i++) 
			{
				Poly2 contour = new Poly2();

				if (ConstructRoomContour (wall, i, WallFaceLocation.Left, contour, leftWallSegments)) 
				{
					AssignToRoom (contour, leftWallSegments);
				}
			}
		}

		// wall changes from solid to hole -> new rooms
		public ArrayList DeleteWall (BaseWall wall, bool wallSideOrder)
		{
			if (wall == null)
			{
				throw new BaseArgumentNullException ("wall");
			}

			// Dormer walls return null, as the non-room case does, so no sides are handed back for
			// a rebuild.
			if (wall.IsDormerWall)
			{
				return null;
			}
			// get the list as hole
			if (!wall.IsRoomWall())
			{
				// For a wall that is not a room wall, every room whose contour contains the
				// midpoint of one of the wall's side 0 or side 2 segments is removed, with the
				// deleted lists cleared first so they hold only these rooms.
				RoomList affectedRooms = new RoomList();
				for (int side = 0; side < 4; side += 2)
				{
					foreach (WallSegment segment in wall.WallSides[side].Segments)
					{
						Vector2 oldLineMid = segment.p1.MidPoint (segment.p2);

						foreach (BRoom room in rooms)
						{
							if (room.Contour.IsPointInside(oldLineMid,true,true))
							{
								if (!affectedRooms.Contains (room))
								{
									affectedRooms.Add (room);
								}
							}
						}
					}
				}

				deletedRooms.Clear();
				deletedRoomTexts.Clear();

				DeleteOverlappedRooms (affectedRooms);

				return null;
			}

			//remove wall and return segments with a room above them => new room

			ArrayList replaceSides = new ArrayList();
			{
				// "rest" of the wall (without the leftover-wallsegments and porches)
				for (int side = 0; side < 4; side += 2)
				{
					// For a room wall, the sides of other walls that meet this wall through
					// Previous or Next links and bound a room are collected; they are what the
					// method returns.
					foreach (WallSegment segment in wall.WallSides[side].Segments)
					{
						WallSegment loc_ws_neighbor = segment.Previous;
						// the wallside can have the schape of a Z or U - need all, which uses the removed wall!
						if (loc_ws_neighbor != null)
						{
							if (loc_ws_neighbor.WallSide.Owner != wall)
							{
								if (loc_ws_neighbor.Reference != null)
								{
									if (!replaceSides.Contains (loc_ws_neighbor.WallSide))
									{
										replaceSides.Add (loc_ws_neighbor.WallSide);
									}
								}
							}
						}
						WallSegment loc_ws_neighbor2 = segment.Next;
						if (loc_ws_neighbor2 != null)
						{
							if (loc_ws_neighbor2.WallSide.Owner != wall)
							{
								if (loc_ws_neighbor2.Reference != null)
								{
									if (!replaceSides.Contains (loc_ws_neighbor2.WallSide))
									{
										replaceSides.Add (loc_ws_neighbor2.WallSide);
									}
								}
							}
						}
					}
				}

				// rooms close to the wall disappear -  clear segments with a reference
				WallSegmentList segmentsVanished_Walls = CollRoomOutLineSegs (wall);

				deletedRooms.Clear();
				deletedRoomTexts.Clear();
				
				// The segments of the rooms touching the wall come from CollRoomOutLineSegs; with
				// wallSideOrder set their rooms are removed in the order of replaceSides,
				// otherwise in segment order, which decides which later room inherits which text.
				DeleteOverlappedRooms (segmentsVanished_Walls, replaceSides, wallSideOrder);

				// reset all referencess
				foreach(WallSegment segment in segmentsVanished_Walls)
				{
					// References are cleared so a later rebuild sees these segments as free.
					segment.Reference = null;
				}
			}
			return replaceSides;
		}

		public ArrayList DeleteWall (BaseWall wall)
		{
			return DeleteWall(wall, true);
		}

		public void ReconstructInnerMatIDs(ArrayList wallSides)
		{
			// Rebuilds the inner material IDs of each owning wall once, passing the room list,
			// then refreshes the room references of every wall segment of the story.
			BaseObjectCollList buildWalls = new BaseObjectCollList();

			foreach (WallSide wallSide in wallSides)
			{
				if (!buildWalls.Contains (wallSide.Owner))
				{
					wallSide.Owner.ReconstructInnerMatIDs (rooms);
					int revI = buildWalls.Add (wallSide.Owner);
				}
			}

			// update the segment references of the rooms
			this.UpdateRoomDependencies();
		}

		/// <summary>
		/// find the room that fits best to the provided contour
		/// </summary>
		/// <param name="providedContour"></param>
		/// <param name="roomList"></param>
		/// <returns></returns>
		private static BRoom CompareRoomsForAssociation (Poly2 providedContour, RoomList roomList)
		{
			//in some cases we have more then one room to delete:
			List<RoomPolylistPair> RoomPolylistPairList = new List<RoomPolylistPair>();

			// Picks the room that overlaps providedContour best. Each room contour is intersected
			// with a copy of the contour; exactly one overlap returns that room, several return
			// the room whose summed overlap area is closest to the contour's area, and none
			// returns null.
			Poly2 providedPoly = new Poly2 (providedContour); //use a positiv copy of the providedPoly 

			double providedPoly2Area = Math.Abs(providedPoly.Area);

			foreach (BRoom currentRoom in roomList)
			{
				try
				{
					//notice: clip does zero if the winding are different
					providedPoly.Winding = currentRoom.Contour.Winding;

					Poly2List clipContours = new Poly2List();
					// A clip that throws for one room skips only that room.
					clipContours = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, 
						providedPoly, 
						currentRoom.Contour);

					if (clipContours != null && clipContours.Count > 0)
					{
						RoomPolylistPairList.Add (new RoomPolylistPair (currentRoom, clipContours));
					}
				} 
				catch 
				{  }
			}

			if (RoomPolylistPairList.Count == 1)
			{
				//the nomal case
				return RoomPolylistPairList[0].room;
			}
			
			if (RoomPolylistPairList.Count > 1)
			{
				//in some cases we have more then one room to delete
				//find the best fitting room:
				double lowestError = 1E99;
				BRoom bestFitRoom = null;

				foreach (RoomPolylistPair roomAndRegion in RoomPolylistPairList)
				{
					double sumError = 0;

					foreach (Poly2 region in roomAndRegion.polyList)
					{
						sumError += Math.Abs(region.Area);
					}

					// Example: for a contour of 20 m², a room overlapping 19.5 m² has error 0.5
					// and one overlapping 3 m² has error 17, so the first wins; because a later
					// room must improve on the best error by the tolerance, near ties keep the
					// earlier room.
					double error = Math.Abs (providedPoly2Area - sumError);
				
					//because we have possibly floating point errors we use a rough compare
					if (error < (lowestError - 0.00001))
					{
						lowestError = error;
						bestFitRoom = roomAndRegion.room;
					}
				}
				
				return bestFitRoom;
			}
			
			return null;
		}

		public void MeCalculateGroundPlan(BaseObjectCollList affectedObjects)
		{
			// Rebuilds the ground plan of the current foil: segments of all non-bearer, non-divide
			// walls are tagged, each closed contour found from a tagged segment becomes a
			// candidate, candidates matching an existing room update that room, others create
			// rooms, and rooms no contour matched are removed. Any exception is logged and ends
			// the rebuild.
			try
			{
				BaseObjectCollList wallList = new BaseObjectCollList();
				foreach (BaseObject obj in this.CurrentFoil.BaseObjectList)
				{
					BaseWall wall = obj as BaseWall;
					if (wall != null)
					{
						wallList.Add (wall);
					}
				}

				//break down the contour in little pieces with the information to re-define partitions
				List<HlpElem> wallSideSegmentList = new List<HlpElem>();
				foreach (BaseWall Wall in wallList)
				{
					if ((Wall is BaseBearer) || (Wall is DivideRoomWall))
					{
						continue; 
					}

					//process all four wallsides
					for (int wallSide = 0; wallSide < 4; wallSide++)
					{
						foreach (WallSegment segment in Wall.WallSides[wallSide].Segments)
						{
							// bind the wallside to the segment
							HlpElem RP = new HlpElem (segment, Wall.WallSides[wallSide], Wall);
							// The HlpElem stored in Tag marks the segment as a possible start for
							// a trace.
							segment.Tag = RP;

							wallSideSegmentList.Add (RP);
						}
					}
				}

				// get the contours the segments belong to
				List<HlpSetting> contourList = new List<HlpSetting>();

				for (int inx = 0; inx < wallSideSegmentList.Count; inx++)
				{
					// segments already used by a contour have their tag reset
					if (wallSideSegmentList[inx].line.Tag == null) continue;

					HlpElem startElem = wallSideSegmentList[inx];

					// contour to fill
					Poly2 setting = new Poly2();
					WallSegmentList	workOutSegmentList = new WallSegmentList();

					// A failed trace leaves the tags, so the segment can still be part of a
					// contour found from another start.
					if (RoomContourFormed(startElem.line,workOutSegmentList,setting)) 
					{
						//reset all on reference...
						foreach(WallSegment segment  in workOutSegmentList)
						{
							segment.Tag = null;
						}

						// The outline is cleaned of duplicate and unnecessary points and set
						// counter-clockwise before it is compared with the room contours.
						setting.RemoveDuplicates();
						setting.RemoveUnnecessaryPoints();
						setting.Winding = Util.WindingRule.CounterClockwise;

						HlpSetting cs = new HlpSetting (setting, workOutSegmentList);
						contourList.Add (cs);
					}
				}

				// theDeletedRooms is the pool still open for matching, so one room takes at most
				// one contour; redefinedRooms ends up holding the rooms no contour matched.
				RoomList theDeletedRooms = new RoomList (rooms);
				RoomList redefinedRooms  = new RoomList (rooms);
				RoomList definedRooms  = new RoomList ();

				foreach (HlpSetting Set in contourList)
				{
					// first part is to see if contour is big as deleted rooms
					BRoom fittingRoom = CompareRoomsForAssociation (Set.Oupline, theDeletedRooms);

					if (fittingRoom != null)
					{
						SetThisRoomOrModifyCommon (Set, fittingRoom, affectedObjects);

						redefinedRooms.Remove (fittingRoom); 
						theDeletedRooms.Remove (fittingRoom); 
					}
					else
					{
						// the room has a new contour and position
						BRoom room = CreateOneRoom(Set.Oupline, Set.Segments);
						if (room != null)
						{
							foreach (WallSegment segment in Set.Segments)
							{
								// The segments of a new room are pointed at it.
								segment.Reference = room;
							}

							definedRooms.Add (room);	
						}
					}
				}

				// remove the rooms without a contour
				foreach (BRoom redefinedRoom in redefinedRooms)
				{
					// Rooms that no contour matched are removed from the story and the document.
					this.RemoveRoom (redefinedRoom);
				}
			}
			catch (Exception exc)
			{
				Logging.Log (null, exc.StackTrace, LoggingType.Error);
			}
		}

		public void MeIntersectWallsAndRebuildRooms(BaseObjectCollList wallsToIntersect, 
													BaseObjectCollList affectedObjects)
		{
			MeIntersectWallsAndRebuildRooms( wallsToIntersect, affectedObjects, false);
		}

		public void MeIntersectWallsAndRebuildRooms(BaseObjectCollList wallsToIntersect, 
													BaseObjectCollList affectedObjects, 
													bool createRooms)
		{
			try
			{
				// Intersects walls and optionally rebuilds rooms. A null list stands for every
				// wall of every foil with non-zero length, height above 1E-4 and distinct
				// centre-line end points; a given list is extended by the walls intersecting each
				// of its walls. All chosen walls are reset, then passed one by one to
				// WallIntersector.AddOneWall in IntersectionMode.Always and reported in
				// affectedObjects.
				BaseObjectCollList theWalls = wallsToIntersect;

				// Calculate wallList if it's null, see Bug 0019007
				if (theWalls == null)
				{
					theWalls = new BaseObjectCollList();
					foreach (BaseObject foil in foils.BaseObjectList)
					{
						foreach (BaseObject obj in ((BFoil)(foil)).BaseObjectList)
						{
							BaseWall wall = obj as BaseWall;
							if (wall != null)
							{
								if (!Util.NearZero(wall.Length))
								{
									if (wall.Props.Height > 1E-4)
									{
										if  (!Util.NearZero (wall.CenterLine.p1.GetDistanceTo (wall.CenterLine.p2)))
										{
											wall.Reset();
											int twIndex = theWalls.Add (wall);
										}
									}
								}
							}
						}
					}
				}
				else
				{
					BaseObjectCollList extendedWalls = new BaseObjectCollList ();

					foreach	(BaseWall w in theWalls)
					{
						if (!extendedWalls.Contains (w))
						{
							extendedWalls.Add (w);

							// CreateIntersectedWallsList appends the walls intersecting w to
							// extendedWalls; the Contains check keeps a wall that is both given
							// and already collected from being expanded again.
							WallIntersector.CreateIntersectedWallsList (w, w.Foil, this, extendedWalls, null);
						} 
					}
					// reset the walls
					foreach (BaseObject wall in extendedWalls)
					{
						((BaseWall)wall).Reset();
					}

					theWalls = extendedWalls;
				}

				bool firstInte = true;

				foreach (BaseObject obj in theWalls)
				{
					BaseWall Wall = (BaseWall)obj;

					// A wall with no foil object is placed by its stored foil GUID.
					BFoil foilOfWall = Wall.Foil;
					if (foilOfWall == null)
					{
						// Get our foil for original created walls
						foilOfWall = Wall.Document.FindBaseObjectByGuid(Wall.FoilGuid) as BFoil;
					}

					WallIntersector.AddOneWall (Wall, 
						foilOfWall, 
						IntersectionMode.Always, 
						firstInte,	// first
						true,		// last
						affectedObjects,
						false );    // useIntMode

					if (!affectedObjects.Contains (Wall))
					{
						int index = affectedObjects.Add (Wall);
					}
				}

				// Construct rooms
				if (createRooms)
				{
					// Rooms are rebuilt only when createRooms is set; the two-argument overload
					// passes false.
					MeCalculateGroundPlan (affectedObjects);
				}
			}
			catch (Exception exc)
			{
				Logging.Log (null, exc.StackTrace, LoggingType.Error);
			}
		}

		private static void SetThisRoomOrModifyCommon(HlpSetting setting, BRoom room, BaseObjectCollList affectedObjects)
		{
			// Rewrites an existing room in place: room and floor contours take the new outline,
			// the floor's solid is rebuilt and reported in affectedObjects once, and every segment
			// of the contour is pointed at the room.
			room.Contour.CopyValuesFrom (setting.Oupline);
			if (room.Floor != null)
			{
				room.Floor.Contour.CopyValuesFrom (setting.Oupline);
				room.Floor.ConstructSolidGeometry();

				if (!affectedObjects.Contains (room.Floor))
				{
					int idx = affectedObjects.Add (room.Floor);
				}
			}

			if (setting.Segments != null)
			{
				foreach (WallSegment segment in setting.Segments)
				{
					segment.Reference = room;
				}
			}
		}

		/// <summary>
		/// zählt die Räume und die Polygone, wenn Umriss noch nicht bekannt, dann Einstieg
		/// </summary>
		/// <param name="wall"></param>
		/// <param name="wallSides"></param>
		/// <param name="wallChanged"></param>
		/// <param name="clearDeletedRooms"></param>
		public void BuildRoomsFromWallSides(BaseWall wall, ArrayList wallSides, bool wallChanged, bool clearDeletedRooms)
		{
			// Traces a contour from every segment of the given wall sides and turns each into a
			// room: a room with the same points is kept and only gets its references set the first
			// time it is met; otherwise rooms lying completely inside the contour are removed into
			// the deleted lists and a new room is created. The removed rooms then hand their data
			// on. Null or empty sides do nothing.
			if (wallSides == null || wallSides.Count == 0)
			{
				return;
			}

			// One list is reused for every trace; the sweep clears it and fills it with the
			// segments of the latest contour.
			WallSegmentList wsTempWallList = new WallSegmentList();

			//reset the new roomList
			newRooms.Clear();
			
			// Existing rooms already matched in this call; a later contour matching the same room
			// is compared again and replaced only if its points differ.
			RoomList newWallSideRooms = new RoomList();

			foreach (WallSide wallSide in wallSides)
			{
				for (int i = 0; i < wallSide.Segments.Count; i++)
				{
					WallSegment seg = wallSide.Segments[i];

					Poly2 contour = new Poly2();
					if (RoomContourFormed(seg, wsTempWallList, contour))	
					{
						// already exists a room with that contour?
						BRoom findRoom = RoomFromContour (contour);
						if (findRoom != null)
						{
							// if the room is not already modified, modify it
							if (!newWallSideRooms.Contains(findRoom))
							{
								newWallSideRooms.Add (findRoom);

								// set the same reference for all segments forming the contour
								foreach (WallSegment segment in wsTempWallList) 
								{
									segment.Reference = findRoom;
								}
								continue; // don't need to reassign the room floor contour and
									//  delete the overlapped rooms if we had no contour change
							}

							// if the contour is not the same
							contour.Winding = findRoom.Contour.Winding;

							if (!findRoom.Contour.AllPointsEqual(contour, true))
							{			
								// search the rooms that are associated with the wall
								RoomList overlappedRooms = new RoomList();

								// add the room to the list if all its coordinate points
								// are in the contour of that room
								foreach (BRoom room in rooms)
								{
									// A room overlaps when every point of its contour lies inside
									// or on the new contour: a square room with corners (0,0) and
									// (4,4) lies in a contour spanning (0,0) to (8,4) and is
									// removed.
									bool roomIsInContour = true;
									foreach (Vector2 point in room.Contour.Points)
									{
										if (!contour.IsPointInside(point, true, true))
										{
											roomIsInContour = false;
										}
									}

									if (roomIsInContour)
									{
										overlappedRooms.Add (room);
									}
								}

								foreach (BRoom room in overlappedRooms)
								{
									// Removed rooms and texts go to the deleted lists in the order
									// the rooms appear in rooms, which decides which new room
									// inherits which text.
									int index = deletedRooms.Add(room);
									BRoomText text = room.FindChildText();
									deletedRoomTexts.Add (text);
									RemoveRoom (room);
								}

								// modify the room
								findRoom = CreateOneRoom (contour, wsTempWallList);
							}

						}
						else 
						{
							// search the rooms that are associated with the wall
							RoomList overlappedRooms = new RoomList();

							// add the room to the list if all its coordinate points
							// are in the contour of that room
							foreach (BRoom room in rooms)
							{
								bool roomIsInContour = true;
								foreach (Vector2 point in room.Contour.Points)
								{
									if (!contour.IsPointInside(point, true, true))
									{
										roomIsInContour = false;
									}
								}

								if (roomIsInContour)
								{
									overlappedRooms.Add (room);
								}
							}

							foreach (BRoom room in overlappedRooms)
							{
								int index = deletedRooms.Add (room);
								BRoomText text = room.FindChildText();
								deletedRoomTexts.Add (text);
								RemoveRoom (room);
							}

							// modify the room
							findRoom = CreateOneRoom (contour, wsTempWallList);
						}
					} 
					else
					{
						// When no contour closes from this segment but it still points at a room
						// that has left the story, the room outlines around that segment's wall
						// are collected and their rooms removed; that overload clears the deleted
						// lists first.
						if (seg.Reference != null )
						{
							// if there is no roomchange, we want to change the coordinates
							// of the floor. The delegation (through the reference) is given
							BRoom room = seg.Reference as BRoom;
							if (!rooms.Contains (room))
							{
								wsTempWallList = CollRoomOutLineSegs (seg.WallSide.Owner);
								this.DeleteOverlappedRooms (wsTempWallList);
							}
						}
					}
				}
			}

			if (wallChanged)
			{
				// When a changed wall removed as many rooms as were created, newRooms is reordered
				// so each new room sits at the index of the removed room with the same points:
				// removed [A, B] and new [b, a], with a shaped like A, become [a, b], so
				// BuildContoursFromWallSegments gives A's floor to a. The order is used only if
				// every new room found a partner.
				if ((deletedRooms.Count == newRooms.Count))
				{
					RoomList rearangedNewRooms = new RoomList();

					for (int inde = 0; inde < deletedRooms.Count; inde++)
					{
						foreach (BRoom room in newRooms)
						{
							if (deletedRooms[inde].Contour.AllPointsEqual(room.Contour, true) )
							{
								rearangedNewRooms.Add (room);
								break;
							}
						}
					}

					if (rearangedNewRooms.Count == newRooms.Count)
					{
						newRooms.Clear();
						newRooms.AddRange ( rearangedNewRooms);
					}
				}
			}

			// update the modified rooms in new way
			BuildContoursFromWallSegments ();
			// References are refreshed for all walls of the story before the room materials are
			// applied to the segments.
			UpdateRoomDependencies();

			// With wallChanged set, the segments of wall itself keep their material.
			ApplyCurrentPropertiesToWalls (wall, wallChanged);	

			// reset the new roomList
			if (newRooms.Count > 0 && clearDeletedRooms)
			{
				// Deleted lists are cleared only when new rooms were created and clearDeletedRooms
				// is set; newRooms is cleared in every case.
				deletedRooms.Clear();
				deletedRoomTexts.Clear();
			}
			newRooms.Clear();
		}

		public void BuildRoomsFromWallSides(BaseWall wall, ArrayList wallSides, bool wallChanged)
		{
			this.BuildRoomsFromWallSides(wall, wallSides, wallChanged, true);
		}


		public void AddRoom (BRoom room, BFoil foil, Document.UndoMode undoMode)
		{
			if (room == null)
			{
				throw new BaseArgumentNullException ("Room");
			}

			// Registers a room: it joins rooms and newRooms, its number is reserved if not yet in
			// use, and it is inserted into the document on the given foil.
			int index = rooms.Add(room);

			newRooms.Add (room);

			if (!roomNumbers.Contains (room.Number))
			{
				int intIndex = roomNumbers.Add(room.Number);
			}

			Document.Insert (room, foil, undoMode);
		}

		public void AddRoomFromUndoBuffer (BRoom room, BFoil foil, Document.UndoMode undoMode)
		{
			if (room == null)
			{
				return;
			}

			// Restores a room from the undo buffer onto foil; a room whose foil, taken directly or
			// by GUID, is another foil is ignored.
			BFoil roomFoil = room.Foil;
			if(roomFoil == null)
			{
				roomFoil = foil.Document.FindBaseObjectByGuid (room.FoilGuid) as BFoil;
			}

			// Check for a FoilGuid Match
			if (!roomFoil.Equals (foil))
			{
				return;
			}

			// Check for two children
			BRoomText text = room.FindChildText();
			BaseFloor floor = room.Floor;
			// A room missing its text or floor is not restored: it is removed from the document
			// together with whichever of its children are on foil, with no undo entry.
			if ((text == null) || (floor == null))
			{
				// No valid Room Object, remove from document and return
				Document.Remove (room, Document.UndoMode.None);

				if (floor != null) 
				{
					if (foil.BaseObjectList.Contains (floor)) 
					{
						Document.Remove (floor, Document.UndoMode.None);
					}
				}
				
				if (foil.BaseObjectList.Contains (text)) 
				{
					Document.Remove (text, Document.UndoMode.None);
				}
				
				return;
			}

			// Room, floor and text are each added only where missing, so restoring a room that is
			// already present changes nothing.
			if (!rooms.Contains (room))
			{
				int idx = rooms.Add (room);
			}

			if (!foil.BaseObjectList.Contains (room))
			{
				Document.Insert (room, foil, undoMode);
			}

			if (!foil.BaseObjectList.Contains(floor))
			{
				Document.Insert (floor, foil, undoMode);
			}
			
			if (!foil.BaseObjectList.Contains(text))
			{
				Document.Insert (text, foil, undoMode);
			}
		}		

		public BRoom CreateOneRoom (Poly2 contour, WallSegmentList segmentList)
		{
			if (contour == null)
			{
				throw new BaseArgumentNullException ("contour");
			}

			if (segmentList == null)
			{
				throw new BaseArgumentNullException ("segmentList");
			}

			// Open contours are rejected with a BaseException.
			if (!contour.Closed)
			{
				throw new BaseException ("contour must be closed");
			}

			BRoom room = new BRoom (Document, this, contour, segmentList);

			// is there a roomtext, rebind this:
			BRoomText roomText;
			// The first stored text of a removed room is reused and moved to the new room; a null
			// entry or an empty list gives a fresh text. Entries are taken from the front, so
			// texts go to new rooms in the order their rooms were removed.
			if (deletedRoomTexts != null)
			{
				if (deletedRoomTexts.Count > 0)
				{
					roomText = (BRoomText)deletedRoomTexts[0];
					if (roomText != null)
					{
						roomText.Parent = room;
					} 
					else
					{
					   roomText = new BRoomText (Document, room, Application.ActiveView, BRoom.RoomTextProperties);
					}
					deletedRoomTexts.RemoveAt(0);
				}
				else
				{
					roomText = new BRoomText (Document, room, Application.ActiveView, BRoom.RoomTextProperties);
				}
			}
			else
			{
				roomText = new BRoomText (Document, room, Application.ActiveView, BRoom.RoomTextProperties);
			}

			//Create a new Floor for every Room otherwise 
			//this will conduce to errors when intersecting walls
			room.OnNewRoomSet (currentFoil, false, segmentList);
			// The floor built by OnNewRoomSet is inserted into the current foil without undo,
			// before the room itself is registered.
			Document.Insert (room.Floor, currentFoil, Document.UndoMode.None);

			AddRoom (room, CurrentFoil, Document.UndoMode.None);
			// Walls whose segments reference the new room are rebuilt once the room is registered.
			UpdateWallSegmentsWithCurrentRoomRefs (room, segmentList);

			AECManagerEventArgs args = new AECManagerEventArgs (room, null);
			// Listeners are told once the room, floor and references are in place.
			AECManager.InvokeOneRoomCreated (args);

			return room;
		}

		/// <summary>
		/// Assigns a closed contour to an existing room or creates a new room for it.
		/// </summary>
		/// <param name="contour">closed room contour</param>
		/// <param name="segmentList">segments forming the contour</param>
		/// <returns>true if a room was found or created</returns>
		public bool AssignToRoom(Poly2 contour, WallSegmentList segmentList)
		{
			if (contour == null)
			{
				throw new BaseArgumentNullException("contour");
			}

			if (segmentList == null)
			{
				throw new BaseArgumentNullException("segmentList");
			}

			if (!contour.Closed)
			{
				throw new BaseException("contour must be closed");
			}

			// Find the Room or Create a New Room
			BRoom room = RoomFromContour(contour);
			// An existing room with the same points is reused; otherwise CreateOneRoom makes one,
			// and since that never yields null the method returns true unless an exception is
			// thrown.
			if (room == null)
			{
				room = CreateOneRoom(contour, segmentList);
			}

			if (room != null)
			{
				room.ConstructRoomFloor(segmentList);
				this.UpdateWallSegmentsWithCurrentRoomRefs(room, segmentList);

				BaseObjectCollList localWallList = new BaseObjectCollList();

				WallSegment itTempRoomBorderLines;
				foreach (WallSegment itTempRoomBorderLines_loopVariable in segmentList)
				{
					itTempRoomBorderLines = itTempRoomBorderLines_loopVariable;
					if (!localWallList.Contains(itTempRoomBorderLines.WallSide.Owner))
					{
						var index = localWallList.Add(itTempRoomBorderLines.WallSide.Owner);
					}
				}

				// Inner material IDs are rebuilt once for each distinct wall on the contour.
				foreach (BaseWall localWallListItem in localWallList)
				{
					localWallListItem.ReconstructInnerMatIDs();
				}

				// assign the material of the first wall segment to the room
				WallSegment worldWallSegment = segmentList[0];
				// The room takes the material of the first segment only when that segment's MatID
				// indexes into its wall's material list: with three materials, MatID 3 leaves the
				// room material unchanged.
				if (worldWallSegment.MatID < worldWallSegment.WallSide.Owner.Props.Materials.Count)
				{
					AECMaterial roomMat = (AECMaterial) worldWallSegment.WallSide.Owner.Props.Materials[worldWallSegment.MatID];
					room.SetInnerMat(roomMat);
				}
			}

			return (room != null);
		}

		/// <summary>
		/// links the wall segments of the rooms and the free wall segments of the foil
		/// and registers the intersected walls
		/// </summary>
		/// <param name="foil"></param>
		public void SetDependencies(BFoil foil)
		{
			// Rebuilds the Next and Previous links of the foil's wall segments. Each room's
			// segments are chained by end points: the successor is a segment starting where the
			// current one ends, and each chosen successor leaves the pool, while the first stays
			// so the walk can close the loop. Each link also registers the two walls as
			// intersecting. Unreferenced segments are then chained the same way.
			foreach (BRoom room in rooms)
			{
				WallSegmentList roomSegments = room.GetWallSegments (foil);
				if (roomSegments.Count == 0)
				{
					continue;
				}

				WallSegment segment = roomSegments[0];
				WallSegment firstSegment = segment;
				WallSegment nextSegment = NextContourWallSegment (segment, roomSegments);
				if (nextSegment != null)
				{
					roomSegments.Remove (nextSegment);
				}

				while (nextSegment != null && nextSegment != firstSegment)
				{
					segment.Next = nextSegment;
					nextSegment.Previous = segment;
					ConnectWalls (segment, nextSegment);

					segment = nextSegment;
					nextSegment = NextContourWallSegment (segment, roomSegments);
					if (nextSegment != null)
					{
						roomSegments.Remove (nextSegment);
					}
				}

				// After the loop the last pair is registered too, closing the room when
				// nextSegment returned to the first segment; ConnectWalls ignores a null
				// successor.
				ConnectWalls (segment, nextSegment);
			}

			WallSegmentList freeSegments = GetUnreferencedSegments (foil);
			if (freeSegments.Count == 0)
			{
				return;
			}

			do
			{
				WallSegment segment = freeSegments[0];
				WallSegment firstSegment = segment;
				WallSegment nextSegment = NextContourWallSegment (segment, freeSegments);
				if (nextSegment != null)
				{
					freeSegments.Remove (nextSegment);
				}

				// A free chain whose start has no successor ends the whole method, leaving the
				// remaining free segments unlinked.
				if (nextSegment == null)
				{
					return;
				}

				while (nextSegment != null && nextSegment != firstSegment)
				{
					segment.Next = nextSegment;
					nextSegment.Previous = segment;
					ConnectWalls (segment, nextSegment);

					segment = nextSegment;
					nextSegment = NextContourWallSegment (segment, freeSegments);
					if (nextSegment != null)
					{
						freeSegments.Remove (nextSegment);
					}
				}

				ConnectWalls (segment, nextSegment);
			}
			while (freeSegments.Count > 0);
		}

		public BRoom FindRoom(Poly2Ex roompoly)
		{
			try
			{
				if (roompoly == null)
				{
					return null;
				}

				// Only the first contour of roompoly is compared; errors are logged and give null.
				return CompareRoomsForAssociation (roompoly.Contours[0], rooms);
			}
			catch (Exception e)
			{
				Logging.Log (this, e.StackTrace, LoggingType.Error);
				return null;
			}
		}

		#endregion Methods
	
		#region IVolumeProvider Members

		/// <summary>
		/// Get the Volume, opt empty
		/// </summary>
		public double GetVolume (params object[] options)
		{
			// Volume of the story solid, 0 when there is no solid, it is empty or it fails the
			// integrity test.
			double vol = 0.0;

			// Get the Solid
			Solid tempSolid = CreateSolid();
			if (tempSolid != null)
			{
				if (!tempSolid.IsEmpty)
				{
					// Quick IntegrityTest
					if (tempSolid.IntegrityTest)
					{
						// Now Calc Vol
						vol = tempSolid.Volume();
					}
				}
			}

			return vol;
		}

		public VolumeResult GetVolumeResult (params object[] options) 
		{
			// The solid is passed on even when CreateSolid returned null.
			return FormulaCreator.CreateVolumeResult(CreateSolid());
		}

		#endregion

		#region IAreaProvider Member

		/// <summary>
		/// Get the Area of the outline contours, options are ignored
		/// </summary>
		/// <param name="options">not used</param>
		/// <returns>Area</returns>
		public double GetArea (params object[] options)
		{
			double resultArea = 0.0;

			// Sums the areas of all separate outlines; a story without rooms has no outlines and
			// an area of 0.
			Poly2List contours = GetOutlineContours();
			foreach (Poly2 contour in contours)
			{
				resultArea += contour.Area;
			}

			return resultArea;
		}

		public AreaResult GetAreaResult (params object[] options)
		{
			Poly3ExList poly3ExList = new Poly3ExList();
			foreach (Poly2 polyTemp in GetOutlineContours())
			{
				// Each outline is placed at the story level in 3D for the area formula.
				Poly3Ex poly3Ex = new Poly3Ex(new Poly3(polyTemp, Level));
				int index = poly3ExList.Add (poly3Ex);
			}

			return FormulaCreator.CreateAreaResult(poly3ExList);
		}

		#endregion

		#region ILengthProvider Member

		/// <summary>
		/// Get the perimeter of the outline contours
		/// </summary>
		/// <param name="options">not used</param>
		/// <returns></returns>
		public double GetLength (params object[] options)
		{
			double length = 0.0;
			// Sum of the perimeters of every outline, 0 when there are none.
			Poly2List contours = GetOutlineContours();
			foreach (Poly2 contour in contours)
			{
				length += contour.Length;
			}

			return length;
		}

		/// <summary>
		/// Return the exterior perimeter, ignore options, works only for one section!
		/// </summary>
		/// <param name="options"></param>
		/// <returns></returns>
		public LengthResult GetLengthResult (params object[] options)
		{
			Poly2List outlines = GetOutlineContours();
			// Only the first outline is used, an empty polygon when there is none, and its height
			// is the z of the story's transformation origin.
			Poly2 outline = (outlines.Count > 0) ? outlines[0] : new Poly2();
			return FormulaCreator.CreateLengthResult(new Poly3(outline, Transformation.Matrix.Origin.z));
		}

		#endregion

		#region ISerializable members
		/// <summary>
		/// Implements <see cref="ISerializable"/>
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public override void GetObjectData (SerializationInfo info, StreamingContext context)
		{
			// Writes the story's links as GUIDs: the BFoil entries of the group plus the foil
			// GUIDs still unresolved, the current foil and room (Guid.Empty when unset), the GUIDs
			// of all rooms, and the room numbers.
			base.GetObjectData (info, context);

			// The GUID lists are rebuilt from the live collections on each call, so they reflect
			// the state at save time.
			if (foilGuids == null)
			{
				foilGuids = new GuidCollList();
			}
			else
			{
				foilGuids.Clear();
			}

			//locate all foils

			foreach (BaseObject obj in foils.BaseObjectList)
			{
				if (obj is BFoil)
				{
					
					int idx = foilGuids.Add (obj.ObjectGuid);
				}
			}

			if (foilGuidsNotFound != null)
			{
				foilGuids.AddRange (foilGuidsNotFound);               
			}
			info.AddValue ("FoilGuids", foilGuids);
			info.AddValue ("CurrentFoilID", (currentFoil == null) ? Guid.Empty : currentFoil.ObjectGuid);

			if (roomGuids == null)
			{
				roomGuids = new GuidCollList();
			}

			roomGuids.Clear();
			foreach (BRoom room in rooms)
			{
				roomGuids.Add (room.ObjectGuid);
			}
			info.AddValue ("RoomGuids", roomGuids);
			info.AddValue ("CurrentRoomID", (currentRoom == null) ? System.Guid.Empty : currentRoom.ObjectGuid);
			info.AddValue ("RoomNumbers", roomNumbers);
		}

		#endregion ISerializable members

		#region Private Methods

		private void UpdateAutomaticCeiling (WallSegmentList segmentsVanished_Walls)
		{
			// Brings the automatic ceiling in line with the story: it is removed when the
			// properties turn automatic ceilings off or the computed contour has fewer than three
			// points, created when missing, and otherwise reshaped in place.
			BaseCeiling ceiling = GetCeiling();

			// delete ceiling if it is automatic and props say non-automatic:
			if (!Props.AutomaticCeiling)
			{
				if (ceiling != null)
				{
					Document.Remove (ceiling, Document.UndoMode.None);
				}
				return;
			}

			//fill global ceilingContour
			UpdateCeilingContour (segmentsVanished_Walls);

			//ignor ceiling if contour not usefull:
			if (ceilingContour == null || ceilingContour.PointCount <= 2)
			{
				if (ceiling != null)
				{
					Document.Remove (ceiling, Document.UndoMode.None);
				}
				return;
			}

			//if we had not the contour before, construct an automatic ceiling
			if (ceiling == null)
			{
				InsertCeiling();
				return;
			}

			// if we already had an automatic ceiling modify the ceiling contour:
			ceiling.Contour.CopyValuesFrom (this.ceilingContour);
			
			Vector3 position= ceiling.Transformation.ExtractTranslate();
			// The ceiling is placed at story level plus its relative level; its contour is kept
			// relative to its own origin, so the world contour is shifted by minus the origin's x
			// and y: with the origin at (5, 2), a corner at (5, 2) becomes (0, 0).
			position.z = Level + ceiling.CeilingProps.Level;
			
			// Move Contour to coordinate system of the ceiling
			ceiling.Contour.Translate(-position.x, -position.y);
			ceiling.Transformation.MoveTo(position);

			ceiling.ConstructSolidGeometry();
			
			// The changed ceiling is reported to AECManager after its solid is rebuilt.
			AECManager.ChangeElement (ceiling, false);                                        
		}

		/// <summary>
		/// set the rooms as reference of all wall segments lying on their contours
		/// </summary>
		private void UpdateRoomDependencies ()
		{
			// Points every wall segment of the story whose two end points both lie on a room's
			// contour at that room. Rooms are processed in list order, so a segment lying on the
			// contours of two rooms ends up pointing at the later room; segments matching no room
			// keep their previous reference.
			BaseObjectCollList allWalls = AECManager.GetEnvironment (Document).GetObjects (ObjectSearchScope.GivenObject, this, typeof(BaseWall));
			if (allWalls.Count == 0)
			{
				return;
			}

			foreach (BRoom room in rooms)
			{
				foreach (BaseObject obj in allWalls)
				{
					BaseWall wall = (BaseWall)obj;
					for	(int wallSide = 0; wallSide < 4; wallSide++)
					{
						foreach (WallSegment segment in wall.WallSides[wallSide].Segments)
						{
							if (!room.Contour.IsPointOfPoly(segment.p1, true)) continue;
							if (!room.Contour.IsPointOfPoly(segment.p2, true)) continue;
							segment.Reference = room;
						}
					}
				}
			}
		}

		/// <summary>
		/// Computes the level and height offsets and relocates the adjacent stories
		/// </summary>
		private bool ApplyProperties (StoryProperties props, bool fromModified)
		{
			// Example: current level 3.0 and height 2.8, target 3.5 and 2.8, gives offsetLevel 0.5
			// and offsetHeight 0; the building's RelocateAdjacentStories then decides whether the
			// change succeeds.
			offsetLevel = props.Level - this.Level;
			offsetHeight = props.Height - this.Height;

			// nothing changed
			if (Util.NearZero(offsetLevel) && Util.NearZero(offsetHeight))
			{
				// Unchanged level and height succeed without involving the building.
				return true;
			}

			bool enable = Document.DisableAllViewMans(ViewManEnableToggleFlags.NoUpdateView);

			try
			{
				//now move the brothers
				return this.Building.RelocateAdjacentStories(   this, offsetLevel, offsetHeight, fromModified);
			}
			finally
			{
				if (enable)
				{
					Document.EnableAllViewMans(true);
				}
			}
		}

		/// <summary>
		/// Apply the inner material of the rooms to their wall segments
		/// </summary>
		private void ApplyCurrentPropertiesToWalls (BaseWall setWall, bool isSpecial)
		{
			// Writes room materials onto the segments of each room: a segment takes the room's
			// inner material, or its own current inner material is applied again when the room has
			// none. With isSpecial set, segments of setWall are skipped.
			foreach (BRoom room in rooms)
			{
				foreach (WallSegment segment in room.GetWallSegments())
				{
					if (isSpecial && setWall != null)
					{
						if (setWall == segment.WallSide.Owner)
						{
							continue;
						}
					}

					if (room.InnerMat != null)
					{
						segment.SetInnerMat (room.InnerMat);
					}
					else
					{
						AECMaterial material = segment.GetInnerMat();
						if (material != null)
						{
							segment.SetInnerMat (material);
						}
					}
				}
			}
		}

		private void UpdateWallSegmentsWithCurrentRoomRefs (BRoom room, WallSegmentList list)
		{
			// Rebuilds the walls whose segments in list reference room, each once. Inner walls are
			// skipped, and an outer wall reached through its Right face gets its layout location
			// set to Left before the rebuild.
			BaseObjectCollList walls = new BaseObjectCollList();

			foreach (WallSegment segment in list )
			{
				if (segment.Reference != room)
				{
					continue;
				}

				BaseWall wall = segment.WallSide.Owner;

				if (!walls.Contains (wall))
				{
					if (wall.IsInnerWall())
					{
						continue;
					}
					else if (wall.IsOuterWall())
					{
						// build the outer wall within the borders of its outer segment
						if (segment.WallSide.Location == WallFaceLocation.Right)
						{
							wall.LayoutLocation = WallFaceLocation.Left;
						}
					}

					walls.Add (wall);
				}
			}

			bool enable = Document.DisableAllViewMans(ViewManEnableToggleFlags.NoUpdateView);

			try
			{
				foreach (BaseWall wall in walls)
				{
					// Walls with one layer or none are not rebuilt.
					if (wall.LayoutProps.Layers.Count <= 1)
					{
						continue;
					}

					Document.ViewManRemove (wall, false);
					wall.ConstructSolidGeometry();
					Document.ViewManInsert (wall, false);
				}
			}
			finally
			{
				if (enable)
				{
					Document.EnableAllViewMans(true);
				}
			}
		}

		/// <summary>
		/// store the rooms in the deleted list and remove them
		/// </summary>
		private void DeleteOverlappedRooms (RoomList overlappedRooms)
		{
			// Removes each given room and stores it and its text at the end of the deleted lists,
			// without clearing them.
			foreach (BRoom room in overlappedRooms)
			{
				BRoomText roomText = room.FindChildText();
				deletedRoomTexts.Add (roomText);
				deletedRooms.Add (room);
				this.RemoveRoom (room);
			}
		}

		private void DeleteOverlappedRooms (WallSegmentList list, ArrayList replaceSides, bool wallSideOrder)
		{
			// Removes the rooms referenced by segments in list and appends them to the deleted
			// lists, which are not cleared. With wallSideOrder set only segments of replaceSides
			// that are also in list are looked at, in the order of those sides; otherwise every
			// segment in list order. A room referenced by several segments is stored once, since
			// it has left rooms after the first removal.
			if (list == null)
			{
				throw new BaseArgumentNullException ("list");
			}

			if(replaceSides == null)
			{
				throw new BaseArgumentNullException ("replaceSides");
			}
			if (wallSideOrder)
			{
				foreach (WallSide wallSide in replaceSides)
				{
					foreach (WallSegment segment  in wallSide.Segments)
					{
						if (list.Contains (segment))
						{
							if (segment.Reference != null)
							{
								//store the rooms to the deleted list
								if (this.rooms.Contains ((BRoom) segment.Reference ))
								{
									BRoom room = segment.Reference as BRoom;
									if (room != null)
									{
										BRoomText text = room.FindChildText();
										deletedRoomTexts.Add (text);
										deletedRooms.Add (room);
										this.RemoveRoom (room);
									}
								} 
							}
						}
					}
				}
			}
			else
			{
				foreach	(WallSegment segment  in list)
				{
					if (segment.Reference != null)
					{
						//store the rooms to the deleted list
						if (this.rooms.Contains ((BRoom) segment.Reference ))
						{
							BRoom room = segment.Reference as BRoom;
							if (room != null)
							{
								BRoomText text = room.FindChildText();
								deletedRoomTexts.Add (text);
								deletedRooms.Add (room);
								this.RemoveRoom (room);
							}
						} 
					}
				}
			}
		}

		private void DeleteOverlappedRooms (WallSegmentList list, bool insertFirst)
		{
			// Same removal as the other overloads, but with insertFirst each room and text goes to
			// the front, so the last room found ends up first.
			if (list == null)
			{
				throw new BaseArgumentNullException ("list");
			}

			foreach (WallSegment segment in list)
			{
				if (segment.Reference != null)
				{
					//store the rooms to the deleted list
					if (this.rooms.Contains ((BRoom) segment.Reference))
					{
						BRoom room = segment.Reference as BRoom;
						if (room != null)
						{
							BRoomText text = room.FindChildText();
							if (insertFirst)
							{
								deletedRoomTexts.Insert (0, text);
								deletedRooms.Insert (0, room);
							}
							else
							{
								deletedRoomTexts.Add (text);
								deletedRooms.Add (room);
							}
							this.RemoveRoom (room);
						}
					}
				}
			}
		}

		private void RemoveOverlappedRooms (WallSegmentList list)
		{
			// Appends the removed rooms instead of putting them first.
			this.DeleteOverlappedRooms (list, false);
		}

		private void DeleteOverlappedRooms (WallSegmentList list)
		{
			// Clears the deleted lists, then removes every room referenced by a segment in list
			// and clears all those references. The automatic ceiling is updated after each segment
			// that references a room still in the story.
			if (list == null)
			{
				throw new BaseArgumentNullException ("list");
			}

			deletedRooms.Clear();
			deletedRoomTexts.Clear();

			foreach (WallSegment segment  in list)
			{
				if (segment.Reference != null)
				{
					//store the rooms to the deleted list
					if (this.rooms.Contains ((BRoom) segment.Reference))
					{
						BRoom room = segment.Reference as BRoom;
						if (room != null)
						{
							BRoomText text = room.FindChildText();
							deletedRoomTexts.Add (text);
							deletedRooms.Add (room);
							this.RemoveRoom (room);
						}

						UpdateAutomaticCeiling (list);
					} 
					segment.Reference = null;
				}
			}
		}

		/// <summary>
		/// transfer the floors and properties of the deleted rooms to the new rooms
		/// </summary>
		private void BuildContoursFromWallSegments ()
		{
			// nothing to restore
			if (deletedRooms.Count == 0)
			{
				// Hands the data of the rooms removed during the edit to the rooms created in it:
				// floors and claddings are copied by index, each new room then takes the property
				// data of the best-matching removed room, and duplicate room titles are
				// renumbered.
				return;
			}

			bool enable = Document.DisableAllViewMans(ViewManEnableToggleFlags.NoUpdateView);            
			try
			{
				int idx = 0;
                
				// to restore the room-association
				for (int i = 0; i < newRooms.Count; i++)
				{  
					// New room i takes the floor and cladding of removed room i; new rooms beyond
					// the number of removed ones take those of removed room 0, so with three new
					// and two removed rooms the third gets the first removed room's floor.
					if (i < deletedRooms.Count) 
					{
						idx = i; 
					}
					else
					{
						idx = 0;
					}

					if (newRooms[i].Floor != null)
					{
						newRooms[i].Document.ViewManRemove (newRooms[i].Floor, false);
						// Each floor and cladding leaves the views while it changes and is
						// reinserted afterwards.
						newRooms[i].Floor.SetPropsAndDataFromObject (deletedRooms[idx].Floor);
                    
						if (newRooms[i].Cladding != null)
						{
							newRooms[i].Document.ViewManRemove (newRooms[i].Cladding, false);
							newRooms[i].Cladding.CopyCladdingFrom (deletedRooms[idx].Cladding);
							newRooms[i].Cladding.ConstructSolidGeometry();
							newRooms[i].Document.ViewManInsert (newRooms[i].Cladding, false);
						}

						newRooms[i].Document.ViewManInsert (newRooms[i].Floor, false);
					}
				}

				// before delete them, check if this new contour is a known contour
				// if yes -> remove from list
				for (int i = 0; i < newRooms.Count; i++)
				{
					BRoom room;
			  
					int idxOfWhat = 0;

					// FindRoomInBRoomList returns an exact contour match or else the removed room
					// containing most of the new room's points; the chosen room is then removed
					// from the list, so each removed room hands its properties to one new room.
					room = FindRoomInBRoomList(newRooms[i]);
					if (room != null)
					{
						// order new rooms
						newRooms[i].UseSourcePropertyData(room);
						idxOfWhat = deletedRooms.IndexOf (room);
					}
					else
					{
						newRooms[i].UseSourcePropertyData(deletedRooms[0]);
					}
    
					deletedRooms.RemoveAt(idxOfWhat);

					// Once every removed room has been used, the remaining new rooms keep their
					// own property data.
					if (deletedRooms.Count == 0)
					{
						break;
					}
				}
				// Title renumbering runs after the property data has been copied.
				ModifyRoomDescription();
			}
			finally
			{
				if (enable)
				{
					Document.EnableAllViewMans(true);
				}
			}
		}

		/// <summary>
		/// Runs only when two rooms share a title. A title whose first five characters equal the
		/// room resource text plus a space and whose rest is a number is renamed to the room's
		/// own number, so "Room 7" becomes "Room 3" when that number is 3.
		/// </summary>
		private void ModifyRoomDescription()
		{
			// is the a overlapping room name?
			bool overlapped = false;
			// Any two rooms with equal titles under CompareTo trigger the renumbering pass over
			// all rooms.
			for (int i = 0; i < rooms.Count - 1; i++)
			{
				for (int j = i + 1; j < rooms.Count; j++)
				{
					if (rooms[i].DialogTitle.CompareTo (rooms[j].DialogTitle) == 0)
					{
						overlapped = true;
						break;
					}
				}
				if (overlapped)
				{
					break;
				}
			}

			if (overlapped == false)
			{
				return;
			}
			// yes -> modify the room name
			for (int i = 0; i < rooms.Count; i++)
			{
				//reconstruct the room-Description from the room numbers
				if (rooms[i].DialogTitle.Length < 5)
				{
					continue;
				}

				string sVormen = rooms[i].DialogTitle.Substring (0, 5);
				string vormen	     = ResourceHelper.GetString("YawlStrings.KEY_ROOM_LONG") + " ";

				if (sVormen.CompareTo (vormen) != 0)
				{
					continue;
				}

				string	nachVormen = null;
				// Titles of exactly five characters have no number part and are skipped.
				if (rooms[i].DialogTitle.Length >= 6)
				{
					nachVormen = rooms[i].DialogTitle.Substring (5, rooms[i].DialogTitle.Length - 5);
				}

				if (nachVormen == null)
				{
					continue;
				}

				int nr;
				try
				{
					// A rest that is not a number skips the room through the FormatException
					// handler.
					nr = System.Convert.ToInt32(nachVormen);
				}
				catch (System.FormatException )
				{
					continue;
				}

				// Titles whose number already equals the room number are left as they are.
				if (nr == (int)rooms[i].Number)
				{
					continue;
				}

				// The new title keeps the five-character prefix and appends the room number.
				rooms[i].Props.ObjectName = String.Format ("{0}{1}", sVormen, (int)rooms[i].Number);
			}
		}

		private BRoom FindRoomInBRoomList( BRoom room)
		{
			// Picks the removed room that best fits room: the first with the same points,
			// otherwise the one containing most of room's contour points. Ties keep the earlier
			// room, and when no point lies in any removed room the first removed room is returned;
			// null comes back only when there are no removed rooms.
			if (deletedRooms == null || deletedRooms.Count == 0)
			{
				return null;
			}

			int idut = 0;

			int idutcd = 0;
			int cd = 0;

			foreach (BRoom tres in deletedRooms)
			{
				if (room.Contour.AllPointsEqual (tres.Contour, true) )
				{
					return tres; 
				}
				else
				{
					// Example: a new room with four corners, three inside removed room B and one
					// inside removed room A, selects B.
					int cdt = 0;
					foreach (Vector2 vect in room.Contour.Points) 
					{
						if (tres.Contour.IsPointInside (vect, true, true))
						{
							cdt++;
						}
					}
    
					if (cdt > cd) 
					{
						idut = idutcd; 
						cd = cdt;
					}
    
					idutcd++;
				}
			}

			// the deleted room with the most points of the room inside
			return deletedRooms[idut];
		}

		private static bool ConstructRoomContour (BaseWall wall, int index, WallFaceLocation side, Poly2 poly, WallSegmentList segmentList)
		{
			// Traces the contour starting at segment index of the wall's Right or Left face; any
			// other face returns false. poly and segmentList are cleared first and hold the traced
			// contour on success.
			if (wall == null)
			{
				throw new BaseArgumentNullException ("wall");
			}

			if (poly == null)
			{
				throw new BaseArgumentNullException ("poly");
			}

			if (segmentList == null)
			{
				throw new BaseArgumentNullException ("segmentList");
			}

			poly.Points.Clear();
			segmentList.Clear();


			switch (side)
			{
				case WallFaceLocation.Right:
				case WallFaceLocation.Left:
					int sideIndex = (int)side;
					return ConstructRoomContour_Sweep (wall.WallSides[sideIndex].Segments[index], 
						poly, 
						segmentList);

				default:
					return false;
			}
		}

		private static bool ConstructRoomContour_Sweep (WallSegment startSegment, Poly2 outline, WallSegmentList walls)
		{
			// Walks the Next chain from startSegment and collects a closed outline: each segment
			// is added to walls, and its end point to the outline unless the segment is shorter
			// than 0.001. The walk succeeds when a segment ends at the start's start point or a
			// segment has the start's end points, and fails on a missing Next or a segment met
			// twice.
			outline.Points.Clear();
			walls.Clear();

			WallSegmentList listOfSegments = new WallSegmentList();

			//sweep the border of the room, if at the same place we have left the list => no contour
			WallSegment segment = startSegment;
			// segment keeps the starting segment while startSegment becomes the walking cursor.
			WallSegment nextSegment = startSegment.Next;

			// A start with no successor cannot close a contour.
			if (nextSegment == null)
			{
				return false;
			}

			do
			{
				walls.Add (startSegment);
				if (!Util.NearZero(startSegment.Length, 0.001))
				{
					outline.Points.Add (startSegment.p2);
				}

				// if we have found a solution, finish
				if (startSegment.p2.NearEqual (segment.p1))
				{
					break;
				} 

				startSegment = nextSegment;

				if (startSegment == null)
				{
					return false; // no success
				}

				nextSegment = startSegment.Next;
				if (nextSegment == null)
				{
					// No segment further, but no closed contour 
					return false;
				}

				// Forbid the traverse of one segment more than once
				if (listOfSegments.Contains (startSegment))
				{
					return false;
				}

				// The starting segment is never put in this list, so returning to it is not
				// treated as a repeat.
				listOfSegments.Add (startSegment);
                
				if (startSegment.p1.NearEqual (segment.p1) && startSegment.p2.NearEqual (segment.p2))
				{
					break;
				}
			} 
			while (startSegment != segment);

			// Two points or fewer enclose no area.
			if (outline.PointCount <= 2)
			{
				return false; // no success
			}

			// Divide-room-wall segments are taken out, which may leave too few points, hence the
			// second check.
			RemoveDivideRoomWallSegments (outline, walls);

			if (outline.PointCount <= 2)
			{
				return false; // no success
			}

			// the area on the right of every edge must lie inside the contour
			bool success = true;
			// Each edge is tested with a point 0.001 to the right of its midpoint; the contour
			// counts only if all such points lie inside, so a walk that keeps the enclosed area on
			// its right is accepted and the same loop walked the other way is rejected.
			outline.Closed = true;
			for (int i = 0; i < outline.PointCount; i++)
			{
				int next = i + 1;
				if (next >= outline.PointCount)
				{
					next = 0;
				}

				Vector2 normal = outline.Points[next].SubtractNormalized (outline.Points[i]).PerpendicularedRight();
				Vector2 testPoint = Vector2.MidPoint (outline.Points[i], outline.Points[next]).AddedToPoint (0.001, normal);

				if (!outline.IsPointInside (testPoint))
				{
					success = false;
					break;
				}
			}

			// A rejected contour leaves walls and outline empty.
			if (!success)
			{
				walls.Clear();
				outline.Points.Clear();
			}
			
			return success;
		}

		/// <summary>
		/// Contours that use a DividewallSegment:
		/// the segment following the first one has to be found and taken as the actual segment
		/// </summary>
		/// <param name="roomWalls"></param>
		/// <param name="first"></param>
		/// <returns></returns>
		private static WallSegment GetBigWall (BaseObjectCollList roomWalls, WallSegment first)
		{
			// Finds a segment starting where first ends, looking first on first's own wall side
			// and then on every side of the given walls; null when none exists.
			foreach (WallSegment seg in first.WallSide.Segments)
			{
				if (seg != first)
				{
					if (first.p2.NearEqual (seg.p1))
					{
						//the one we are looking for
						return seg;       
					}
				}
			}

			foreach (BaseWall wall in roomWalls)
			{
				for	(int wallside = 0; wallside < 4; wallside++)
				{
					foreach (WallSegment seg in wall.WallSides[wallside].Segments)
					{
						if (seg != first)
						{
							if (first.p2.NearEqual (seg.p1))
							{
								//the one we are looking for
								return seg;
							}
						}
					}
				}	
			}

			return null;
		}

		private static WallSegmentList CollRoomOutLineSegs (BaseWall wall)
		{
			// Collects the segments bounding the rooms referenced from the wall's side 0 and side
			// 2 faces. When the room can list its segments on the wall's foil that list is taken;
			// otherwise the chain of referenced segments is followed from the segment through Next
			// links.
			WallSegmentList res = new WallSegmentList();

			for (int wallSide = 0; wallSide < 4; wallSide += 2)
			{
				foreach(WallSegment segment in wall.WallSides[wallSide].Segments)
				{
					if (segment.Reference != null)
					{
						BRoom room = segment.Reference as BRoom;

						WallSegmentList list = null;
						if (room != null)
						{
							list = room.GetWallSegments (wall.Foil);
						}

						if (list != null)
						{
							if (list.Count > 0)
							{
								res.AddRange (list);
								continue;
							}
						}

						if (!res.Contains (segment))
						{
							int idx = res.Add (segment);
						}

						// follow the referenced segments
						WallSegment search = segment.Next;
						// The walk stops at a missing or unreferenced segment, at a segment
						// already collected, when it comes back to the start, or once a segment
						// ends where the start began; zero-length segments are stepped over
						// without being collected.
						while (search != null && search.Reference != null && search != segment)
						{
							if (search.p1.NearEqual (segment.p1) && search.p2.NearEqual (segment.p2))
							{
								break;
							}

							if (Util.NearZero(search.Length))
							{
								search = search.Next;
							}
							else 
							{
								if (res.Contains (search))
								{
									break;
								}

								int searchIdx = res.Add (search);

								if (search.p2.NearEqual (segment.p1))
								{
									break;
								}

								search = search.Next;
							}
						}
					}
				}
			}

			return res;
		}

		#region Associative- Overlapping
		private static WallSegment NeighborWallSegment (WallSegment startSegment)
		{
			// Finds the segment on the opposite face of the same wall: from each end of a Right or
			// Left segment a probe twice the wall thickness long is cast perpendicular to the
			// segment, and the first segment of the other face crossed within both lines by either
			// probe is returned. Front and Rear faces and misses give null. A wall 0.24 thick
			// gives probes 0.48 long.
			if (startSegment.WallSide.Location == WallFaceLocation.Front  
				|| startSegment.WallSide.Location == WallFaceLocation.Rear)
			{
				return null;
			}

			BaseWall Wall = startSegment.WallSide.Owner;
        
			//penetration of Contour
			Vector2 vekOuterWall = startSegment.p2.SubtractNormalized (startSegment.p1).Perpendiculared();

			//extended Wall Ends to get a neighbor
			Vector2 penetratedStartP = startSegment.p1.AddedToPoint ((Wall.Thickness*2), vekOuterWall);

			Vector2 penetratedEndP = startSegment.p2.AddedToPoint ((Wall.Thickness*2), vekOuterWall);

			// get the segment on the opposite side of the wall
			switch (startSegment.WallSide.Location)
			{
				case WallFaceLocation.Right:
				{
					//search the opposite segment on the left side of the wall
					foreach (WallSegment rightSegment in Wall.WallSides[(int)WallFaceLocation.Left].Segments)
					{
						Intersection2.LineIntersectionResult grzInRe = Intersection2.IntersectionTwoLines (
							startSegment.p1, 
							penetratedStartP, 
							rightSegment.p1, 
							rightSegment.p2);

						if (grzInRe.Hit)
						{
							if (grzInRe.Type == Intersection2.LineIntersectionType.InsideBoth)
							{
								return rightSegment;
							}
						}

						grzInRe = Intersection2.IntersectionTwoLines (
							startSegment.p2, 
							penetratedEndP, 
							rightSegment.p1, 
							rightSegment.p2);

						if (grzInRe.Hit)
						{
							if (grzInRe.Type == Intersection2.LineIntersectionType.InsideBoth)
							{
								return rightSegment;
							}
						}
					}
					break;
				}

				case WallFaceLocation.Left:
				{
					//search the opposite segment on the right side of the wall
					foreach (WallSegment leftSegment in Wall.WallSides[(int)WallFaceLocation.Right].Segments)
					{
						Intersection2.LineIntersectionResult grzInRe = Intersection2.IntersectionTwoLines (
							startSegment.p1, penetratedStartP, leftSegment.p1, leftSegment.p2);

						if (grzInRe.Hit)
						{
							if (grzInRe.Type == Intersection2.LineIntersectionType.InsideBoth)
							{
								return leftSegment;
							}
						}

						grzInRe = Intersection2.IntersectionTwoLines (
							startSegment.p2, penetratedEndP, leftSegment.p1, leftSegment.p2);

						if (grzInRe.Hit)
						{
							if (grzInRe.Type == Intersection2.LineIntersectionType.InsideBoth)
							{
								return leftSegment;
							}
						}
					}
					break;
				}
			}

			return null;
		}
		
		private static Poly2 MakeOuterParallel (ArrayList list, Poly2 o)
		{
			// Builds a contour whose edges are the edges of o shifted by the offsets in list, one
			// per edge in point order: each edge of non-zero length is moved parallel by its
			// offset, then neighbouring moved edges, including the last with the first, are
			// intersected to give the corners. Colinear and duplicate points are removed
			// afterwards.
			Poly2 poly = new Poly2();

			//parallel line of the wall segents
			Line2List nl = new Line2List();

			//make parallel lines to the contour edges
			for (int ind = 0; ind < o.PointCount; ind++)
			{
				int ntt = ind + 1;
				if (ntt >= o.PointCount)
				{
					ntt = 0;
				}

				Line2 n = new Line2 (o.Points[ind], o.Points[ntt]);

				if (!Util.NearZero(n.Length))
				{
					Line2 neln = n.CreateParallel ((double)list[ind]);
					int temp = nl.Add (neln);
				}
			}

			Line2List ntl = new Line2List();
			int nind = 0;

			foreach (Line2 neln in nl)
			{
				int nilist = nind - 1;
				// if necesary set the real previous 
				if (nilist < 0)
				{
					nilist = list.Count - 1;
				}

				if (neln.Length < Util.Abs ((double)list[nilist]))
				{
					int idx = ntl.Add (neln);
				}

				nind++;
			}

			// intersect the neighbouring parallel lines
			Vector2 point = new Vector2();

			// Edges that do not intersect add no corner.
			if (nl[0].IntersectLine (nl[nl.Count-1], 1e-10, point) != Line2.IntersectLineResult.None)
			{
				int nd = poly.Points.Add (new Vector2(point));
			}

			for (int ind = 0; ind < nl.Count - 1; ind++) 
			{
				if (nl[ind].IntersectLine (nl[ind+1], 1e-010, point) != Line2.IntersectLineResult.None)
				{
					int nd = poly.Points.Add (new Vector2(point));
				}
			}

			poly.Closed = true;

			//clean up - odd contours - only line
			poly.Points.RemoveColinearPoints (poly.Closed, 0.001);

			//Correction for doubled Points at the beginning and the end of the list 
			poly.RemoveDuplicates();

			return poly;
		}

		/// <summary>
		/// builds the closed outline between two opposite wall segments
		/// </summary>
		private static Poly2 MakeWallOutline (WallSegment startSegment, WallSegment nextSegment)
		{
			// Quadrilateral from the four end points in order start.p1, start.p2, next.p1,
			// next.p2; for two opposite faces running in opposite directions it traces the strip
			// of wall between them.
			Poly2 poly = new Poly2();

			poly.Points.Add (startSegment.p1);
			int idx2 = poly.Points.Add (startSegment.p2);
			int idx3 = poly.Points.Add (nextSegment.p1);
			int idx4 = poly.Points.Add (nextSegment.p2);
			poly.Closed = true;

			return poly;
		}

		private static WallSegment NextContourWallSegment ( WallSegment seg, WallSegmentList allWalls)
		{
			// The first segment in allWalls other than seg that starts where seg ends; list order
			// decides between several candidates, and null means none.
			foreach (WallSegment odd in allWalls)
			{
				if (odd == seg)
				{
					continue;
				}

				if (seg.p2.NearEqual (odd.p1))
				{
					return odd;
				}
			}

			return null;
		}

		/// <summary>
		/// registers the walls of two consecutive segments as intersected with each other
		/// </summary>
		private static void ConnectWalls (WallSegment segment, WallSegment nextSegment)
		{
			// Registers two walls meeting at consecutive segments as intersecting. For wall the
			// location is End when segment ends where its side 0 ends, Beginning when it ends
			// where its side 2 ends, Between otherwise; for nextWall it is Beginning at the start
			// of side 0, End at the start of side 2, Between otherwise. Segments of one wall, or a
			// null segment, register nothing.
			if (segment == null || nextSegment == null)
			{
				return;
			}

			BaseWall wall = segment.WallSide.Owner;
			BaseWall nextWall = nextSegment.WallSide.Owner;

			if (wall == nextWall)
			{
				return;
			}

			WallSegment lastRightSegment = wall.WallSides[0].Segments[wall.WallSides[0].Segments.Count - 1];
			WallSegment lastLeftSegment = wall.WallSides[2].Segments[wall.WallSides[2].Segments.Count - 1];
			WallSegment firstRightSegment = nextWall.WallSides[0].Segments[0];
			WallSegment firstLeftSegment = nextWall.WallSides[2].Segments[0];

			if (lastRightSegment.p2.NearEqual (segment.p2))
			{
				wall.AddToIntersectedWalls (nextWall, IntersectionLocation.End);
			}
			else if (lastLeftSegment.p2.NearEqual (segment.p2))
			{
				wall.AddToIntersectedWalls (nextWall, IntersectionLocation.Beginning);
			}
			else
			{
				wall.AddToIntersectedWalls (nextWall, IntersectionLocation.Between);
			}

			if (firstRightSegment.p1.NearEqual (nextSegment.p1))
			{
				nextWall.AddToIntersectedWalls (wall, IntersectionLocation.Beginning);
			}
			else if (firstLeftSegment.p1.NearEqual (nextSegment.p1))
			{
				nextWall.AddToIntersectedWalls (wall, IntersectionLocation.End);
			}
			else
			{
				nextWall.AddToIntersectedWalls (wall, IntersectionLocation.Between);
			}
		}
		#endregion Associative- Overlapping

		/// <summary>
		/// removes the segments of divide room walls from the contour and its segment list
		/// </summary>
		private static void RemoveDivideRoomWallSegments (Poly2 outline, WallSegmentList segments)
		{
			// Removes segments of DivideRoomWalls that lie next to another segment of the same
			// divide wall in the contour, wrapping around at both ends. Example: for segments A,
			// D1, D2, B with D1 and D2 on one divide wall, both are removed because each
			// neighbours the other.
			WallSegmentList removeSegments = new WallSegmentList();
			Poly2 reducedOutline = new Poly2();

			for (int i = 0; i < segments.Count; i++)
			{
				WallSegment segment = segments[i];
				BaseWall wall = segment.WallSide.Owner;

				if (!(wall is DivideRoomWall))
				{
					// The reduced outline is built from start points while the traced one used end
					// points, which gives the same corners of a closed contour; start points of
					// every divide-wall segment are left out, including those that stay in the
					// list.
					int pointIdx = reducedOutline.Points.Add (segment.p1);
				}
				else
				{
					int next = i + 1;
					if (next >= segments.Count)
					{
						next = 0;
					}

					int previous = i - 1;
					if (previous < 0)
					{
						previous = segments.Count - 1;
					}

					WallSegment nextSegment = segments[next];
					WallSegment previousSegment = segments[previous];
					BaseWall nextWall = nextSegment.WallSide.Owner;
					BaseWall previousWall = previousSegment.WallSide.Owner;

					if (previousSegment != null && previousWall == wall)
					{
						removeSegments.Add (segment);
					}

					if (nextSegment != null && nextWall == wall)
					{
						int removeIdx = removeSegments.Add (segment);
					}
				}
			}

			// The outline is replaced only when a segment was removed; otherwise it stays as
			// traced.
			if (removeSegments.Count > 0)
			{
				foreach (WallSegment segment in removeSegments)
				{
					segments.Remove (segment);
				}

				outline.Points.Clear();
				outline.CopyValuesFrom (reducedOutline);
			}
		}

		/// <summary>
		/// collects the wall segments of the foil without room reference
		/// </summary>
		private static WallSegmentList GetUnreferencedSegments (BFoil foil)
		{
			// Collects every segment of positive length on any face of the foil's walls that
			// points at no room.
			WallSegmentList res = new WallSegmentList();

			foreach (BaseObject obj in foil.BaseObjectList)
			{
				if (obj is BaseWall)
				{
					BaseWall wall = (BaseWall)obj;
					for (int wallSide = 0; wallSide < 4; wallSide++)
					{
						foreach (WallSegment segment in wall.WallSides[wallSide].Segments)
						{
							if (segment.Reference == null)
							{
								if (segment.p1.GetDistanceTo (segment.p2) > 0)
								{
									res.Add (segment);
								}
							}
						}
					}
				}
			}

			return res;
		}

		/// <summary>
		/// creates the default foil of the story
		/// </summary>
		private void CreateDefaultFoil()
		{
			// The default foil is named from the resource text, lies at the story level and is
			// inserted at document level with no parent foil and no undo entry; AddFoil then makes
			// it current.
			WorkingPlane plane = new WorkingPlane (ResourceHelper.GetString ("CyAEC.Model.BStory.DefaultFoilName"));
			plane.PlanePoint.z = Level;

			BFoilAEC foil = new BFoilAEC (Document, this, ResourceHelper.GetString ("CyAEC.Model.BStory.DefaultFoilName"), plane);
			Document.Insert (foil, (BFoil)null, Document.UndoMode.None);

			AddFoil (foil);
		}

		/// <summary>
		/// inserts a new automatic ceiling with the current ceiling contour
		/// </summary>
		private void InsertCeiling()
		{
			// Builds an automatic ceiling on the current foil from ceilingContour; without a
			// contour nothing happens.
			if (ceilingContour == null)
			{
				return;
			}

			// Ceiling and layout properties come from the application's stored defaults for
			// BaseCeiling, or are created and filled with defaults when none exist; materials are
			// created when a list is empty, and the thickness comes from the story's ceiling
			// preset.
			BaseCeilingProperties ceilingProps = Application.BaseProps.FindBaseProperties (typeof(BaseCeiling), 0, typeof(BaseCeilingProperties)) as BaseCeilingProperties;
			if (ceilingProps == null)
			{
				ceilingProps = new BaseCeilingProperties (true);
				ceilingProps.ReadDefaults (new CyDialogDefaultsEventArgs (ceilingProps, false));
			}

			if (ceilingProps.Materials.Count == 0)
			{
				ceilingProps.CreateDefaultMaterials();
			}

			ceilingProps.Thickness = Props.CeilingHeightPreset;

			BaseLayoutProperties layoutProps = Application.BaseProps.FindBaseProperties (typeof(BaseCeiling), 0, typeof(BaseLayoutProperties)) as BaseLayoutProperties;
			if (layoutProps == null)
			{
				layoutProps = new BaseLayoutProperties (typeof(BaseCeiling), 0, true);
				bool readDefaults = layoutProps.ReadDefaults (new CyDialogDefaultsEventArgs (layoutProps, false));
			}

			if (layoutProps.Materials.Count == 0)
			{
				layoutProps.CreateDefaultMaterials();
			}

			BasePropertiesCollList propsList = new BasePropertiesCollList();
			int ceilingIdx = propsList.Add (ceilingProps);
			int layoutIdx = propsList.Add (layoutProps);

			BaseCeiling ceiling = new BaseCeiling (Document, currentFoil, ceilingContour, this, propsList);
			Document.Insert (ceiling, currentFoil, Document.UndoMode.None);
		}

		/// <summary>
		/// offsets every edge of the contour by the bearing depth of the wall lying on it
		/// </summary>
		private Poly2 OffsetCeilingContour (Poly2 contour)
		{
			// Moves each edge of the contour by an offset taken from the first wall or divide-wall
			// segment that is parallel or antiparallel to the edge and overlaps it. Null or fewer
			// than three points give null.
			if (contour == null || contour.PointCount <= 2)
			{
				return null;
			}

			ArrayList offsets = new ArrayList();
			WallSegmentList segments = new WallSegmentList();

			BEnvironment env = AECManager.GetEnvironment (Document);
			BaseObjectCollList walls = env.GetObjects (ObjectSearchScope.GivenObject, this, typeof(BaseWall));
			BaseObjectCollList divideWalls = env.GetObjects (ObjectSearchScope.GivenObject, this, typeof(DivideRoomWall));
			walls.AddRange (divideWalls);

			foreach (BaseWall wall in walls)
			{
				segments.AddRange (wall.WallSides[0].Segments);
				segments.AddRange (wall.WallSides[1].Segments);
				segments.AddRange (wall.WallSides[2].Segments);
				segments.AddRange (wall.WallSides[3].Segments);
			}

			for (int i = 0; i < contour.PointCount; i++)
			{
				int next = i + 1;
				if (next >= contour.PointCount)
				{
					next = 0;
				}

				Vector2 start = contour.Points[i];
				Vector2 end = contour.Points[next];

				foreach (WallSegment segment in segments)
				{
					Vector2 segmentDir = segment.p2.SubtractNormalized (segment.p1);
					Vector2 edgeDir = end.SubtractNormalized (start);

					if (!segmentDir.NearEqual (edgeDir) && !segmentDir.NearEqual (edgeDir.Inverted()))
					{
						continue;
					}

					double offset = 0;
					BaseWall wall = segment.WallSide.Owner;
					// Divide walls give 0; another wall gives bearing depth minus thickness, but
					// minus the full thickness when the bearing depth exceeds it: thickness 0.3
					// with bearing depth 0.2 gives -0.1, with bearing depth 0.5 gives -0.3.
					if (!(wall is DivideRoomWall))
					{
						if (wall.Props.BearingDepth > wall.Thickness)
						{
							offset = -wall.Thickness;
						}
						else
						{
							offset = wall.Props.BearingDepth - wall.Thickness;
						}
					}

					// Segment and edge overlap when one lies within the other, or when an end of
					// one lies on the other while an end of the other lies on the first.
					bool p1OnEdge = segment.p1.OnLineSegment (start, end, true);
					bool p2OnEdge = segment.p2.OnLineSegment (start, end, true);
					bool startOnSegment = start.OnLineSegment (segment.p1, segment.p2, true);
					bool endOnSegment = end.OnLineSegment (segment.p1, segment.p2, true);

					// the segment and the edge overlap
					if ((p1OnEdge && p2OnEdge) ||
						(startOnSegment && endOnSegment) ||
						(p1OnEdge && (startOnSegment || endOnSegment)) ||
						(p2OnEdge && (startOnSegment || endOnSegment)) ||
						(startOnSegment && (p1OnEdge || p2OnEdge)) ||
						(endOnSegment && (p1OnEdge || p2OnEdge)))
					{
						int offsetIdx = offsets.Add (offset);
						break;
					}
				}
			}

			// MakeOuterParallel runs only when every edge found a wall; otherwise the contour is
			// returned unchanged.
			if (offsets.Count == contour.PointCount)
			{
				return MakeOuterParallel (offsets, contour);
			}

			return contour;
		}

		/// <summary>
		/// computes the ceiling contour from the outline of the story and its outside walls
		/// </summary>
		private void UpdateCeilingContour (WallSegmentList segmentsVanished_Walls)
		{
			// Computes ceilingContour from the story's first outline: it is joined with the
			// top-view shapes of walls lying completely outside, then with the strips of walls
			// whose faces partly bound rooms, cleaned and finally offset by the walls' bearing
			// depth. Walls in AdjustItselfOnly mode take part in neither union.
			if (ceilingContour != null)
			{
				ceilingContour.Points.Clear();
			}
			ceilingContour = null;

			// Only the first outline from GetOutlineContour is used; without one ceilingContour
			// stays null.
			Poly2 outline = GetOutlineContour();
			if (outline == null || outline.PointCount <= 2)
			{
				return;
			}

			BEnvironment env = AECManager.GetEnvironment (Document);
			// The BaseWall and DivideRoomWall queries are merged, so both kinds are looked at
			// below.
			BaseObjectCollList walls = env.GetObjects (ObjectSearchScope.GivenObject, this, typeof(BaseWall));
			BaseObjectCollList divideWalls = env.GetObjects (ObjectSearchScope.GivenObject, this, typeof(DivideRoomWall));
			walls.AddRange (divideWalls);

			// contours of the outside walls
			Poly2Ex wallContours = new Poly2Ex();
			foreach (BaseWall wall in walls)
			{
				if (wall.IntersectionMode != IntersectionMode.AdjustItselfOnly)
				{
					if (wall.IsCompleteOutside())
					{
						wallContours.AddContour (wall.TopViewEdgesIntersected);
					}
				}
			}

			Poly2Ex result;
			if (wallContours.ContourCount > 0)
			{
				result = new Poly2Ex (Poly2Clipper.Clip (Poly2Clipper.OperationType.Union, new Poly2Ex (outline), wallContours));
			}
			else
			{
				result = new Poly2Ex (outline);
			}

			if (result != null && result.ContourCount > 0)
			{
				foreach (Poly2 contour in result.Contours)
				{
					contour.Points.RemoveColinearPoints (true);
				}

				// outlines of the walls between the room segments
				WallSegmentList handledSegments = new WallSegmentList();
				// wallContours is emptied and reused for the wall strips.
				wallContours.Contours.Clear();

				foreach (BaseWall wall in walls)
				{
					if (wall.IntersectionMode == IntersectionMode.AdjustItselfOnly)
					{
						continue;
					}

					if (wall.IsCompleteOutside())
					{
						continue;
					}

					// A strip is added for a non-inside segment of a face that has at least one
					// inside segment, paired with its opposite segment when that one is not
					// inside; the shorter of the two starts the outline.
					for (int i = 0; i < wall.WallSides[0].Segments.Count; i++)
					{
						WallSegment segment = wall.WallSides[0].Segments[i];
						if (segment.IsInside)
						{
							continue;
						}

						bool hasInside = false;
						foreach (WallSegment sideSegment in wall.WallSides[0].Segments)
						{
							if (sideSegment.IsInside)
							{
								hasInside = true;
								break;
							}
						}

						if (!hasInside)
						{
							continue;
						}

						WallSegment neighbor = NeighborWallSegment (segment);
						if (neighbor == null || neighbor.IsInside)
						{
							continue;
						}

						// On side 0 a pair is skipped only when its shorter segment was handled
						// before; on side 2 both segments must be unhandled, and both are then
						// marked.
						if (segment.Length <= neighbor.Length)
						{
							if (!handledSegments.Contains (segment))
							{
								wallContours.AddContour (MakeWallOutline (segment, neighbor));
								int handledIdx = handledSegments.Add (segment);
							}
						}
						else if (!handledSegments.Contains (neighbor))
						{
							wallContours.AddContour (MakeWallOutline (neighbor, segment));
							int handledIdx = handledSegments.Add (neighbor);
						}
					}

					for (int i = 0; i < wall.WallSides[2].Segments.Count; i++)
					{
						WallSegment segment = wall.WallSides[2].Segments[i];
						if (segment.IsInside)
						{
							continue;
						}

						bool hasInside = false;
						foreach (WallSegment sideSegment in wall.WallSides[2].Segments)
						{
							if (sideSegment.IsInside)
							{
								hasInside = true;
								break;
							}
						}

						if (!hasInside)
						{
							continue;
						}

						WallSegment neighbor = NeighborWallSegment (segment);
						if (neighbor == null || neighbor.IsInside)
						{
							continue;
						}

						if (!handledSegments.Contains (segment) && !handledSegments.Contains (neighbor))
						{
							if (segment.Length <= neighbor.Length)
							{
								wallContours.AddContour (MakeWallOutline (segment, neighbor));
							}
							else
							{
								wallContours.AddContour (MakeWallOutline (neighbor, segment));
							}

							int segmentIdx = handledSegments.Add (segment);
							int neighborIdx = handledSegments.Add (neighbor);
						}
					}
				}
			}

			if (wallContours.ContourCount > 0 && result != null)
			{
				if (result.ContourCount > 0)
				{
					foreach (Poly2 contour in wallContours.Contours)
					{
						// Each strip takes the winding of the first result contour before the
						// second union.
						contour.Winding = result.Contours[0].Winding;
					}

					result = new Poly2Ex (Poly2Clipper.Clip (Poly2Clipper.OperationType.Union, result, wallContours));
				}
			}

			if (result != null && result.ContourCount > 0)
			{
				// When the union yields several contours only the first becomes the ceiling
				// contour; without a result the plain outline is used.
				ceilingContour = new Poly2 (result.Contours[0]);
			}
			else
			{
				ceilingContour = new Poly2 (outline);
			}

			// Duplicate and colinear points are removed before OffsetCeilingContour matches the
			// edges to walls.
			ceilingContour.RemoveDuplicates();
			ceilingContour.Points.RemoveColinearPoints (ceilingContour.Closed, 0.001);
			ceilingContour = OffsetCeilingContour (ceilingContour);
		}

		/// <summary>
		/// get the Solid
		/// </summary>
		/// <returns></returns>
		private Solid CreateSolid()
		{
			// Builds the story's solid: every outline is cleaned and swept from the story level up
			// by the story height, the prisms are united, and the solid of every roof in the
			// document is subtracted. Example: a 10 by 8 outline at level 3.0 with height 2.8
			// becomes a prism from z 3.0 to 5.8. With no outlines the result is null.
			Solid resultSolid = null;

			Poly2List outlines = GetOutlineContours();
			outlines.RemoveInvalidPolygons();
			outlines.RemoveUnnecessaryPoints();

			foreach (Poly2 outlinePart in outlines)
			{
				if (resultSolid == null)
				{
					resultSolid = new Solid();
					resultSolid.Sweep (new Poly3(outlinePart, this.Level), new Vector3(0, 0, this.Height));
				}
				else
				{
					Solid solidTemp = new Solid();
					solidTemp.Sweep (new Poly3(outlinePart, this.Level), new Vector3(0, 0, this.Height));
					resultSolid += solidTemp;
				}
			}

			SolidCollList roofSolids = new SolidCollList();

			// All roofs of the document are used, not only those of this story's building.
			BEnvironment env = AECManager.GetEnvironment(this.objectDocument);
			foreach (BaseObject roofObject in env.GetObjects (ObjectSearchScope.Document, null, 
					new ObjectTypeFilter (typeof(BaseRoof))))
			{
				// For mirrored roofs, we need to rebuild surfaces before
				// creating the search solid
				BaseRoof baseRoof = (BaseRoof)roofObject;
				if (baseRoof.Roof.Sections.Count < 1)
				{
					baseRoof.RebuildSurfaces();
				}
				
				// The roof solid above the cladding, built with the roof's cladding thickness, is
				// what gets subtracted.
				Solid roofSolid = baseRoof.GetRoofSolid (eRoofSolidTyp.AboveCladding, 
					baseRoof.RoofProps.CladdingProps.CladdingThickness, 
					false);

				if (roofSolid != null)
				{
					roofSolids.Add (roofSolid);
				}
			}

			if (resultSolid != null)
			{
				foreach (Solid currentRoofSolid in roofSolids)
				{
					resultSolid.Difference ((Solid)currentRoofSolid.Clone());
				}
			}

			return resultSolid;
		}

		#endregion Private Methods

		#region Helper classes

		/// <summary>
		/// Element stored in a segment's Tag by MeCalculateGroundPlan; it ties the segment to its
		/// wall side and wall, and a non-null Tag marks the segment as a possible start for a
		/// trace.
		/// </summary>
		internal class HlpElem
		{
			public WallSegment line;
			public WallSide wallSite;
			public BaseWall parentWall;

			public HlpElem (WallSegment setLine, WallSide setWallSide, BaseWall setWall)
			{
				line = setLine;
				wallSite = setWallSide;
				parentWall = setWall;
			}
		}

		/// <summary>
		/// A traced contour and the segments forming it, collected by MeCalculateGroundPlan before
		/// rooms are matched.
		/// </summary>
		internal class HlpSetting
		{
			public Poly2 Oupline;
			public WallSegmentList Segments;

			public HlpSetting (Poly2 setOutline, WallSegmentList setSegments)
			{
				Oupline = setOutline;
				Segments = setSegments;
			}
		}

		/// <summary>
		/// A room and the regions where it intersects a contour, used by CompareRoomsForAssociation
		/// to rate the match.
		/// </summary>
		internal class RoomPolylistPair
		{
			public Poly2List polyList;
			public BRoom room;

			public RoomPolylistPair (BRoom setRoom, Poly2List setPolyList)
			{
				polyList = setPolyList;
				room = setRoom;
			}
		}

		#endregion Helper classes
	}
}
