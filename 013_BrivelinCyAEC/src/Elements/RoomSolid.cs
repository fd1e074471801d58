using System;
using System.Runtime.Serialization;

using CAE = Brivelin.CyAEC.Elements;
using CAW = Brivelin.CyAEC.Elements.Wall;
using CMCol = Brivelin.CyMath.Collections;
using C = Brivelin.CyCore;
using CCatalog = Brivelin.CyCatalog;
using CS = Brivelin.CySolid;
using CSCol = Brivelin.CySolid.Collections;
using CM = Brivelin.CyMath;
using CMG2D = Brivelin.CyMath.Geo2D;
using CMG3D = Brivelin.CyMath.Geo3D;
using CU = Brivelin.PrilaZo;
using CG = Brivelin.CyGUI;
using CGB = Brivelin.CyGUI.Base;
using CVisu = Brivelin.MeltaBex;
using CVP = Brivelin.MeltaBex.Public;


namespace Brivelin.CyAEC.Elements{ using A = Brivelin.CyAEC;
	/// <summary>
	/// Solid volume built from the contour of a room.
	/// </summary>
	[Serializable]
	public class RoomSolid : AECElement
	{
		protected A.Model.BRoom parentRoom;
		protected Int32 matID;

		protected CS.Solid internalSolid;
		private Guid roomGuid;
		
		#region Initialisierung, Konstruktor
		public RoomSolid(C.Document doc, A.Model.BRoom room) : base(doc)
		{
			this.parentRoom = room;
			this.AddReferenceTo(room);
					
			// Each room solid has its own single material: a base material in a translucent green
			// tint.
			this.matID = visualizationMaterials.Add(CVP.SceneManager.CreateBaseMaterial());
         CVP.IMaterial mat = this.visualizationMaterials[matID];
			mat.BaseTexture = null;
			mat.BaseColor = new CVisu.Color4(0.0, 1.0, 0.0);
			mat.Transparency = 0.4;

			this.ConstructInternalSolid();

		}

		///<summary>
		///Clone constructor.
		///</summary>
		public RoomSolid(RoomSolid source) : base(source)
		{		
			this.matID = source.matID;
			this.parentRoom = source.parentRoom;
			this.roomGuid = source.roomGuid;
		}

		//Constructor for Serialization
		protected RoomSolid(SerializationInfo info, StreamingContext context):base(info, context)
		{
			// The parent room is stored only as its guid and resolved in OnReconstructReferences
			// once all objects exist.
			matID = (Int32)info.GetValue("matIndex", typeof(Int32));
			roomGuid = (Guid)info.GetValue("parentRoom", typeof(Guid));
		}
		#endregion

		#region Mutation and Undo Service
		public override Boolean IsMutableBy(C.Modifications modification)
		{
			// Room solids follow their room and are never edited directly.
			return false;
		}

		public override void Insert3DRep(C.ViewMan3D viewMan)
		{
			
		}

		public override Object CloneUndo()
		{
			return new RoomSolid(this);
		}
		#endregion
		
		#region AEElement Virtuals
		public override void ConstructSolidGeometry()
		{
			if(visualizationObject != null)
				this.DisposeVisualizationObject(false);

			this.ClearSolidGeometry();

			this.ConstructInternalSolid();
			// A copy goes into the solids list so that clipping against other solids does not
			// change internalSolid.
			Int32 slot = this.solids.Add((CS.Solid)this.internalSolid.Clone());
		}

		public override Boolean TransferToNewStory()
		{
			return false;
		}

		public override void OnNewStoryInserted(A.Model.BStory story, Double offset)
		{
			base.OnNewStoryInserted (story, offset);
		}

		public override void OnFoilLevelChanged(A.Model.BStory story, Double offset)
		{
			base.OnFoilLevelChanged (story, offset);
			this.ConstructSolidGeometry();
		}

		public override void OnStoryLevelChanged(A.Model.BStory story, Double offset)
		{
			base.OnStoryLevelChanged (story, offset);
			this.ConstructSolidGeometry();
		}

		public override void OnStoryHeightChanged(A.Model.BStory story, Double offset)
		{
			base.OnStoryHeightChanged (story, offset);
			this.ConstructSolidGeometry();
		}

		///<summary>
		///Restore the parent room reference after deserialization.
		///</summary>
		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences ();
			 // An empty guid, or one not found in the document, leaves the room unset.
			 if (roomGuid == Guid.Empty)
            this.parentRoom = null;
         else
            this.parentRoom = Document.FindBaseObjectByGuid(roomGuid) as A.Model.BRoom;
		}

		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry ();
		}

		///<summary>
		///Test if solid is clipped by an sloping roof.
		///Needed for correct visualization of solid roofs with funcional roof(s).
		///</summary>
		///<returns>True if clipped</returns>
		public Boolean IsClippedByRoof()
		{
			if (this.Solids == null || this.Solids.Count == 0)
				return false;

			foreach (CMG3D.Poly3Ex poly in this.Solids[0].FacesPolys())
			{
				CM.Plane poolyPlane = poly.GetPolygonPlane();
				// A face is counted as a roof cut when its normal points up but not straight up;
				// the flat top, with z = 1, does not count.
				if (poolyPlane.Normal.z > 0.0 && poolyPlane.Normal.z < 1.0)
					return true;
			}
			
			return false;
		}

		///<summary>
		///Subtracts the solids in the given SolidList from the element's solids.
		///</summary>
		///<param name="clipSolids">List of solids that are clipping the element's solid</param>
		public override void ClipAgainstSolids(CSCol.SolidCollList clipSolids)
		{
			if (clipSolids == null)
				throw new CU.BaseArgumentNullException(A.Base.ResourceAEC.strSolidsList);

			if (clipSolids.Count == 0)
				return;

			this.SubtractSolids(clipSolids);
		}
		#endregion

		#region Internal Mesh gereration Methods
		///<summary>
		///Creates the internal solid based on the room contour.
		///</summary>
		private void ConstructInternalSolid()
		{
			if(this.internalSolid != null)
				this.internalSolid.Dispose();

			CMCol.Poly3List polys = new CMCol.Poly3List();

			CMG2D.Poly2 contour = new CMG2D.Poly2();
         Double level = this.parentRoom.Level;
			// The box reaches a fixed 10.0 above the room level, so a roof clip has to cut it
			// down.
			Double highLevel = level + 10.0;
			
			contour.CopyValuesFrom(this.parentRoom.Contour);
			// The top face keeps the contour winding; the bottom face is reversed to CW so both
			// faces point outwards.
			polys.Add(new CMG3D.Poly3(contour, highLevel));

			contour.Winding = CM.Util.WindingRule.Clockwise;
			polys.Add(new CMG3D.Poly3(contour, level));
			
			for (Int32 i = 0; i < this.parentRoom.Contour.PointCount; i++)
			{
				// j wraps to 0 so the last side closes the contour between the last and the first
				// point.
				Int32 j = i + 1;
				if (j >= this.parentRoom.Contour.PointCount)
					j = 0;

				CMG3D.Poly3 wallSide = new CMG3D.Poly3();
				wallSide.Points.Add(new CM.Vector3(this.parentRoom.Contour.Points[i], level));
				Int32 s = wallSide.Points.Add(new CM.Vector3(this.parentRoom.Contour.Points[j], level));
				Int32 ss = wallSide.Points.Add(new CM.Vector3(this.parentRoom.Contour.Points[j], highLevel));
				wallSide.Points.Add(new CM.Vector3(this.parentRoom.Contour.Points[i], highLevel));

				Int32 k = polys.Add(wallSide);
			}

			this.internalSolid = new CS.Solid();
			this.internalSolid.Construct(polys, this.matID);

         CM.Vector3 start = new CM.Vector3(this.parentRoom.Contour.Points[0], level);
         CM.Vector3 end = new CM.Vector3(this.parentRoom.Contour.Points[this.parentRoom.Contour.PointCount - 1], level);
         // The texture frame runs from the first to the last contour point at the room level; this
         // needs at least one point.
         this.internalSolid.TextureMatrixInverted = CM.Matrix34.FromTwoPointsInvers(start, end);
		}
		#endregion

      #region BaseObject Virtuals
      /// <summary>
      /// Notification waiter.
      /// </summary>
      /// <param name="eventArgs">Represents part of the information about a single event</param>
      protected override void OnBaseObjectNotification(C.BaseObjectEventArgs eventArgs)
      {
         base.OnBaseObjectNotification(eventArgs);

         // Notifications are ignored while this object itself is being updated.
         if (this.updatingObject)
               return;

         if (eventArgs.Sender is A.Model.BRoom)
         {
            // When the user deletes the room, its solid is removed too, as an undoable step.
            if (eventArgs.Description == C.BaseObjectEventDescription.UserActionDeleted)
               this.Document.Remove(this, C.Document.UndoMode.CreateItem);
         }
      }
      #endregion

      #region BaseAECElement Methods
      public override Object Clone()
		{
			RoomSolid solid = new RoomSolid(this);
			solid.objectGuid = Guid.NewGuid();

			return solid;
		}
		#endregion

		#region Serialization
		///<summary>
		///Populates a SerializationInfo with the data needed to serialize the object.
		///</summary>
		///<param name="info">The SerializationInfo to populate with data.</param>
		///<param name="context">The destination for this serialization.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);

			info.AddValue("matIndex", this.matID);
			// The room guid is written for the reference; this requires a parent room to be set.
			info.AddValue("parentRoom", this.parentRoom.ObjectGuid);		
		}

		public override void OnDeserialization(object sender)
		{
			base.OnDeserialization (sender);
		}
		#endregion

		/// <summary>
		/// Volume on internal solids
		/// </summary>
		public Double Volume
		{
			get
			{
				Double vol = 0.0;
				foreach (CS.Solid solid in this.Solids)
					vol += solid.Volume();
				return vol;
			}
		}

		///<summary>
		///Getter, sets the private synthetic member parent. Watch out, setting this
		///member does not sets the parent. The parent just knows the child.
		///</summary>
		public A.Model.BRoom ParentRoom
		{
			get{return this.parentRoom;}
			// Null is ignored, so the parent room can be replaced but not cleared through this
			// setter.
			set{if(value != null)this.parentRoom = value;}
		}
		
		
		/// <summary>
		/// Getter for InternalSolid. If no internalSolid exists, a new one is constructed.
		/// </summary>
		public CS.Solid InternalSolid
		{
			get
			{
				if(this.internalSolid == null) 
					this.ConstructInternalSolid();
				return this.internalSolid;
			}
		}
	}
}
