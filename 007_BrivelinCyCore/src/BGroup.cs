using System;
using System.Data;
using System.Runtime.Serialization;
using System.Xml.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.Export;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore
{
	/// <summary>
	/// BGroup
	/// </summary>
	[Serializable]
	public class BGroup : BaseObject
	{
		#region Protected Members
		/// <summary>
		/// Name
		/// </summary>
		protected string groupName;
		/// <summary>
		/// BaseObjectsList
		/// </summary>
		protected BaseObjectCollList baseObjectList;
		#endregion

		#region Private Members
		/// <summary>
		/// Member guids are only held between loading and OnReconstructReferences, because the
		/// members cannot be resolved until the whole document is loaded.
		/// </summary>
		private GuidCollList objectGuids;
		private bool serializeObjectReferences = true;
		#endregion

		#region Constructors & Destructors
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="doc"></param>
		public BGroup(Document doc)
			: base(doc)
		{
			groupName = string.Empty;
			baseObjectList = new BaseObjectCollList();
			// The list rejects duplicates, so adding the same object twice leaves a single entry.
			baseObjectList.IsUnique = true;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="source"></param>
		public BGroup(BGroup source)
			: base(source)
		{
			groupName = source.groupName;
			serializeObjectReferences = source.serializeObjectReferences;
			// The copy gets its own list but shares the member objects with the source.
			baseObjectList = new BaseObjectCollList(source.baseObjectList);
			baseObjectList.IsUnique = true;
		}

		/// <summary>
		/// When serializeObjectReferences is false, the member list is not saved and starts empty
		/// after loading.
		/// </summary>
		internal BGroup(Document doc, bool serializeObjectReferences)
			: base(doc)
		{
			this.serializeObjectReferences = serializeObjectReferences;
			baseObjectList = new BaseObjectCollList();
			baseObjectList.IsUnique = true;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected BGroup(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			groupName = (string)info.GetValue("Name", typeof(string));
			serializeObjectReferences = (bool)info.GetValue("SerializeObjectReferences", typeof(bool));
			if (serializeObjectReferences)
			{
				objectGuids = (GuidCollList)info.GetValue("ObjectGuids", typeof(GuidCollList));
			}
			else
			{
				objectGuids = null;
			}

			baseObjectList = new BaseObjectCollList();
			baseObjectList.IsUnique = true;
		}
		#endregion

		#region IModify Members
		/// <summary>
		/// On modified
		/// </summary>
		/// <param name="eventArgs">Event args</param>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}
		/// <summary>
		/// Object is mutable by specified modification
		/// </summary>
		/// <param name="modification"></param>
		/// <returns></returns>
		public override bool IsMutableBy(Modifications modification)
		{
			// A group can only be copied or deleted as a whole; moving, rotating and similar edits
			// are applied to the member objects.
			if ((modification == Modifications.Copy) || (modification == Modifications.Delete))
				return true;

			return false;
		}

		/// <summary>
		/// OnAppliedData
		/// </summary>
		/// <param name="eventArgs"></param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
			GroupProperties props = GroupProps;
			if (props == null)
				return;
			groupName = props.ObjectName;
			// Applying the properties dialog also moves the members to the chosen level.
			props.MoveObjectsToLevel();
		}
		#endregion

		#region IMovable Members
		/// <summary>
		/// Move
		/// </summary>
		/// <param name="translation">Translation</param>
		/// <param name="createUndoEntry">Create UndoEntry / Enable UndoRedo</param>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			// done by component objects
		}
		#endregion

		#region IRotatable Members
		/// <summary>
		/// Rotate
		/// </summary>
		/// <param name="center"></param>
		/// <param name="axis"></param>
		/// <param name="angle"></param>
		/// <param name="createUndoEntry"></param>
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			// done by component objects
		}
		#endregion

		#region IMirrorable Members

		/// <summary>
		/// Mirror
		/// </summary>
		/// <param name="center"></param>
		/// <param name="axis"></param>
		/// <param name="createUndoEntry"></param>
		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
			// done by component objects
		}
		/// <summary>
		/// Mirror
		/// </summary>
		/// <param name="plane"></param>
		/// <param name="createUndoEntry"></param>
		public override void Mirror(Plane plane, bool createUndoEntry)
		{
			// done by component objects
		}
		#endregion

		#region ITransformable Members

		/// <summary>
		/// Transform
		/// </summary>
		/// <param name="matrix"></param>
		/// <param name="createUndoEntry"></param>
		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			// done by component objects
		}
		#endregion

		#region IRepresentation2D Members
		/// <summary>
		/// Insert 2D representation
		/// </summary>
		/// <param name="viewMan"></param>		
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			foreach (IBaseObject baseObject in baseObjectList)
			{
				BaseObject obj = baseObject as BaseObject;
				// Each member is tested on its own, so a group can be partly visible in a view.
				if (viewMan.IsObjectVisible(obj))
				{
					obj.Insert2DRep(viewMan);
				}
			}

		}
		#endregion

		#region IRepresentation3D Members
		/// <summary>
		/// Insert 3D representation
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			foreach (IBaseObject baseObject in baseObjectList)
			{
				BaseObject obj = baseObject as BaseObject;
				if (viewMan.IsObjectVisible(obj))
				{
					obj.Insert3DRep(viewMan);
				}
			}
		}

		/// <summary>
		/// Remove one representation
		/// </summary>
		/// <param name="viewMan">ViewMan</param>
		/// <param name="updateOnly">Remove (only) for update, retain internal object (stop delegating remove method if object has gridlist)</param>
		public override void RemoveRepresentation(ViewMan viewMan, bool updateOnly)
		{
			foreach (IBaseObject baseObject in baseObjectList)
			{
				((BaseObject)baseObject).RemoveRepresentation(viewMan, updateOnly);
			}
		}

		#endregion

		#region ICloneable Members
		/// <summary>
		/// Clone this object (UndoRedo)
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			BGroup cloneObject = new BGroup(this);
			return cloneObject;
		}
		/// <summary>
		/// Clone this object
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			BGroup cloneObject = new BGroup(this);
			cloneObject.objectGuid = Guid.NewGuid();

			return cloneObject;
		}
		#endregion

		#region ISerializable Members

		/// <summary>
		/// When deserializing.
		/// </summary>
		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();
			if (serializeObjectReferences)
			{		// Restore objects from document by guid
				if (objectGuids != null)
				{
					foreach (Guid objectGuid in objectGuids)
					{
						// Guids with no matching object in the document are skipped silently, so
						// the group may come back smaller than it was saved.
						IBaseObject obj = objectDocument.FindBaseObjectByGuid(objectGuid);
						if (obj != null)
						{
							// AddBaseObject also points each member back at this group.
							AddBaseObject(obj as BaseObject);
						}
					}
				}
			}
		}

		public override void OnDeserializationFinished()
		{
			base.OnDeserializationFinished();

			GroupProperties props = GroupProps;
			if (props == null)
				return;
			// InitialLevel needed for backwards compatibility
			props.InitializeLevel(Foil == null ? 0 : Foil.WorkingPlane.PlanePoint.z);

		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("Name", groupName);
			info.AddValue("SerializeObjectReferences", serializeObjectReferences);

			if (serializeObjectReferences)
			{
				// The guid list is rebuilt from the current members on every save, so it never
				// holds stale entries.
				if (objectGuids == null)
				{
					objectGuids = new GuidCollList();
				}
				else
				{
					objectGuids.Clear();
				}
				if (baseObjectList != null)
				{
					foreach (IBaseObject baseObject in baseObjectList)
					{
						objectGuids.Add(baseObject.ObjectGuid);
					}
				}
				info.AddValue("ObjectGuids", objectGuids);
			}
		}

		/// <summary>
		/// Is called when deserialization has finished
		/// </summary>
		/// <param name="sender">Sender instance</param>
		public override void OnDeserialization(object sender)
		{
			base.OnDeserialization(sender);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Name
		/// </summary>
		public virtual string Name
		{
			get
			{
				return groupName;
			}
			set
			{
				// Assigning null is ignored, so Name never becomes null through this setter.
				if (value != null)
				{
					groupName = value;
				}
			}
		}
		/// <summary>
		/// BaseObjects
		/// </summary>
		public virtual BaseObjectCollList BaseObjectList
		{
			get
			{
				return baseObjectList;
			}
		}

		/// <summary>
		/// GroupProperties
		/// </summary>
		public GroupProperties GroupProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(GroupProperties)) as GroupProperties;
			}
		}
		#endregion

		#region Members
		/// <summary>
		/// Add base object 
		/// </summary>
		/// <param name="baseObject">Baseobject to add</param>
		public virtual void AddBaseObject(BaseObject baseObject)
		{
			if (baseObject == null)
			{
				throw new BaseArgumentNullException("baseObject");
			}
			baseObjectList.Add(baseObject);
			// Adding a member moves its group reference to this group; removing a member does not
			// clear it.
			baseObject.ObjectGroup = this;
		}
		/// <summary>
		/// Remove object
		/// </summary>
		/// <param name="baseObject">Baseobject to remove</param>
		public virtual void RemoveBaseObject(BaseObject baseObject)
		{
			if (baseObject == null)
			{
				throw new BaseArgumentNullException("baseObject");
			}
			baseObjectList.Remove(baseObject);
		}
		#endregion

	}
}
