#region Using Directives

using System;
using System.Collections;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex.Public;
using Brivelin.CySolid;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.InternalCladding;
using WindingRule = Brivelin.CyMath.Util.WindingRule;

#endregion

namespace Brivelin.CyAEC.Elements
{
	#region Class BaseInternalCladding

	/// <summary>
	/// Cladding element that follows a room's contour and builds one extruded solid from the room
	/// level up to 5 units above the story height.
	/// </summary>
	[Serializable]
	public class BaseInternalCladding : AECElement
	{
		#region Members

		/// <summary>
		/// Referenced room
		/// </summary>
		private BRoom room;

		/// <summary>
		/// Guid of referenced room (used while deserializing)
		/// </summary>
		private readonly Guid roomGuid;

		/// <summary>
		/// Parent dialog object
		/// </summary>
		private Brivelin.CyGUI.Base.ICyDialogObject parentDialogObject;

		#endregion

		#region Constructor/Destructor

		/// <summary>
		/// Only properties whose base type is exactly BaseInternalCladding with sub type 0 are
		/// cloned into objectProps; every other entry in propsList is ignored.
		/// </summary>
		public BaseInternalCladding(Document doc, BFoil foil, IAECModelNode parentNode, IList propsList)
			: base(doc)
		{
			//	Attach appropriate object properties
			Type baseType = typeof(BaseInternalCladding);
			foreach (object o in propsList) {
				object myObjProp = o as BaseProperties;
				if (myObjProp != null) {
					BaseProperties props = (BaseProperties)myObjProp;
					if (props.BaseObjectType == baseType) {
						switch (props.BaseObjectSubType) {
							case 0:
								objectProps.Add((BaseProperties)((CyDialogData)props).Clone());
								break;
						}
					}
				}
			}

			//	Lookup created hosting element if this is an element hosted by another
			room = parentNode as BRoom;
			// When the parent node is not a BRoom, room stays null, and the methods below that
			// read room.Level, room.Story or room.Contour will then fail.
			if (room != null)
				AddReferenceTo(room);

			// Take care about the Materials
			CladdingProps.Materials.CloneOrInstantiateVisuMaterials();

			// Update Visualization Materials
			CladdingProps.Material.UpdateVisuMaterials(visualizationMaterials);
		}

		/// <summary>
		/// Copy Constructor
		/// </summary>
		/// <param name="source">Source object to copy values from</param>
		public BaseInternalCladding(BaseInternalCladding source)
			: base(source)
		{
			// The room reference is shared with the source, not copied, so a clone still points at
			// the same BRoom.
			room = source.Room;
			parentDialogObject = source.parentDialogObject;
		}

		/// <summary>
		/// Serialization constructor
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamContext</param>
		protected BaseInternalCladding(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Only the room's Guid is read here; the BRoom itself is looked up again in
			// OnReconstructReferences once every object exists.
			roomGuid = (Guid)info.GetValue("Room", typeof(Guid));
		}

		#endregion

		#region Overriden methods

		/// <summary>
		/// Returns false for every kind of modification.
		/// </summary>
		public override bool IsMutableBy(Modifications modification)
		{
			return false;
		}

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);

			// Take care about the Materials
			CladdingProps.Materials.UpdateVisuMaterials(visualizationMaterials);

			// Without a dialog change reason the element is rebuilt in full, the story preset
			// takes this thickness, and the AEC manager recomputes openings, so a room must be
			// set.
			if (eventArgs == null || eventArgs.EventArgs == null) {
				ConstructSolidGeometry();
				visualizationObject = CreateVisualizationObject();

				// adjust story thickness preset
				room.Story.Props.CladdingThicknessPreset = Thickness;

				// handling of cladding and room openings
				AECManager.ChangeElement(this, false);
			}
			else {
				// Geometry changes rebuild the solid and the scene node, appearance changes only
				// refresh the scene node, and any other reason changes nothing here.
				switch (eventArgs.EventArgs.Reason) {
					case DialogChangeReason.Geometry:
						ConstructSolidGeometry();
						visualizationObject = CreateVisualizationObject();
						break;
					case DialogChangeReason.Appearance:
						UpdateVisualizationObject();
						break;
				}
			}
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// Nothing is drawn until ConstructSolidGeometry has produced a solid.
			if (solids == null || solids.Count == 0)
				return;

			// In 2D the cladding appears only in section views, with default lines and no fill.
			if ((viewMan is ViewManSection)) {
				InsertSolid2DRep(viewMan, LineProperties.Default, FillProperties.Empty);
			}
		}

        public override void Insert3DRep(ViewMan3D viewMan)
        {
            if (solids == null || solids.Count == 0)
                return;

            base.Insert3DRep(viewMan);
        }

		/// <summary>
		/// Returns outer boundaries
		/// </summary>
		/// <param name="viewMan">ViewManTopView</param>
		/// <returns>Outer boundaries</returns>
		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			// In the top view the outline is a clone of the room contour, so callers cannot change
			// the room's own polygon.
			if ((viewMan is ViewManTopView)) {
                if (room != null)
                    if (room.Contour != null)
                        return (Poly2)room.Contour.Clone();
			}

			return base.GetPoly2D(viewMan);
		}

		public override bool IsHandledByAECManagerIntersection()
		{
			return true;
		}

		/// <summary>
		/// Transfer object to new story.
		/// </summary>
		/// <returns></returns>
		public override bool TransferToNewStory()
		{
			// Returns false, so the cladding is not transferred to a new story.
			return false;
		}

		/// <summary>
		/// Clone
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			BaseInternalCladding newObj = new BaseInternalCladding(this);
			// A user clone gets a fresh Guid so it counts as a separate object in the document.
			newObj.objectGuid = Guid.NewGuid();
			return newObj;
		}

		/// <summary>
		/// CloneUndo
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
            // The undo copy keeps the same Guid so undo can match it to the original.
            return new BaseInternalCladding(this);
		}

		/// <summary>
		/// Handle notifications of referenced objects.
		/// </summary>
		/// <param name="eventArgs"></param>
		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification(eventArgs);

			// Notifications that arrive while this object is updating itself are ignored.
			if (updatingObject)
				return;

            if (eventArgs.Sender is BRoom) {
                if (eventArgs.Description == BaseObjectEventDescription.Deleted) {
                    // A deleted room removes the cladding with NoUndo, and no openings are checked
                    // after that.
                    Document.Remove(this, Document.UndoMode.None);
                    return;
                }
            }

			// Only notifications from one of this element's openings are handled; all others are
			// ignored.
			foreach (object opening in Openings) {
				if (opening == eventArgs.Sender) {
					switch (eventArgs.Description) {
						// Ignore these
						case BaseObjectEventDescription.Moved:
						// These cases only leave the switch, and the loop goes on with the next
						// opening.
						case BaseObjectEventDescription.Updated:
						case BaseObjectEventDescription.ValueViewUpdated:
						case BaseObjectEventDescription.ViewViewAttached:
						case BaseObjectEventDescription.ViewViewDetached:
							break;

						// These cases leave the method at once.
						case BaseObjectEventDescription.AttributeUpdated:
						case BaseObjectEventDescription.Undefined:
						case BaseObjectEventDescription.ReferencedValueUpdated:
						case BaseObjectEventDescription.Rotated:
						case BaseObjectEventDescription.Resized:
							return;

						case BaseObjectEventDescription.Deleted:
						// A deleted opening, or a deleted view of one, removes this element's view
						// representation.
						case BaseObjectEventDescription.ViewDeleted:
							Document.ViewManRemove(this, true);
							return;
					}
				}
			}
		}

		/// <summary>
		/// Provide additional object react actions.
		/// </summary>
		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();

			// find room
			room = null;
			// An empty Guid means no room was referenced when the element was saved.
			if (roomGuid != Guid.Empty) {
				room = objectDocument.FindBaseObjectByGuid(roomGuid) as BRoom;
			}
            if (room != null)
            {
                // If the room already has a cladding, this one stays unlinked, so a room never
                // ends up with two claddings.
                if (room.Cladding != null)
                    room = null;
                else
                    room.SetCladding(this);
            }

			// update visu materials
			CladdingProps.Material.UpdateVisuMaterials(visualizationMaterials);
		}

		/// <summary>
		/// Provides element name.
		/// </summary>
		/// <param name="nameCase"></param>
		/// <returns></returns>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase) {
				case TypeNameCase.Undefined:
					return ResourceHelper.GetString("strCladding");
				default:
					return base.GetTypeName(nameCase);
			}
		}

		/// <summary>
		/// PreparePageDialog
		/// </summary>
		/// <param name="args"></param>
		/// <returns></returns>
		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			// Returns null when there are no dialog arguments.
			if (args == null)
				return null;

			IList pageDialogs = AddDialogPages(args);

			// Data, defaults and preview events of the page are all handled by the parent.
			args.PageDialog.DataEventHandling = PageEventHandlingType.Parent;
			args.PageDialog.DefaultsEventHandling = PageEventHandlingType.Parent;
			args.PageDialog.PreviewEventHandling = PageEventHandlingType.Parent;

			return pageDialogs;
		}

		/// <summary>
		/// Creates a visualization object and returns it.
		/// </summary>
		public override ISceneNode GetVisualizationObject()
		{
			// The flag is read before the base call because the base call may create the node.
			bool createdVis = (visualizationObject == null);

			// call base method
			ISceneNode node = base.GetVisualizationObject();

			// update visualization object
			if (createdVis)
				UpdateVisualizationObject();

			return node;
		}

		/// <summary>
		/// Constructs the solid geometry description (also sets default materials).
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			// dispose old
			if (visualizationObject != null)
				DisposeVisualizationObject(false);
			// Any old scene node and solids are dropped first, so the method can run again without
			// leaving stale geometry.
			ClearSolidGeometry();

			// Without a room there is no contour to extrude.
			if (room == null)
				return;

			// get default material
			int defMatIndex = CladdingProps.Materials[0].VisuMaterialIndex;

			// create polygon lists
			Poly3List polyList = new Poly3List();
			Poly2 poly2 = new Poly2();

			// get heights
			double bottom = room.Level;
			// The top is 5 units above the story height. For example, level 0 and height 250 give
			// faces from 0 to 255.
			double top = room.Level + room.Story.Height + 5;

			// create solid polygons
			poly2.CopyValuesFrom(room.Contour);
			// The top face is wound clockwise and the bottom face counterclockwise, so the two
			// caps face opposite ways.
			poly2.Winding = WindingRule.Clockwise;
            int pI = polyList.Add(new Poly3(poly2, top));
			// One quad per contour edge; j wraps to 0, so the last point closes back to the first.
			for (int i = 0; i < poly2.PointCount; i++) {
				int j = i + 1;
				if (j >= poly2.PointCount)
					j = 0;
				Poly3 poly = new Poly3();
				int v1 = poly.Points.Add(new Vector3(poly2.Points[i], bottom));
				int v2 = poly.Points.Add(new Vector3(poly2.Points[j], bottom));
				int v3 = poly.Points.Add(new Vector3(poly2.Points[j], top));
				int v4 = poly.Points.Add(new Vector3(poly2.Points[i], top));
				int polyIndex = polyList.Add(poly);
			}
			poly2.Winding = WindingRule.CounterClockwise;
			int pB = polyList.Add(new Poly3(poly2, bottom));

			// create actual solid
			Solid solid = new Solid();
			solid.Construct(polyList, defMatIndex);

			// set texture orientation
			BBox2 box = room.Contour.GetBBox();
			Vector3 p = new Vector3(box.min); p.z = bottom;
			Vector3 p2 = new Vector3(box.max.x, box.min.y, bottom);
			// The texture is aligned to the bottom edge of the contour's bounding box, running
			// from min.x to max.x at the bottom level.
			solid.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(p, p2);

			// add to list
			int index = Solids.Add(solid);
		}
		#endregion

		#region Properties

        public Brivelin.CyGUI.Base.ICyDialogObject ParentDialogObject
        {
            get { return parentDialogObject; }
            set { parentDialogObject = value; }
        }

		/// <summary>
		/// Gets the referenced room or null
		/// </summary>
        public BRoom Room
        {
			get {
				return room;
			}
		}

		/// <summary>
		/// Gets or sets the thickness of the cladding
		/// </summary>
		public double Thickness {
			// If a layer layout is present its thickness takes precedence over the stored cladding
			// thickness.
			get {
				if (Layout != null)
					return Layout.Thickness;
				else
					return CladdingProps.Thickness;
			}
			set {
				if (Layout != null)
					Layout.AdjustLayout(value);

				// The stored thickness is always set, and a present layout is adjusted to the same
				// value first.
				CladdingProps.Thickness = value;
			}
		}

		public BaseInternalCladdingProperties CladdingProps
		{
			get { return objectProps.GetTypedObject(typeof(BaseInternalCladdingProperties)) as BaseInternalCladdingProperties;  }
		}

		public BaseLayoutProperties Layout {
			get {
				return objectProps.GetTypedObject(typeof(BaseLayoutProperties)) as BaseLayoutProperties;
			}
		}

		#endregion

		#region Cladding specific methods

		/// <summary>
		/// Returns area of cladding
		/// </summary>
		/// <param name="topFace"></param>
		/// <returns></returns>
		public double GetArea(bool topFace) {

			// Returns 0 for either face.
			return 0;
		}

		/// <summary>
		/// Returns volume of cladding
		/// </summary>
		/// <returns></returns>
		public double GetVolume() {
			
			// Returns 0.
			return 0;
		}
		#endregion

		#region Internals

		//	Adopts the cladding values of another cladding
		internal void CopyCladdingFrom(BaseInternalCladding source) {
			// A null source leaves this cladding unchanged.
			if (source == null)
				return;
                        
            ((CyDialogData)CladdingProps).CopyValuesFrom(source.CladdingProps);

            // refresh materials and its visu materials
            foreach (IAECMaterial material in CladdingProps.Materials)
                material.UpdateVisuMaterials(visualizationMaterials);
		}

		#endregion

		#region ISerialization

		/// <summary>
		/// Serialization method (overriden)
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamContext</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// call base method
			base.GetObjectData(info, context);

			// serialize own data
			info.AddValue("Room", room != null ? room.ObjectGuid : Guid.Empty);
		}

		#endregion
	}

	#endregion
}
