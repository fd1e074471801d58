/*
 * Models an apartment as a model node that groups rooms: the room list lives in its
 * ApartmentProperties, and HandleRooms keeps each room's back-reference to its apartment
 * consistent whenever the list is set at construction or changed by applied data. For
 * serialization the rooms are written as a list of guids, which OnReconstructReferences resolves
 * back to rooms through the document. Geometric operations are empty and IsMutableBy rejects every
 * modification.
 */
using System;

using Brivelin.CyAEC.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;

namespace Brivelin.CyAEC.Model
{
    [Serializable]
    public class BApartment : AECModelNode
    {
        /// <summary>
        /// Room guids written by GetObjectData and read by the deserialization constructor; they
        /// are only turned back into rooms in OnReconstructReferences.
        /// </summary>
        private GuidCollList roomGuids;

        /// <summary>
        /// Rooms assigned at the last HandleRooms or reconstruction, used to find rooms dropped
        /// from the list since then; not serialized, so it stays null until one of those runs.
        /// </summary>
        [NonSerialized]
        private RoomList handledRooms;

        public BApartment(Document doc, ApartmentProperties props, IAECModelNode parentNode) : base(doc, parentNode)
        {
            if ((props.ObjectName == null) || (props.ObjectName.Length == 0))
            {
                props.SetDefaultName();
            }

            objectProps.Add(props);

            // Must follow the Add above, since HandleRooms reads the room list through Props.
            this.HandleRooms();
        }

        /// <summary>
        /// Fields declared in this class are not set here, so a copy starts with handledRooms null
        /// and its first HandleRooms releases no earlier rooms.
        /// </summary>
        public BApartment(BApartment source)
            : base(source)
        {
        }

        protected BApartment(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        {
			this.roomGuids = (GuidCollList) info.GetValue("roomGuids", typeof(GuidCollList));
        }

        public override bool IsMutableBy(Modifications modification)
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

		public override object CloneUndo()
		{
			return new BApartment(this);
		}

        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();

            // Resolved rooms are merged into any existing list; guids that do not resolve to a
            // BRoom are skipped and duplicates are added once.
            if (this.Props.Rooms == null)
			{
				this.Props.Rooms = new RoomList();
			}
			foreach(System.Guid guid in this.roomGuids)
			{
				BaseObject obj = this.Document.FindBaseObjectByGuid(guid) as BaseObject;
				if (obj is BRoom)
				{
                    if (!this.Props.Rooms.Contains(obj as BRoom))
                    {
                        this.Props.Rooms.Add(obj as BRoom);
                    }
				}
			}
			// Only the snapshot is rebuilt here; room back-references are not reassigned.
			this.handledRooms = new RoomList();
			foreach (BRoom room in this.Props.Rooms)
			{
				this.handledRooms.Add(room);
			}
		}

		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch(nameCase)
			{
                case TypeNameCase.oneAccusative: return ResourceHelper.GetString("Apartment1Akk");
                case TypeNameCase.oneDative: return ResourceHelper.GetString("Apartment1Dat");
                case TypeNameCase.plural: return ResourceHelper.GetString("Apartments");

                default: return base.GetTypeName(nameCase);
			}
		}

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);

            HandleRooms();
        }

        /// <summary>
        /// Taken from the first room; 0 when there are no properties, no room list or an empty
        /// list.
        /// </summary>
        public override double Level
        {
            get
            {
                ApartmentProperties props = this.Props;
                if (props != null)
                {
                    if(props.Rooms != null)
                    {
                        if (props.Rooms.Count > 0)
                        {
                            return props.Rooms[0].Level;
                        }
                    }
                }

                return 0;
            }
        }

        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData (info, context);

            // Refilled from the current room list on every call so ids from an earlier
            // serialization are not kept.
            if (this.roomGuids == null)
            {
                this.roomGuids = new GuidCollList();
            }
            else
            {
                this.roomGuids.Clear();
            }
            foreach (BRoom room in this.Props.Rooms)
            {
                this.roomGuids.Add(room.ObjectGuid);
            }
            
            info.AddValue("roomGuids", this.roomGuids);
        }

       public override object Clone()
        {
            BApartment aptClone = new BApartment(this);

            // Unlike CloneUndo, which keeps the guid, a clone gets a new identity.
            aptClone.objectGuid = Guid.NewGuid();

            return aptClone;
        }

        private void HandleRooms()
        {
            if (this.handledRooms != null)
            {
                foreach (BRoom oldRoom in this.handledRooms)
                {
                    // The back-reference is cleared only if it still points here, so a room
                    // already claimed by another apartment keeps that claim.
                    if (!this.Props.Rooms.Contains(oldRoom) && oldRoom.Props.Apartment == this)
                    {
                        oldRoom.Props.Apartment = null;
                    }
                }
            }
            this.handledRooms = new RoomList();
            for (int i = 0; i < this.Props.Rooms.Count; i++)
            {
                BRoom room = this.Props.Rooms[i];
                this.handledRooms.Add(room);

                if (room.Props.Apartment != null)
                {
                    if (room.Props.Apartment != this)
                    {
                        // A room taken from another apartment leaves that apartment's list, but
                        // not its snapshot; if R moves from A to B, A's next HandleRooms sees R
                        // missing but pointing to B and leaves it alone.
                        room.Props.Apartment.Props.Rooms.Remove(room);
                    }
                }
                room.Props.Apartment = this;
            }
        }

        /// <summary>
        /// Gets the properties of the apartment
        /// </summary>
        public ApartmentProperties Props
        {
            get
            {
                // Found by type among the node's property objects; null when none of that type was
                // added.
                return this.objectProps.GetTypedObject(typeof(ApartmentProperties)) as ApartmentProperties;
            }
        }
    }
}
