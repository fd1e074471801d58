using System;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.Collections;

using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Model
{
	// class BEnvironment
	// Holds all buildings that form a project
	//
	[Serializable]
	public class BEnvironment : AECModelNode
	{
		private	BBuilding					currentBuilding;
		private	Guid						currentBuildingGuid;
		private	BuildingList				buildings;
		private	Brivelin.CyCore.Collections.GuidCollList	buildingGuids;

		private	BTerrain					terrain;
		private	Guid	terrainGuid;

		// constructor
		public BEnvironment(Document doc) : base(doc, null)
		{
			buildings		= new BuildingList();
			currentBuilding	= null;
		}

		// copy constructor
		public BEnvironment(BEnvironment source) : base(source)
		{
			// The list is copied but the building objects in it are shared with the source, and
			// the current building points at the source's building as well.
			buildings		= source.buildings.Copy();
			currentBuilding	= source.currentBuilding;

			terrain			= source.terrain != null ? (BTerrain)source.terrain.Clone() : null;
		}

		// deserialization constructor
		protected BEnvironment(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// Only GUIDs are read here; the building and terrain objects are resolved later in
			// OnReconstructReferences, once the document can look them up.
			currentBuildingGuid = (Guid)info.GetValue("curBuildingGuid",	typeof(Guid));
			buildingGuids		= (GuidCollList)info.GetValue("buildingGuids",	typeof(GuidCollList));
			currentBuilding		= null;

			terrainGuid			= (Guid)info.GetValue("terrainGuid",			typeof(Guid));
		}


		public override bool IsMutableBy(Brivelin.CyCore.Modifications modification)
		{
			return false;
		}


		public override void Move(Vector3 translation, bool createUndoEntry)
		{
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


		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
		}


		public override Object Clone()
		{
			BEnvironment	clone;

			clone = new BEnvironment(this);
			// Clone gets a fresh identity, while CloneUndo keeps the source GUID so an undo copy
			// still stands for the same object.
			clone.objectGuid = Guid.NewGuid();

			return (Object)clone;
		}


		public override Object CloneUndo()
		{
			return (Object)(new BEnvironment(this));
		}


		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();

			// A deserialized instance never runs the normal constructor, so the building list has
			// to be created here before the GUIDs are resolved.
			if (buildings == null)
			{
				buildings = new BuildingList();
			}

			// get buildings from document
			foreach (Guid guid in buildingGuids)
			{
				BaseObject	baseObj;

				baseObj = Document.FindBaseObjectByGuid(guid) as BaseObject;
				if (baseObj is BBuilding)
				{
					if (buildings.Contains(baseObj as BBuilding) == false)
					{
						buildings.Add(baseObj as BBuilding);
					}
				}
			}

			// if no buildings are present, add a new one
			if (buildings.Count == 0)
			{
				// create a new building
				AddBuilding();
				currentBuilding = buildings[0];
			}
			else
			{
				if (currentBuildingGuid == Guid.Empty)
				{
					currentBuilding = buildings[0];
				}
				else
				{
					// get the correct building
					foreach (BBuilding building in buildings)
					{
						if (building.ObjectGuid == currentBuildingGuid)
						{
							currentBuilding = building;
							break;
						}
					}
				}
			}

			// get terrain from document
			BaseObject	terrainObj	= Document.FindBaseObjectByGuid(terrainGuid) as BaseObject;
			if (terrainObj is BTerrain)
			{
				terrain			= (terrainObj as BTerrain);
			}
		}


		public override double Level 
		{
			get { return 0.0; }
		}


		// AddBuilding
		// adds a new building
		public void AddBuilding()
		{
			BBuilding	building;

			building = new BBuilding(Document, this);
			AddBuilding(building);
		}


		// AddBuilding
		public void AddBuilding(BBuilding building)
		{
			if (building == null)
			{
				throw new CyUtil.BaseArgumentNullException("building");
			}

			buildings.Add(building);

			// set a default name for this building if none is given
			if (building.Props.ObjectName == null || building.Props.ObjectName == "")
			{
				building.Props.ObjectName = String.Format("{0} {1:0}", ResourceHelper.GetString("CyAEC.BEnvironment.Building"), buildings.Count);
			}
			// Adding a building always makes it the current one.
			currentBuilding = building;
		}


		// RemoveBuilding
		// removes a building and adds a command in the document's undomanager
		public void RemoveBuilding(BBuilding building, Document.UndoMode undoMode)
		{
			// check parameters
			if (building == null)
			{
				throw new CyUtil.BaseArgumentNullException("building");
			}

			// open an undo entry in the document's undomanager
			if (undoMode == Document.UndoMode.None)
			{
				bool	ret;
				ret = Document.DocUndoManager.OpenEntry(UndoManager.UndoType.Model, ResourceHelper.GetString("CyAEC.BEnvironment.RemoveBuildingUndo"));
			}

			// remove all stories of the current building
			building.RemoveAllStories(undoMode);

			// remove building
			if (buildings.Contains(building) == false)
			{
				// This early return happens after an entry may have been opened above, so that
				// entry is closed here first.
				if (undoMode == Document.UndoMode.None)
				{
					Document.DocUndoManager.CloseEntry();
				}
				return;
			}

			buildings.Remove(building);

			Document.Remove(building, undoMode);

			// close undo entry
			if (undoMode == Document.UndoMode.None)
			{
				Document.DocUndoManager.CloseEntry();
			}

			// set another building current, if any:
			currentBuilding = null;
			if (buildings.Count > 0)
			{
				currentBuilding = buildings[0];
			}
		}


		// RemoveBuilding
		public void RemoveBuilding(BBuilding building)
		{
			RemoveBuilding(building, Document.UndoMode.None);
		}


		// GetObjects
		// Search for objects in an environment
		// - You can give a searchObject in searchScope of GivenObject
		// - You can give a filterType, the returned base objects in BaseObjectCollList will match this filterType
		public BaseObjectCollList GetObjects(ObjectSearchScope searchScope, BaseObject searchObject, System.Type filterType)
		{
			return GetObjects(searchScope, searchObject, filterType, false);
		}


		// GetObjects
		// Search for objects in an environment
		// - More variations with checkBaseTypes (if a given filterType is a subclass to a baseclass, all types of classes derived from this baseclass will be returned)
		public BaseObjectCollList GetObjects(ObjectSearchScope searchScope, BaseObject searchObject, System.Type filterType, bool checkBaseTypes)
		{
			ObjectTypeFilter filter = null;

			if (filterType != null)
			{
				filter = new ObjectTypeFilter(filterType);
				filter.CheckBaseTypes = checkBaseTypes;
			}

			return GetObjects(searchScope, searchObject, filter);
		}

		public BaseObjectCollList GetObjects(ObjectSearchScope searchScope, BaseObject searchObject, ObjectTypeFilter filter)
		{
			BaseObjectCollList objects		= new BaseObjectCollList();

			Brivelin.CyCore.Document		searchDoc;
			BEnvironment					searchEnv;
			BBuilding						searchBuilding;
			BStory							searchStory;
			BRoom							searchRoom;
			BFoil							searchFoil;

			// determine search scope
			searchDoc		= null;
			searchEnv		= null;
			searchBuilding	= null;
			searchStory		= null;
			searchRoom		= null;
			searchFoil		= null;
			switch (searchScope)
			{
				case ObjectSearchScope.Document:
					searchDoc		= Document;
					break;
				case ObjectSearchScope.Environment:
					searchEnv		= this;
					break;
				case ObjectSearchScope.CurrentBuilding:
					searchBuilding	= CurrentBuilding;
					break;
				case ObjectSearchScope.CurrentStory:
					// CurrentStory and CurrentFoil search nothing when there is no current
					// building.
					searchStory		= CurrentBuilding != null ? CurrentBuilding.CurrentStory : null;
					break;
				case  ObjectSearchScope.CurrentFoil:
					searchFoil		= CurrentBuilding != null ? CurrentBuilding.CurrentStory.CurrentFoil : null;
					break;
				case  ObjectSearchScope.GivenObject:
					if (searchObject == null)
					{
						searchDoc		= Document;
					}
					if (searchObject is BEnvironment)
					{
						searchEnv		= searchObject as BEnvironment;
					}
					if (searchObject is BBuilding)
					{
						searchBuilding	= searchObject as BBuilding;
					}
					if (searchObject is BStory)
					{
						searchStory		= searchObject as BStory;
					}
					if (searchObject is BRoom)
					{
						searchRoom		= searchObject as BRoom;
					}
					if (searchObject is BFoil)
					{
						searchFoil		= searchObject as BFoil;
					}
					break;
			}

			// get objects from document
			if (searchDoc != null)
			{
				// The document scope scans only the foils at top level of the document group, not
				// objects placed directly there.
				foreach (BaseObject baseObj in searchDoc.DocumentGroup.BaseObjectList)
				{
					if (baseObj is BFoil)
					{
						RecurseObjects(baseObj as BFoil, filter, ref objects);
					}
				}
			}


			// get objects from environment
			if (searchEnv != null)
			{
				// loop all buildings
				foreach (BBuilding building in searchEnv.Buildings)
				{
					// loop all stories
					foreach (BStory story in building.Stories)
					{
						// loop all objects and their children and add them to the list
						foreach (BaseObject baseObj in story.Foils.BaseObjectList)
						{
							// The cast yields null for an entry that is not a BFoil, and
							// RecurseObjects does not accept a null foil.
							RecurseObjects(baseObj as BFoil, filter, ref objects);
						}
					}
				}
			}


			// get objects from building
			if (searchBuilding != null)
			{
				// loop all stories
				foreach (BStory story in searchBuilding.Stories)
				{
					// loop all objects and their children and add them to the list
					foreach (BaseObject baseObj in story.Foils.BaseObjectList)
					{
						RecurseObjects(baseObj as BFoil, filter, ref objects);
					}
				}
			}

			
			// get objects from story
			if (searchStory != null)
			{
				// loop all objects and their children and add them to the list
				foreach (BaseObject baseObj in searchStory.Foils.BaseObjectList)
				{
					RecurseObjects(baseObj as BFoil, filter, ref objects);
				}
			}

			
			// get objects from room
			if (searchRoom != null)
			{
				// copy all objects that are attached (if they match the filter)
				BaseObjectCollList	attached	= new BaseObjectCollList();
				BStory				story		= searchRoom.Story;
				if (story != null)
				{
					foreach (BaseObject baseObj in story.Foils.BaseObjectList)
					{
						RecurseObjects(baseObj as BFoil, filter, ref attached);
					}
				}

				// check top view 2D
				ViewMan2D	viewManTopView	= objectDocument.GetViewManTopView();
				if (viewManTopView == null) 
				{
					// Without a top view there is no geometry to test, so every filtered object of
					// the story is returned, not just those in the room.
					return attached;
				}

				// now check the copy of all objects, if they are inside the room and add them to the list
				BaseObjectCollList	walls	= searchRoom.GetWalls();
				foreach (IBaseObject baseObj in attached)
				{
						// we  need to check walls first
					if (baseObj is BaseWall)
					{
							// exclude walls
						if (walls.Contains(baseObj))
						{
							continue;
						}
					}

					Poly2	poly2	= baseObj.GetPoly2D(viewManTopView);
					if (poly2 == null) continue;
					if (poly2.IsValid == false) continue;

					if (searchRoom.Contour.IsAnyPointInside(poly2))
					{
						objects.Add(baseObj);
					}
				}
			}
			
			// get objects from foil
			if (searchFoil != null)
			{
				RecurseObjects(searchFoil, filter, ref objects);
			}

			return objects;
		}

		public BaseObject GetObjectAtPos(ObjectSearchScope searchScope, BaseObject searchObject, System.Type filterType, Vector2 topViewPosition)
		{
			ObjectTypeFilter filter = null;

			if (filterType != null)
			{
				filter = new ObjectTypeFilter(filterType);
				filter.CheckBaseTypes = false;
			}
			
			return GetObjectAtPos(searchScope, searchObject, filter, topViewPosition);
		}

		public BaseObject GetObjectAtPos(ObjectSearchScope searchScope, BaseObject searchObject, ObjectTypeFilter filter, Vector2 topViewPosition)
		{
			BaseObjectCollList objects = GetObjects(searchScope, searchObject, filter);

			if (objects.Count == 0)
			{
				return null;
			}
			
			ViewMan2D	viewManTopView	= objectDocument.GetViewManTopView();
			if (viewManTopView == null) 
			{
				return null;
			}

			foreach (BaseObject obj in objects)
			{
				Poly2	poly2	= obj.GetPoly2D(viewManTopView);
				if (poly2 == null) continue;

				// The first hit in search order wins; there is no ranking by size or depth when
				// outlines overlap.
				if (poly2.IsPointInside(topViewPosition, true, true) == true)
				{
					return obj;
				}
			}
			
			return null;
		}

		// properties
		public BuildingList Buildings
		{
			get { return buildings; }
		}


		// get/set CurrentBuilding
		public BBuilding CurrentBuilding 
		{
			get { return currentBuilding; }
			set { currentBuilding = value; }
		}


		// get/set Terrain
		public BTerrain Terrain 
		{
			get { return terrain; }
			set { terrain = value; }
		}


		// A terrain element or shaper inserted or removed: the terrain object is built again with
		// (or without) it.
		internal void SetTerrainObject(Brivelin.CyCore.BaseObject element)
		{
			if (terrain != null && terrain.TerrainObject != null)
				terrain.TerrainObject.Rebuild(false);
		}

		internal void ClearTerrainObject(Brivelin.CyCore.BaseObject element)
		{
			SetTerrainObject(element);
		}


		// get/set RebuildMode: the AEC manager's updates keep it and set it back when they are done
		public bool RebuildMode { get; set; }


		// get/set ChangedStory: the storey the last change was made on (none after a full clipping update)
		public BStory ChangedStory { get; set; }


		// GetObjectData
		// Serialization method
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			// Buildings and terrain are saved as GUID references only; the objects themselves are
			// serialized by the document.
			info.AddValue("curBuildingGuid", currentBuilding != null ? currentBuilding.ObjectGuid : Guid.Empty);
			if (buildingGuids == null)
			{
				buildingGuids = new GuidCollList();
			}

			buildingGuids.Clear();
			foreach (BBuilding building in buildings)
			{
				buildingGuids.Add(building.ObjectGuid);
			}
			info.AddValue("buildingGuids", buildingGuids);

			info.AddValue("terrainGuid", terrain != null ? terrain.ObjectGuid : Guid.Empty);
		}


		/// <summary>
		/// This takes only the direct children of the foil; nested objects are not visited despite
		/// the name.
		/// </summary>
		private void RecurseObjects(BFoil foil, ObjectTypeFilter filter, ref BaseObjectCollList objects)
		{
			foreach (BaseObject baseObj in foil.BaseObjectList)
			{
				if (filter != null)
				{
					if (filter.Matches(baseObj) == true)
					{
						objects.Add(baseObj);
					}
				}
				else
				{
					objects.Add(baseObj);
				}
			}
		}
	}
}
