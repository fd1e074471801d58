using System;
using System.Collections;
using System.IO;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.V2D;

using Brivelin.CyGUI.Base;

using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;

using Brivelin.CySolid;

using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyAEC.Elements.Energy.Enev;





namespace Brivelin.CyAEC.Elements
{
	/// <summary>
	/// Defines a roof window.
	/// </summary>
	[Serializable]
	public class BaseRoofWindow : BaseOpeningObject
	{
		// containing roof crease
		private RoofCrease	parentRoofCrease = null;

		// auto validate?
		private bool		autoValidateRoofCrease = true;



		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="doc">Reference to document.</param>
		/// <param name="insertionParent">Insertion parent.</param>
		/// <param name="transformation">Transform info.</param>
		/// <param name="referenceNormal">Reference normal.</param>
		/// <param name="propsList">
		/// List of valid object properties.
		/// </param>
		/// <param name="previewObject">
		/// Is a preview constructed?
		/// </param>
		public BaseRoofWindow(Document doc,
			AECElement insertionParent,
			Transform3D transformation, Vector3 referenceNormal,
			IList propsList, bool previewObject)
			:
			base(doc, (BaseOpeningElementContour)null, transformation, referenceNormal)
		{
			Type type = typeof(BaseRoofWindow);
			foreach (object obj in propsList)
			{
				BaseProperties prop = obj as BaseProperties;
				if (prop == null)
					continue;
				if (type == prop.BaseObjectType && 0 == prop.BaseObjectSubType)
				{
					// Preview objects share the given property sets; real objects get their own
					// clones so that editing one window does not change the template. Only sets
					// for this exact type and sub-type 0 are taken.
					int id = objectProps.Add(previewObject ? prop : (BaseProperties) prop.Clone());
				}
			}

			// The insertion parent is set only while the first update runs, so the roof under the
			// window is found and the height snap can happen. It is cleared afterwards so it does
			// not remain linked.
			SetInsertionParent(insertionParent);
			OnParentChanged();
			UpdateRoofWindow(true, true, false);
			SetInsertionParent(null);
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source">Source object.</param>
		public BaseRoofWindow(BaseRoofWindow source)
			: base(source)
		{
			// The model is cloned with the new element's GUID and locked against disposal like a
			// freshly loaded one. Its materials are then taken from the clone so they stay
			// separate from the source's materials.
			if (source.visualizationObject != null)
			{
				visualizationObject = source.visualizationObject.Clone(true, false);
				visualizationObject.GUID = this.ObjectGuid;
				visualizationObject.Selectable = true;
				visualizationObject.LockDispose = true;
			}
			else
				visualizationObject = null;
			this.ClearVisualizationMaterials();
			if (visualizationObject != null)
				visualizationObject.ExtractMaterials(visualizationMaterials);

			// The crease reference is shared with the source, not copied.
			this.parentRoofCrease = source.parentRoofCrease;
		}

		/// <summary>
		/// Constructor for deserialization.
		/// </summary>
		/// <param name="info">Serialization info.</param>
		/// <param name="context">Serialization context.</param>
		protected BaseRoofWindow(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{
		}

		/// <summary>
		/// Gets the containing roof crease.
		/// </summary>
		public RoofCrease ParentRoofCrease { get { return parentRoofCrease; } }


		#region Properties

		/// <summary>
		/// Gets the roof window props.
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strCommonProps", AssignablePropertyType.Dialog)]
		public BaseRoofWindowProperties RoofWindowProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(BaseRoofWindowProperties)) as
					BaseRoofWindowProperties;
			}
		}

		/// <summary>
		/// Gets the opening representation props (overridden).
		/// </summary>
		public override OpeningRepresentationProperties RepresentationProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(RoofWindowRepresentationProperties)) as
					OpeningRepresentationProperties;
			}
		}

		/// <summary>
		/// Gets the roof window representation props.
		/// </summary>
		[ AssignableProperty( typeof( ResourceHelper ), "strRepresentationProps", AssignablePropertyType.Representation ) ]
		public RoofWindowRepresentationProperties RoofWindowRepresentationProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(RoofWindowRepresentationProperties)) as
					RoofWindowRepresentationProperties;
			}
		}

		/// <summary>
		/// Gets/sets the auto validate roof crease flag.
		/// </summary>
		public bool AutoValidateRoofCrease
		{
			get { return autoValidateRoofCrease; }
			set { autoValidateRoofCrease = value; }
		}

		#endregion




		/// <summary>
		/// Called if the data of this object property set have been updated.
		/// </summary>
		/// <param name="eventArgs">Event arguments.</param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
			// Without event data everything is reloaded. A representation change only rebuilds the
			// geometry, and other reasons do nothing.
			if (eventArgs == null || eventArgs.EventArgs == null)
				UpdateRoofWindow(true, true, false);
			else
			{
				switch (eventArgs.EventArgs.Reason)
				{
					default:
						return;
					
					case DialogChangeReason.ObjectRepresentation:
						UpdateRoofWindow(false, true, false);
						break;

					case DialogChangeReason.WholeDialog:
						UpdateRoofWindow(true, true, false);
						break;
				}
			}
		}

		/// <summary>
		/// Returns true, if this object is mutable by a given modification.
		/// </summary>
		/// <param name="modification">Modification kind.</param>
		/// <returns>Whether element is changeable as described.</returns>
		public override bool IsMutableBy(Modifications modification)
		{
			// Split and fill are listed here as not mutable.
			return !FlagSet.AnyFlagsSet(modification,
						Modifications.Split | Modifications.Fill);
		}

		/// <summary>
		/// Retrieves the mutation constraint for a given tool that handles this object.
		/// </summary>
		/// <param name="tool">Calling tool.</param>
		/// <param name="modification">Modification kind.</param>
		/// <returns>Tool constraint.</returns>
		public override ToolConstraint GetMutationConstraint(Tool tool, Modifications modification)
		{
			// A window placed on a crease of its roof is moved with a constraint that keeps it on
			// the roof.
			if (Parent!=null && this.parentRoofCrease != null)
				return new RoofElementToolConstraint(tool, this);
			else
				return base.GetMutationConstraint(tool, modification);
		}

		/// <summary>
		/// Returns the appropriate cursor for an instance of this element.
		/// </summary>
		/// <param name="modification">Modification kind.</param>
		/// <param name="tool">Calling tool.</param>
		/// <param name="refPoint">Reference point.</param>
		/// <returns>The cursor.</returns>
		public override Cursor GetMutationCursor(Modifications modification, Tool tool, Vector3 refPoint)
		{
			return new CursorBaseObject(tool, this, refPoint);
		}


		/// <summary>
		/// Called by constructor, copy constructor or update to initialize element's
		/// content.
		/// </summary>
		protected override void InitializeUpdateUndo()
		{
			if (objectDocument == null || objectDocument.DocUndoManager == null)
				return;
			// The undo entry records the whole root element, so the parent roof is restored
			// together with the window.
			AECElement root = GetRoot();
			objectDocument.DocUndoManager.OpenEntry(UndoManager.UndoType.Active, GetTypeName(TypeNameCase.Plain));
			objectDocument.DocUndoManager.AddElement(root);
		}

		/// <summary>
		/// Move current object.
		/// </summary>
		/// <param name="translation">Translation vector.</param>
		/// <param name="createUndoEntry">Create undo entry?</param>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			base.Move(translation, createUndoEntry);
			ValidateRoofCrease();
		}

		/// <summary>
		/// Rotate current object at specified position.
		/// </summary>
		/// <param name="center">Rotation center.</param>
		/// <param name="axis">Rotation axis.</param>
		/// <param name="angle">Angle.</param>
		/// <param name="createUndoEntry">Create undo entry?</param>
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			base.Rotate(center, axis, angle, createUndoEntry);
			ValidateRoofCrease();
		}

		/// <summary>
		/// Mirror current object at a given axis.
		/// </summary>
		/// <param name="center">mirror center.</param>
		/// <param name="axis">Rotation axis.</param>
		/// <param name="createUndoEntry">Create undo entry?</param>
		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
			base.Mirror(center, axis, createUndoEntry);
			ValidateRoofCrease();
		}

		/// <summary>
		/// Mirror current object at a given plane.
		/// </summary>
		/// <param name="plane">Mirror plane.</param>
		/// <param name="createUndoEntry">Create undo entry?</param>
		public override void Mirror(Plane plane, bool createUndoEntry)
		{
			base.Mirror(plane, createUndoEntry);
			ValidateRoofCrease();
		}

		/// <summary>
		/// Apply a given transformation to current object.
		/// </summary>
		/// <param name="matrix">Transformation matrix.</param>
		/// <param name="createUndoEntry">Create undo entry?</param>
		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			base.Transform(matrix, createUndoEntry);
			ValidateRoofCrease();
		}

		/// <summary>
		/// Performs a deep object copy and returns it.
		/// </summary>
		/// <returns>Copied object.</returns>
		public override object Clone()
		{
			BaseRoofWindow newObject = new BaseRoofWindow(this);

			// Clone gives the copy its own identity, while CloneUndo keeps the GUID so that undo
			// can match the element.
			newObject.objectGuid = Guid.NewGuid();
			if (newObject.visualizationObject != null)
				newObject.visualizationObject.GUID = newObject.objectGuid;

			return newObject;
		}

		/// <summary>
		/// Called by UndoManager for a undo/redo purpose when an objects data
		/// has been changed. The caller is
		/// responsible for properly disposing the returned object.
		/// </summary>
		/// <returns>Cloned object.</returns>
		public override object CloneUndo()
		{
			return new BaseRoofWindow(this);
		}

		/// <summary>
		/// Called to return this object's type name in dependency of the given case.
		/// Default is navigator case.
		/// </summary>
		/// <param name="nameCase">Name case requested.</param>
		/// <returns>Requested type name.</returns>
		public override string  GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
				case TypeNameCase.Plain:
					return ResourceHelper.GetString(A.PP.L( 20783 ));
				case TypeNameCase.Navigator:
					return ResourceHelper.GetString(A.PP.L( 1665 ));
				case TypeNameCase.Messages:
					return ResourceHelper.GetString(A.PP.L( 20740 ));
				default:
					return base.GetTypeName(nameCase);
			}
		}

		/// <summary>
		/// Called before the associated dialog is set by Document. This
		/// implementation add the default dialog pages and the associated
		/// IExtensionDialogPages.
		/// </summary>
		/// <param name="args">Page arguments.</param>
		/// <returns>List of additional properties created.</returns>
		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			if (args == null)
				return null;

			IList props = AddDialogPages(args);
			args.PageDialog.PreviewEventHandling = PageEventHandlingType.None;
			return props;
		}

		/// <summary>
		/// Creates visualization object.
		/// </summary>
		/// <returns>Visualization object.</returns>
		public override ISceneNode CreateVisualizationObject()
		{
			UpdateRoofWindow(true, true, false);
			return GetVisualizationObject();
		}

		/// <summary>
		/// Returns visualization object.
		/// </summary>
		/// <returns>Visualization object.</returns>
		public override ISceneNode GetVisualizationObject()
		{
			return visualizationObject;
		}

		/// <summary>
		/// Constructs the solid geometry object.
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			base.ConstructSolidGeometry();
			UpdateVisualizationTransformation();
		}

		/// <summary>
		/// Gets/sets the width.
		/// </summary>
		public override double Width
		{
			get
			{
				return RoofWindowProps.Width;
			}
			set
			{
				RoofWindowProps.Width = value;
			}
		}

		/// <summary>
		/// Gets/sets the height.
		/// </summary>
		public override double Height
		{
			get
			{
				return RoofWindowProps.Height;
			}
			set
			{
				RoofWindowProps.Height = value;
			}
		}

		/// <summary>
		/// Gets the opening props (overridden).
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strOpeningProps",
			 AssignablePropertyType.Dialog)]
		public override BaseOpeningProperties OpeningProps
		{
			get
			{
				// the base class implementation of the method suffices here
				return base.OpeningProps;
			}
		}

		/// <summary>
		/// Gets the opening object props (overridden).
		/// </summary>
		public override OpeningObjectProperties OpeningObjectProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(BaseRoofWindowProperties)) as
					OpeningObjectProperties;
			}
		}

		/// <summary>
		/// Gets the ENEV windows properties.
		/// </summary>
		[ AssignableProperty( typeof( ResourceHelper ), "strEnEVWindows", AssignablePropertyType.Dialog ) ]
		public EnevWindowsProperties EnevWindowsProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(EnevWindowsProperties)) as
					EnevWindowsProperties;
			}
		}


		/// <summary>
		/// Gets the top view poly.
		/// </summary>
		/// <returns>Top view poly.</returns>
		public override Poly3 GetTopViewPoly()
		{
			if (elementContour == null)
				return base.GetTopViewPoly();
			BaseOpeningElementContour elementContourCopy = (BaseOpeningElementContour)elementContour.Clone();
			elementContourCopy.ScaleTo(this.Width, this.Height);
			Poly2 p = elementContourCopy.GetPolygon();
			p.Winding = Util.WindingRule.None;
			// The contour is scaled to the current size, turned by the normal rotation, raised
			// into the XZ plane and tilted to the roof slope. Each step works on a copy so the
			// stored contour keeps its original size.
			if (!Util.NearZero(refNormalRotation))
				p.Rotate(refNormalRotation);
			Poly3 pMost = p.Raise(Util.AxisType.XAxis, Plane.planeXZ);
			pMost.Rotate(Vector3.zeroVector, Vector3.unitX, RefNormalRotationXY);
			return pMost;
		}

		/// <summary>
		/// Called to reconstruct associated solid geometry.
		/// </summary>
		public override void OnReconstructSolidGeometry()
		{
			// Guards against rebuilding twice in one pass, since the update below can itself
			// trigger reconstruction.
			if (reconstructedSolidGeometry)
				return;
			OnParentChanged();
			UpdateRoofWindow(true, false, true);
			base.OnReconstructSolidGeometry();
		}

		/// <summary>
		/// This method is called in the moment when the Parent property of an element has changed.
		/// </summary>
		public override void OnParentChanged()
		{
			base.OnParentChanged();
			if (autoValidateRoofCrease == true)
				ValidateRoofCrease();
		}

		/// <summary>
		/// Validates parent of an object.
		/// </summary>
		/// <returns>True, if parent has changed.</returns>
		protected override bool ValidateParent()
		{
			IAECElement oldParent = Parent;
			Vector3 translation = transformation.ExtractTranslate();


			BaseRoof newParent = null;
			ObjectDetectionArgs args = new ObjectDetectionArgs();
			int id = args.IncludeTypes.Add(typeof(BaseRoof));

			// the active foil
			args.ActiveFoil = objectFoil;
			IViewMapGeo viewMapGeo = Application.ActiveViewMap as IViewMapGeo;
			if (viewMapGeo != null)
				newParent = viewMapGeo.ObjectUnderCursor(translation, args) as
					BaseRoof;

			// The window is added only to a roof found under its insertion point. If no roof is
			// found, the current parent stays as it is.
			if (oldParent == newParent)
				return false;
			if (newParent != null)
			{
				int ret = newParent.AddChildElement(this, false);
				return true;
			}
			return false;
		}

		// the niche as the room that owns the window last computed it (a copy)
		private Solid nicheSolidByOwnerRoom;

		/// <summary>The niche as the owning room computed it for its areas (null before).</summary>
		public Solid NicheSolidByOwnerRoom { get { return nicheSolidByOwnerRoom; } }

		/// <summary>Keeps a copy of the niche the owning room computed; the earlier copy is disposed.</summary>
		public void SetNicheSolidByOwnerRoom(Solid niche)
		{
			if (nicheSolidByOwnerRoom != null)
				nicheSolidByOwnerRoom.Dispose();
			nicheSolidByOwnerRoom = niche == null ? null : (Solid)niche.Clone();
		}

		/// <summary>
		/// Returns the niche solid.
		/// </summary>
		/// <param name="inside">Returns the solid inside (true) or outside of wall?</param>
		/// <param name="extrudeBoundingEdge">Extrude bounding edge of opening on niche?</param>
		/// <param name="additionalBoundingEdgeMovement">Movement of bounding edge of opening on niche.</param>
		/// <returns>Niche solid.</returns>
		public override Solid GetNicheSolid(bool inside, bool extrudeBoundingEdge, double additionalBoundingEdgeMovement)
		{
			Solid nicheSolid = CreateOpeningSolid(true);
			if (nicheSolid == null || nicheSolid.IsEmpty)
				return null;

			// With no opening properties the split lies at the wall centre; otherwise it lies
			// RabbetDepth short of the outer half-depth. Example: depth 0.30 and rabbet 0.05 give
			// 0.15 - 0.05 = 0.10.
			double depth = 0.5 * parentDepth;
			BaseOpeningProperties op = OpeningProps;
			if (op != null)
				depth = op.RabbetDepth;
			double depth2 = 0.5 * parentDepth - depth;
			Plane splitPlane = new Plane(Vector3.unitY, new Vector3(0.0, depth2, 0.0));
			Solid outSolid = new Solid();
			Solid inSolid = new Solid();
			nicheSolid.Split(splitPlane, outSolid, inSolid, -1);
			nicheSolid.Dispose();
			if (inside == true)
			{
				outSolid.Dispose();
				return inSolid;
			}
			else
			{
				inSolid.Dispose();
				return outSolid;
			}
		}

		/// <summary>
		/// Retrieves the toggle offsets applicable to this element for a given modification.
		/// Toggle offsets are used within move, rotate and mirror tools. They can
		/// be added (mostly) to the ending points of a drag or the starting point of a move copy,
		/// and may be toggled using the F2 key. This implementation adds the corners
		/// of the top view bounding box to the toggle offsets.
		/// </summary>
		/// <param name="toggleOffsets">Collection, to which to add the toggle offsets.</param>
		/// <param name="modification">Modification, the toggle offsets are used for.</param>
		/// <returns>True if the element adds toggle offsets to the collection, false otherwise.</returns>
		public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
		{
			BBox3 bBox = GetTopViewPoly().GetBBox();
			// A flat footprint has no corners worth snapping to.
			if (Util.NearZero(bBox.Width) ||
				Util.NearZero(bBox.Height))
				return false;

			int id0 = toggleOffsets.Add(new Vector3(bBox.min));
			// These are the four top-view corners, going min, min plus width, max, and max minus
			// width.
			int id1 = toggleOffsets.Add(new Vector3(bBox.min.x + bBox.Width, bBox.min.y, bBox.min.z));

			int id2 = toggleOffsets.Add(new Vector3(bBox.max));
			int id3 = toggleOffsets.Add(new Vector3(bBox.max.x - bBox.Width, bBox.max.y, bBox.max.z));

			return true;
		}

		/// <summary>
		/// Transformed tree
		/// </summary>
		public override void TransformedTree()
		{
			// Rebuilding the tree drops the selection, so it is saved first and restored after
			// reinsertion.
			bool isSelected = IsSelected;

			BFoil currentFoil = this.Foil;
			this.Tree.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);
			object updateData = this.Tree.GetUpdateData(TreeMutationReason.Transformed);
			this.Tree.RebuildTree(updateData);
			this.Tree.InsertTreeToDocument(TreeArgs.defaultTreeArgs, currentFoil);

			if (isSelected)
				this.IsSelected = true;
		}


		/// <summary>
		/// Initializes delegates.
		/// </summary>
		/// <param name="reason">Mutated reason</param>
		public override void InitDelegates(TreeMutationReason reason)
		{
			BaseRoof parentRoof = this.Parent as BaseRoof;

			if (parentRoof == null)
			{
				base.InitDelegates(reason);
				return;
			}

			// Except on a parent change, updates and rebuilds go through the parent roof, because
			// the window's geometry depends on the roof's geometry.
			if (reason == TreeMutationReason.ChangedParent)
				base.InitDelegates(reason);
			else
			{
				Tree.SetUndoEntryDelegate = this;
				Tree.SetUpdateDelegates = parentRoof;
				Tree.SetRebuildDelegates = parentRoof;

				this.Tree.SetTransformedTreeDelegate = this;
				this.Tree.SetGetUpdateDataDelegate = this;
			}
		}



		/// <summary>
		/// Retrieves, whether an object is handled by AECManager intersection.
		/// </summary>
		/// <returns>True, if object is handled by AECManager intersection.</returns>
		public override bool IsHandledByAECManagerIntersection()
		{
			return true;
		}


		/// <summary>
		/// Gets/sets the level, the roof window belongs to. The level must be same
		/// as the parapet height, so we simply implement a get/set forwarding
		/// to RoofWindowProps.ParapetHeight.
		/// </summary>
		public override double Level
		{
			get
			{
				return RoofWindowProps.ParapetHeight;
			}
			set
			{
				RoofWindowProps.ParapetHeight = value;
			}
		}


		/// <summary>
		/// Positions roof window according to roof creases at current position.
		/// </summary>
		private void ValidateRoofCrease()
		{
			Vector3 translation = transformation.ExtractTranslate();

			// Windows not inside a roof are never snapped.
			BaseRoof baseRoof = Parent as BaseRoof;
			if (baseRoof != null)
			{
				Vector3 anotherTransl = new Vector3(translation);	
				RoofCrease newCrease = baseRoof.GetRoofCreaseAtPos(anotherTransl);
				if (newCrease == null)
					return;
				// The working plane height of the window's foil is used first, then the roof's,
				// and 0 if neither has a foil.
				double planeZ = 0.0;
				if (this.Foil != null)	
					planeZ = this.Foil.WorkingPlane.PlanePoint.z;
				else if (baseRoof.Foil != null)	
					planeZ = baseRoof.Foil.WorkingPlane.PlanePoint.z;
				// May adjust anotherTransl to the roof surface height at this position. A null
				// result means no valid placement, and the window is then left unchanged.
				newCrease = RoofWindowProps.UpdateHeightPosition(newCrease, ref anotherTransl, planeZ);
				if (newCrease == null)
					return;
				// On a new crease the orientation is rebuilt from scratch: the normal is turned to
				// face into the roof, then the transformation is reset, rotated about Z and moved
				// to the snapped point. Reset has to come first, or the old rotation would be
				// combined with the new one.
				if (newCrease != this.parentRoofCrease)
				{
					SetParentRoofCrease(newCrease);
					refNormal.CopyValuesFrom(newCrease.GetCreaseNormal().Inverted());

					transformation.Reset();
					transformation.RotateZ(RefNormalRotationZ);
					transformation.Move(anotherTransl);

					UpdateRoofWindow(false, true, false);
				}
				else 
				{
					// On the same crease only the height shift is applied, and it goes to the
					// solid, the model and the transformation together so all three stay in step
					// without a full rebuild.
					if (!translation.NearEqual(anotherTransl))
					{
						Vector3 transl2 = anotherTransl - translation;
						if (this.openingSolid != null)
							this.openingSolid.Translate(transl2);
						if (visualizationObject != null)
							visualizationObject.TransformControl.MoveBy(transl2);
						transformation.Move(transl2);
					}
				}
			}
		}
		

		/// <summary>
		/// Plainly updates the element data and associated shape representation.
		/// </summary>
		/// <param name="reloadObjectFile">Reload the object file?</param>
		/// <param name="constructSolidGeometry">Construct solid geometry?</param>
		/// <param name="onReconstructSolidGeometry">Called on reconstruction of solid geometry?</param>
		public void UpdateRoofWindow(bool reloadObjectFile, bool constructSolidGeometry,
			bool onReconstructSolidGeometry)
		{
			BaseRoofWindowProperties p = RoofWindowProps;
			if (p == null)
				return;

			// get the right file and position
			string newObjectFile = null;
			if (this.Foil != null)
			{
				Vector3 oldTransl = transformation.ExtractTranslate();
				Vector3 anotherTransl = new Vector3(oldTransl);

				// The position is snapped to the roof height under the window. If the window moved
				// or its crease changed, the solid has to be rebuilt even when the caller did not
				// ask for it.
				RoofCrease newCrease = p.UpdateHeightPosition(parentRoofCrease, ref anotherTransl,
					this.Foil.WorkingPlane.PlanePoint.z);
				if (newCrease != null)
				{
					if (!oldTransl.NearEqual(anotherTransl))
					{
						Vector3 transl = anotherTransl - oldTransl;
						transformation.Move(transl);
						constructSolidGeometry = true;
					}

					if (parentRoofCrease != newCrease)
						constructSolidGeometry = true;
				}
			}


			if (reloadObjectFile)
			{
				newObjectFile = p.ObjectFile;

				// A missing or empty file leaves the current model untouched instead of loading
				// nothing.
				if (string.IsNullOrEmpty(newObjectFile) || !File.Exists(newObjectFile))
					reloadObjectFile = false;
			}

			// load visualization object
			if (reloadObjectFile)
			{
				// are materials been overridden
				bool overriddenMaterials = true;
				// Materials are kept only when the same file is reloaded (compared without case).
				// A different file brings its own materials, so the old ones are dropped.
				if (string.IsNullOrEmpty(latestObjectFile) || String.Compare(latestObjectFile, newObjectFile, true) != 0)
					overriddenMaterials = false;
				// On reconstruction the model comes from the same data, so the current materials
				// are always reassigned.
				if (onReconstructSolidGeometry)
					overriddenMaterials = true;

				if (visualizationObject != null)
					DisposeVisualizationObject(!overriddenMaterials);
				visualizationObject = SceneManager.LoadSceneNode(newObjectFile);
				// Centring the model lets the later scale and mirror act about its middle, which
				// is what UpdateVisualizationTransformation relies on.
				visualizationObject.HardCenterObject();
				visualizationObject.GUID = ObjectGuid;
				visualizationObject.Selectable = true;
				// We have to lock visualization object from being disposed, because in some critical
				// moments the visualization object could be disposed, what causes leaks in the saved
				// files by using save as ...
				visualizationObject.LockDispose = true;
				latestObjectFile = newObjectFile;

				// The contour, symbol and size come from the new model, so they must be read after
				// it is loaded and before the solid is rebuilt.
				elementContour = BaseOpening.ReadOpeningElementChunkFromSceneNode(visualizationObject);
				objectReverted = false;
				PersistentSymbol newElementSymbol =
					SymbolLoader.ReadSymbolChunkFromSceneNode(visualizationObject);
				if (newElementSymbol != null)
					elementSymbol = newElementSymbol.V2DObjects;

				objectSize = visualizationObject.GetWorldExtends();

				// just clear the visualization materials (for performance reasons).
				if (!overriddenMaterials)
				{
					ClearVisualizationMaterials();
					visualizationObject.ExtractMaterials(visualizationMaterials);
				}
				else
					visualizationObject.ReassignMaterials(visualizationMaterials);
			}
			// Without a solid rebuild only the model's placement is refreshed.
			if (constructSolidGeometry)
				ConstructSolidGeometry();
			else
				UpdateVisualizationTransformation();
		}

		/// <summary>
		/// Creates the default top view representation. Called in constructor or on
		/// recomputation for to create the top view symbol in dependency on the
		/// current object data.
		/// </summary>
		/// <param name="topViewPoly">Top view poly to work on</param>
		/// <returns>List of updated top view representation objects.</returns>
		public override V2DObjectList CreateDefaultTopViewRepresentation(Poly3 topViewPoly)
		{
			// Roof windows draw no top-view symbol of their own.
			return new V2DObjectList();
		}


		/// <summary>
		/// Sets the parent roof crease.
		/// </summary>
		/// <param name="parentRoofCrease">Parent roof crease.</param>
		internal void SetParentRoofCrease(RoofCrease parentRoofCrease)
		{
			this.parentRoofCrease = parentRoofCrease;
		}

		/// <summary>
		/// Updates visualization object transformation according to current
		/// boundary, object size and transformation matrix. If not boundary
		/// is given, the object size is the values from MeltaBex geometry data.
		/// </summary>
		private void UpdateVisualizationTransformation()
		{
			if (this.visualizationObject == null)
				return;

			BaseOpeningProperties op = OpeningProps;
			BaseRoofWindowProperties rp = RoofWindowProps;

			if (rp != null &&
				objectSize != null &&
				this.elementContour != null)
			{
				Matrix4 mat;
				// The model is mirrored when the requested hinge side differs from the hinge side
				// stored in its contour, so a single model serves both sides.
				if ((rp.LeftHinge == false &&
					 this.ElementContour.ElementType == BaseOpeningObject.OpeningObjectType.SingleLeafLeftHinge) ||
					(rp.LeftHinge == true &&
					 this.ElementContour.ElementType == BaseOpeningObject.OpeningObjectType.SingleLeafRightHinge))
				{
					// Mirroring inverts the face winding, so faces are reverted once and
					// objectReverted records it. Without the flag, every update would flip them
					// again and the model would show inside-out on alternate calls.
					mat = Matrix4.Mirror(Plane.planeYZ);
					if (!this.objectReverted)
					{
						this.visualizationObject.RevertFaces();
						this.objectReverted = true;
					}
				}
				else
				{
					mat = new Matrix4();
					// Undoes a reversal from an earlier mirrored state, so the faces match the
					// unmirrored matrix.
					if (this.objectReverted)
					{
						this.visualizationObject.RevertFaces();
						this.objectReverted = false;
					}
				}
				// Scales the loaded model from its own extents to the requested size; depth (y) is
				// left at 1. Example: a model 0.78 wide and 1.18 tall, with Width 1.14 and Height
				// 1.40, gives factors of about 1.46 in x and 1.19 in z. A zero objectSize.x or
				// objectSize.z yields an infinite or NaN factor.
				mat.PostScale(rp.Width / objectSize.x, 1.0, rp.Height / objectSize.z);
				// The order is fixed: scale in model space, tilt to the roof slope about X, then
				// apply the element transformation, and last move along the normal in world space.
				// Changing the order would scale along tilted axes or shift by a rotated offset.
				Matrix4 refNormalTransform = Matrix4.RotationX(this.RefNormalRotationXY);
				mat.PostConcat(refNormalTransform);
				mat.PostConcat(this.transformation.Matrix);
				// This pushes the frame into the roof along the reference normal. Example:
				// parentDepth 0.24, solidDeeperOutside 0, DepthCorrection 0.02, ElementThickness
				// 0.08 and RabbetDepth 0.05 give 0.12 - 0.06 - 0.05 = 0.01.
				double depth = (0.5 * parentDepth) + solidDeeperOutside -
					(this.elementContour.DepthCorrection + 0.5 * this.elementContour.ElementThickness);

				if (op != null)
					depth -= op.RabbetDepth;

				Vector3 offset = refNormal * -depth;
				mat.PostTranslate(offset);
				this.visualizationObject.TransformControl.SetTransform(mat);
			}
			else
				this.visualizationObject.TransformControl.SetTransform(this.transformation);
		}
	}
}
