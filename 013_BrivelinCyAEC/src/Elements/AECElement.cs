namespace Brivelin.CyAEC.Elements
{
	#region Using directives
	 using System;
	 using System.Runtime.Serialization;
	 using System.Security.Permissions;
	 using Brivelin.PrilaZo;
	 using Brivelin.CyCore;
	 using UndoMode = Brivelin.CyCore.Document.UndoMode;
	 using Brivelin.CyCore.Collections;
	 using Brivelin.CyCore.Serialization;
	 using Brivelin.CyCore.UndoRedo;
	 using Brivelin.CyCore.Text;
	 using Brivelin.CyMath;
	 using Brivelin.CyMath.Collections;
	 using Brivelin.CySolid;
	 using Brivelin.CyNcStruct;
	 using Brivelin.MeltaBex.Public;
	 using Brivelin.CyAEC.Collections;
	 using Brivelin.CyAEC.Model;
		  using Brivelin.CyAEC.Elements;
	 using Infragistics.Win.UltraWinTree;
	#endregion

	/// <summary>
	/// Abstract base for construction elements that may form parent–child trees. Children and
	/// openings are held as object lists at runtime and as guid lists in the serialized form. An
	/// element counts as a tree element only when its concrete type implements IAECTreeElement.
	/// </summary>
	[Serializable()]
	public abstract class AECElement : BConstructionalElement, IAECElement
    {
        #region Constatns
        /// <summary>
        /// Tolerance passed to ValidateDifferenceSolid in CutOutOpening before an opening solid is
        /// subtracted.
        /// </summary>
        public const double DefaultOpeningExtrudeFaces = 0.01;
        #endregion

        #region Fields
        private IAECElement parent;
        private AECElementList children;
        private BaseOpeningList openings;
        private Guid parentGuid;
        private GuidCollList childGuids;
        private GuidCollList openingGuids;
        private TreeMutationDelegates treeDelegates;
        private string itemText;
        #endregion

		 #region Construction / Destruction
        /// <summary>
        /// New element: it has no parent, no children and no openings. Tree delegates are bound to
        /// this only when the concrete type is a tree element.
        /// </summary>
        public AECElement(Document doc) : base(doc)
        {
            ObjectVersion = 2;
            parent = null;
            children = new AECElementList();
            openings = new BaseOpeningList();
            treeDelegates = new TreeMutationDelegates(this);
            itemText = string.Empty;
            if (IsTreeElement)
            {
                SetDelegates();
            }
        }

		/// <summary>
		/// Copy constructor. Parent, children and openings are not copied, so the copy starts
		/// detached and the tree has to be rebuilt by CloneChildren or the copy/paste preparation.
		/// Only itemText is taken over from the source.
		/// </summary>
		public AECElement(AECElement source) : base(source)
        {
            parent = null;
            children = new AECElementList();
            openings = new BaseOpeningList();
            treeDelegates = new TreeMutationDelegates(this);
            itemText = source.itemText;

            // Material references are restored only after the base copy has duplicated the
            // property sets and visualization materials. Doing it earlier would leave the
            // properties pointing at the source's materials.
            IBasePropertiesEnumerator it = objectProps.GetEnumerator();
            {
                while (it.MoveNext())
                {
                    AECProperties props = it.Current as AECProperties;

                    // SetMaterialReferences after copying, not within
                    // const AECProperties(...)!!!
                    if (null != props)
					{
						props.Materials.RestoreVisuMaterialReferences(visualizationMaterials);
					}
				}
			}

            if (IsTreeElement)
            {
                SetDelegates();
            }
        }

		/// <summary>
		/// Deserialization stores only guids here. The object lists stay empty until
		/// OnReconstructReferences resolves the guids against the document.
		/// </summary>
		protected AECElement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			parentGuid = (Guid)info.GetValue("parentGuid", typeof(Guid));
			childGuids = (GuidCollList)info.GetValue("childGuids", typeof(GuidCollList));
			openingGuids = (GuidCollList)info.GetValue("openingGuids", typeof(GuidCollList));
            children = new AECElementList();
            openings = new BaseOpeningList();
            treeDelegates = new TreeMutationDelegates(this);
			
            // itemText is written from file version 0.4 on. Older files lack the key and reading
            // it would throw, so they get an empty text.
            if (DocumentLoader.CheckFileVersion(context, 0, 4))
			{
				itemText = info.GetString("itemText"); 
            }
            else
            {
                itemText = string.Empty;
            }
		}
        #endregion

        #region Properties
		/// <summary>
		/// IAECElement parent of this. In most of the cases it is AECElement.
		/// </summary>
        public IAECElement Parent
        {
            get
            {
                return parent;
            }
            set
            {
                // Assigning the same parent again is a no-op, so reference counts are not touched
                // twice.
                if (parent != value)
                {
                    if (parent != null)
                    {
                        // Reference direction depends on the parent's kind. A tree-element parent
                        // holds the reference to its child, while a plain parent is referenced by
                        // the child. The old link is dropped in the same direction it was made.
                        if ((parent as AECElement) is IAECTreeElement)
                        {
                            if (((AECElement)parent).HasReferenceTo(this))
                            {
                                ((AECElement)parent).RemoveReferenceTo(this);
                            }
                        }
                        else
                        {
                            if (HasReferenceTo(parent as BaseObject))
                            {
                                RemoveReferenceTo(parent as BaseObject);
                            }
                        }
                    }
                    // The new link is added in the same direction rules as the old one was
                    // removed. Tree parents reference the child; plain parents are referenced by
                    // the child.
                    parent = value;
                    if (parent != null)
                    {
                        if ((parent as AECElement) is IAECTreeElement)
                        {
                            if (!((AECElement)parent).HasReferenceTo(this))
                            {
                                ((AECElement)parent).AddReferenceTo(this);
                            }
                        }
                        else
                        {
                            if (!HasReferenceTo(parent as BaseObject))
                            {
                                AddReferenceTo(parent as BaseObject);
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
		/// AECElementList of direct children of this. In most of the cases it is AECElement. Directly added
        /// or removed over or from this list will not detach or reattach references.
        /// Do not use this list for IStep2Serializable pasting operations!
		/// </summary>
        public AECElementList Children
        {
            get
            {
                // Callers get a read-only view. Use AddChildElement and RemoveChildElement so
                // openings and references stay in step with children.
                return AECElementList.ReadOnly(children);
            }
        }

        /// <summary>
        /// Base elements report level 0. Setting a level is supported only by subclasses that
        /// override this property.
        /// </summary>
        public virtual double Level
        {
            get
            {
                return 0.0;
            }
            set
            {
                throw new BaseNotImplementedException("overwritten");
            }
        }
        /// <summary>
		/// Adds childElement to direct children of this. In most of the cases childElement is AECElement.
		/// Addition to Children list will not detach or reattach references. Use DetachChildElement and ReAttachChildElement.
		/// </summary>
		/// <param name="childElement">IAECElement derived from this to add.</param>
		/// <param name="undoRedo">Indicates whether the call is from Undo/Redo stuff (please always set to false).</param>
		/// <returns>Index, -1 if fail.</returns>
		public virtual int AddChildElement(IAECElement childElement, bool undoRedo)
        {
            // Only AECElement children are accepted. The casts in the tree and cloning code below
            // depend on that.
            if (childElement == null)
			{
				throw new BaseArgumentNullException("childElement");
			}
			if (!(childElement is AECElement))
			{
				throw new BaseArgumentException("childElement");
			}
            // A duplicate child is rejected with -1, and openings are not added twice.
            if (children.IndexOf(childElement) >= 0)
            {
                return -1;
            }
            int retVal = children.Add(childElement);

            // Openings are kept in both lists. The openings list is always a subset of children,
            // and the removal paths must update both.
            if (childElement is BaseOpening)
            {
                openings.Add(childElement as BaseOpening);
            }

            // During undo/redo the parent link and references are restored by the undo system
            // itself. Setting them here as well would double them.
            if (!undoRedo)
            {
                childElement.Parent = this;
                // A reference from this to the child is added unless both sides are tree elements.
                // In that case the Parent setter has already linked them.
                if (!IsTreeElement || !childElement.IsTreeElement)
                {
                    if (!HasReferenceTo(childElement as BaseObject))
                    {
                        AddReferenceTo(childElement as BaseObject);
                    }
                }
            }
            return retVal;
        }
		/// <summary>
		/// Removes childElement from direct children of this. In most of the cases childElement is AECElement.
		/// Removal from Children list will not detach or reattach references. Use DetachChildElement and ReAttachChildElement.
		/// </summary>
		/// <param name="childElement">IAECElement derived from this to remove.</param>
		/// <param name="undoRedo">Indicates whether the call is from Undo/Redo stuff (please always set to false).</param>
        public virtual void RemoveChildElement(IAECElement childElement, bool undoRedo)
        {
            if (childElement == null)
			{
				throw new BaseArgumentNullException("childElement");
			}
			if (!(childElement is AECElement))
			{
				throw new BaseArgumentException("childElement");
			}
            // Removing an element that is not a child does nothing and does not throw.
            if (children.IndexOf(childElement) < 0)
            {
                return;
            }

            children.Remove(childElement);
            if (childElement is BaseOpening)
            {
                openings.Remove(childElement as BaseOpening);
            }

            if (!undoRedo)
            {
                childElement.Parent = null;
                // Only non-tree parents drop their own reference here. For a tree parent, the
                // Parent setter above has already removed the link.
                if (!IsTreeElement)
                {
                    if (HasReferenceTo(childElement as BaseObject))
                    {
                        RemoveReferenceTo(childElement as BaseObject);
                    }
                }
            }
        }
		/// <summary>
		/// Removes children without detaching the references.
		/// </summary>
		public virtual void RemoveChildren()
		{
            // The list is iterated and then cleared only after the loop. Calling Clear inside the
            // loop would break the enumeration.
            foreach (AECElement element in children)
			{
				element.Parent = null;
				if (HasReferenceTo(element))
				{
					RemoveReferenceTo(element);
				}
                if (element is BaseOpening)
                {
                    openings.Remove(element as BaseOpening);
                }
            }
            children.Clear();
		}

		/// <summary>
		/// Removes children altogether with their foils from the document with given arguments.
		/// </summary>
		/// <param name="undoMode">Undo recording mode.</param>
		/// <param name="reactive">True, if the action is a reaction to an event, otherwise false.</param>
		public virtual void RemoveChildrenFromDocument(UndoMode undoMode, bool reactive)
		{
            // Tree children pass the caller's reactive flag. Non-tree children are always removed
            // reactively, so their removal events are treated as reactions. Children without a
            // foil are not in the document and are skipped.
            foreach (AECElement element in children)
			{
				if (element != null)
				{
					if (element.Foil != null)
					{
						if ((element.IsTreeElement))
						{
							Document.Remove(element, undoMode, reactive);
						}
						else
						{
							Document.Remove(element, undoMode, true);
						}
					}
				}
			}
		}
		/// <summary>
		/// Inserts children altogether with their foils into the document in its foil with given arguments.
		/// </summary>
		/// <param name="undoMode">Undo recording mode.</param>
		/// <param name="reactive">True, if the action is a reaction to an event, otherwise false.</param>
		public virtual void InsertChildrenToDocument(UndoMode undoMode, bool reactive)
		{
            foreach (AECElement element in children)
			{
				// Nothing is inserted while this element has no foil. A child already on the foil
				// is skipped so it is not inserted twice.
				if (Foil != null)
				{
                    if (!Foil.BaseObjectList.Contains(element))
					{
						if ((element.IsTreeElement))
						{
							Document.Insert(element, Foil, undoMode, reactive);
						}
						else
						{
							Document.Insert(element, Foil, undoMode, true);
						}
					}
				}
			}
        }
		/// <summary>
		/// Removes this and its children from all viewmans as if it was deleted from the document.
		/// </summary>
		/// <param name="undoMode">Undo recording mode.</param>
		public void RemoveFromViewMans(UndoMode undoMode)
        {
            // Visual removal only. The element stays in the document, and when recording, it is
            // added to an undo entry only if one is already open.
            Document.ViewManRemove(this, false);
            if (undoMode == UndoMode.CreateItem)
            {
                if (Document.DocUndoManager.CurrentEntry != null)
                {
                    bool retVal = Document.DocUndoManager.AddElement(this);
                }
            }
            foreach (AECElement element in children)
            {
                element.RemoveFromViewMans(undoMode);
            }
        }
		/// <summary>
		/// Inserts this and its children to all viewmans as if it was inserted to the document.
		/// </summary>
		public void InsertToViewMans()
        {
            // Counterpart of RemoveFromViewMans. The element is re-inserted into the views
            // recursively and no undo entry is recorded.
            Document.ViewManInsert(this, false);
            foreach (AECElement element in children)
            {
                element.InsertToViewMans();
            }
        }
        #endregion

        #region Methods

		#region Undo Redo stuff
		public override void GetUndoRedoObjects(BaseObjectCollList undoRedoObjects)
		{
			// Non-tree elements use the base behaviour. A tree element collects its whole subtree,
			// children before itself, without duplicates.
			if (!(IsTreeElement))
			{
				base.GetUndoRedoObjects(undoRedoObjects);
				return;
			}
            foreach (AECElement element in children)
            {
                element.GetUndoRedoObjects(undoRedoObjects);
            }
            if (!undoRedoObjects.Contains(this))
            {
                undoRedoObjects.Add(this);
            }
		}
		#endregion

		#region Diverse Geometrical Manipulations
		public override void InsertToFoil(Document doc, BFoil foil)
		{
			// Tree elements and tree members always go through the tree so the whole tree is
			// inserted together. A single member is never inserted alone.
			if ((IsTreeElement) || (IsPartOfTree))
			{
				Tree.InsertTreeToDocument(TreeArgs.defaultTreeArgs, foil);
				return;
			}
			base.InsertToFoil(doc, foil);
		} 
		public override void RemoveFromFoil(Document doc)
		{
			// Removal likewise always goes through the tree and takes the whole tree out.
			if ((IsTreeElement) || (IsPartOfTree))
			{
				Tree.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);
				return;
			}
			base.RemoveFromFoil(doc);
		} 
		#endregion

		#region References
		public override BaseObject GetMutationParent(Modifications modification)
		{
            // Mutations of a child are attributed to its parent when one is set.
            if (parent != null)
            {
                return parent as BaseObject;
            }
            return base.GetMutationParent(modification);
		}
		#endregion

		#region Geometrical Transformation
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			base.Move(translation, createUndoEntry);
			// Only tree elements carry their children along. Children of a plain element follow
			// through parent notifications in OnBaseObjectNotification instead.
			if (IsTreeElement)
			{
				foreach (IAECElement element in children)
				{
					element.Move(translation, createUndoEntry);
				}
			}
		}

		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			base.Rotate(center, axis, angle, createUndoEntry);
			if (IsTreeElement)
			{
				foreach (IAECElement element in children)
				{
					element.Rotate(center, axis, angle, createUndoEntry);
				}
			}
		}

		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
			base.Mirror(center, axis, createUndoEntry);
			if (IsTreeElement)
			{
				foreach (IAECElement element in children)
				{
					element.Mirror(center, axis, createUndoEntry);
				}
			}
		}

		public override void Mirror(Plane plane, bool createUndoEntry)
		{
			base.Mirror(plane, createUndoEntry);
			if (IsTreeElement)
			{
				foreach (IAECElement element in children)
				{
					element.Mirror(plane, createUndoEntry);
				}
			}
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			base.Transform(matrix, createUndoEntry);
			if (IsTreeElement)
			{
				foreach (IAECElement element in children)
				{
					element.Transform(matrix, createUndoEntry);
				}
			}
		}
		#endregion

		#region Event Notification And Listening
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			base.UpdateModified(eventArgs);
			
			// Tree elements handle insertion, removal and level changes themselves and return
			// early. Dropped-material handling below is reached only for other events or for
			// non-tree elements.
			if ((IsTreeElement) || (IsPartOfTree))
			{
				AECElement rootElement = GetRoot();
				switch (eventArgs.Description)
				{
					case BaseObjectEventDescription.PropertySetChanged:
					case BaseObjectEventDescription.Removed:
						// Only a non-reactive event on the root triggers the tree operation.
						// Reactive events come from the tree operations themselves, and handling
						// them would recurse.
						if (!eventArgs.Reactive)
						{
							if (this == rootElement)
							{
								// Undo is forbidden here because the triggering removal or change
								// already records its own entry.
								RemoveTreeFromDocument(new TreeArgs(UndoMode.None, false, false, false));
							}
						}
						return;
					case BaseObjectEventDescription.Inserted:
						if (!eventArgs.Reactive)
						{
							if (this == rootElement)
							{
								if (Foil != null)
								{
									InsertTreeToDocument(new TreeArgs(UndoMode.None, false, false, false), Foil, true);
								}
							}
							else
							{
                                // A non-root member was inserted, so the parent re-grafts the
                                // member's bough into the tree.
                                AECElement parentElement = parent as AECElement;
                                if (parentElement != null)
								{
									parentElement.InitDelegates(TreeMutationReason.Inserted, true);
									parentElement.InsertBough(this, UndoMode.None);
								}
							}
						}
						return;
					case BaseObjectEventDescription.LevelChanged:
						// A non-reactive level change on the root re-inserts the whole tree. A
						// reactive one only re-initialises the delegates.
						if (!eventArgs.Reactive)
						{
							if (this == rootElement)
							{
								if (Foil != null)
								{
									InsertTreeToDocument(new TreeArgs(UndoMode.None, false, false, false), Foil, true);
								}
							}
						}
						else
						{
							if (this == rootElement)
							{
								if (Foil != null)
								{
									InitDelegates(TreeMutationReason.Inserted, true);
								}
							}
						}
						return;
				}
			}

			if (eventArgs.Sender == this)
			{
				if (eventArgs.Description == BaseObjectEventDescription.Dropped)
				{
					BaseObjectEventDroppedMaterial ebModificationDroppedMaterial = eventArgs.Data as BaseObjectEventDroppedMaterial;
					if (ebModificationDroppedMaterial == null)
					{
						return;
					}

					// if the dropped material acts as a texture sheet, do not change texturing transforms
					if (ebModificationDroppedMaterial.newTextureTransform != null)
					{
						return;
					}

					bool changeTextureTransforms = false;
					IBasePropertiesEnumerator it = objectProps.GetEnumerator();
					{
						while (it.MoveNext())
						{
							AECProperties props = it.Current as AECProperties;
							if (props != null)
							{
								Transform3DList textureTransformList = props.TextureTransformList;
								if (textureTransformList != null)
								{
									IMaterial visuMaterial = props.Materials.FindVisuMaterial(ebModificationDroppedMaterial.materialGuid);
									if ((visuMaterial != null) && (visuMaterial.BaseTexture != null))
									{
										// Material index i matches texture transform i. The check
										// against the list count guards against lists that are out
										// of step.
										int correspondingIndex = props.Materials.IndexOfVisuMaterial(visuMaterial);
										if (correspondingIndex >= 0)
										{
											if (correspondingIndex < textureTransformList.Count)
											{
												Vector3 translation = new Vector3();
												Vector3 scale = new Vector3();
												Vector3 shear = new Vector3();
												Vector3 rotation = new Vector3();
												// Only rotation about z and translation are kept.
												// Scale is reset to the physical size of the
												// texture, for example 0.5 m width gives scale 2 in
												// x. Shear is dropped. The result of Decompose is
												// not checked.
												bool valid = Matrix4.Decompose(textureTransformList[correspondingIndex].Matrix, scale, translation, rotation, shear);
												textureTransformList[correspondingIndex].Reset();
												textureTransformList[correspondingIndex].Scale(1.0 / visuMaterial.BaseTexture.PhysicalWidth, 1.0 / visuMaterial.BaseTexture.PhysicalHeight);
												textureTransformList[correspondingIndex].Rotate(rotation.z);
												textureTransformList[correspondingIndex].Move(translation.x, translation.y);
												
												changeTextureTransforms = true;
											}
										}
									}
								}
							}
						}
					}

					if (changeTextureTransforms)
					{
                        // View updates are suspended while the element is pulled out of the views
                        // and put back, so the texture change is redrawn once. Views are
                        // re-enabled only if this call is the one that disabled them.
                        bool lockElement = Document.DisableAllViewMans((ViewManEnableToggleFlags)(ViewManEnableToggleFlags.AecElementFlattening));
						try
						{
                            Document.ViewManRemove(this, false);

                            UpdateVisualizationObject();

                            Document.ViewManInsert(this, false);
						}
						finally
						{
							if (lockElement)
							{
                                Document.EnableAllViewMans(true);
							}
						}
					}
				}
			}
		}

		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            base.OnBaseObjectNotification(eventArgs);

			// Notifications that arrive while this element is updating itself are ignored, to
			// avoid re-entrance.
			if (updatingObject)
			{
				return;
			}

			if (eventArgs.Description == BaseObjectEventDescription.ReactSelected)
			{
				return;
			}

			bool lockElement = false;
            // The first branch handles events sent by this element's parent. The else branch
            // handles events sent by one of this element's children.
            if (parent == eventArgs.Sender)
            {
				//  Inform your trigger from below that you are modified / deleted / undeleted ...
                switch (eventArgs.Description)
                {
                    case BaseObjectEventDescription.Moved:
                    case BaseObjectEventDescription.Rotated:
                    case BaseObjectEventDescription.Mirrored:
                    case BaseObjectEventDescription.Transformed:
                    case BaseObjectEventDescription.Dropped:
                    case BaseObjectEventDescription.PropertySetChanged:
                        break;
                    case BaseObjectEventDescription.Removed:
                        // A tree child is removed by the tree code. A plain child detaches from
                        // the removed parent and removes itself without recording undo.
                        if (IsTreeElement)
                        {
                            break;
                        }
                        BaseObject baseObjectParent = parent as BaseObject;
                        if (baseObjectParent != null)
                        {
                            baseObjectParent.DetachReferenceTo(this);
							if (Foil != null)
							{
								Document.Remove(this, UndoMode.None);
							}
                        }
                        break;
                    case BaseObjectEventDescription.Inserted:
                        // A plain child follows the re-inserted parent. If it has no foil it takes
                        // the parent's foil, reattaches, and then announces its own insertion
                        // reactively.
                        if (parent.IsTreeElement)
                        {
                            break;
                        }
                        if (Foil == null) // no foil now -> take the foil of the parent
                        {
							Document.Insert(this, parent.Foil, UndoMode.None);
                        }
                        AECElement element = parent as AECElement;
                        if (element != null)
                        {
                            element.ReAttachReferenceTo(this);
                        }

						FireBaseObjectModifiedEvent(BaseObjectEventDescription.Inserted, null, true);
                        break;
					case BaseObjectEventDescription.ExchangeRef: // called after DetachReferences in cloning-stuff
						BaseObject insertingObject = eventArgs.Data as BaseObject;
						if (insertingObject != null)
						{
							ExChangeReference(eventArgs.Sender, insertingObject);
						}
						break;
                    // The parent is moving, so the child moves by the same translation without an
                    // undo entry. The views are refreshed once, and the event is forwarded
                    // reactively to this element's own children.
                    case BaseObjectEventDescription.Moving:
						lockElement = Document.DisableAllViewMans(ViewManEnableToggleFlags.AecElementFlattening);
						try
						{
                            Document.ViewManRemove(this, false);
                            Move(eventArgs.Data as Vector3, false);
							FireBaseObjectModifiedEvent(BaseObjectEventDescription.Moving, eventArgs.Data as Vector3, true);
                            Document.ViewManInsert(this, false);
						}
						finally
						{
							if (lockElement)
							{
                                Document.EnableAllViewMans(true);
							}
						}
						break;
                    case BaseObjectEventDescription.Rotating:
						lockElement = Document.DisableAllViewMans(ViewManEnableToggleFlags.AecElementFlattening);
						try
						{
							Document.ViewManRemove(this, false);
							BaseObjectEventDataRotated data = eventArgs.Data as BaseObjectEventDataRotated;
							if (data != null)
							{
								Rotate(data.Center, data.Axis, data.Angle, false);
							}
							FireBaseObjectModifiedEvent(BaseObjectEventDescription.Rotating, eventArgs.Data as BaseObjectEventDataRotated, true);
							Document.ViewManInsert(this, false);
						}
						finally
						{
							if (lockElement)
							{
								Document.EnableAllViewMans(true);
							}
						}
						break;
                    case BaseObjectEventDescription.Mirroring:
						lockElement = Document.DisableAllViewMans(ViewManEnableToggleFlags.AecElementFlattening);
						try
						{
							Document.ViewManRemove(this, false);
							BaseObjectEventDataMirrored data = eventArgs.Data as BaseObjectEventDataMirrored;
							if (data != null)
							{
								Mirror(data.Center, data.Axis, false);
							}
							FireBaseObjectModifiedEvent(BaseObjectEventDescription.Mirroring, eventArgs.Data as BaseObjectEventDataMirrored, true);
							Document.ViewManInsert(this, false);
						}
						finally
						{
							if (lockElement)
							{
								Document.EnableAllViewMans(true);
							}
						}
						break;
                    case BaseObjectEventDescription.Transforming:
						lockElement = Document.DisableAllViewMans(ViewManEnableToggleFlags.AecElementFlattening);
						try
						{
							Document.ViewManRemove(this, false);
							Transform(eventArgs.Data as Matrix4, false);
							FireBaseObjectModifiedEvent(BaseObjectEventDescription.Transforming, eventArgs.Data as Matrix4, true);
							Document.ViewManInsert(this, false);
						}
						finally
						{
							if (lockElement)
							{
								Document.EnableAllViewMans(true);
							}
						}
						break;
                }
            }
			else
			{
				if (eventArgs.Sender as AECElement != null)
				{
					if (((AECElement)eventArgs.Sender).parent == this)
					{

						//  Inform your trigger from below that you are modified / deleted / undeleted ...
						switch (eventArgs.Description)
						{
							case BaseObjectEventDescription.Moved:
							case BaseObjectEventDescription.Rotated:
							case BaseObjectEventDescription.Mirrored:
							case BaseObjectEventDescription.Transformed:
							case BaseObjectEventDescription.Dropped:
							case BaseObjectEventDescription.PropertySetChanged:
								break;
							case BaseObjectEventDescription.Inserted:
								// Reactive insertions are ignored so that tree rebuilding does not
								// re-trigger itself.
								if (eventArgs.Reactive)
								{
									return;
								}

								if (IsTreeElement)
								{
									InitDelegates(TreeMutationReason.Inserted, true);
									InsertBough((AECElement)eventArgs.Sender, UndoMode.None);
								}
								else
								{
									// The reference is reattached before the child is re-added
									// with undoRedo set, so the link the undo system restored is
									// not doubled.
									ReAttachChildElement((AECElement)eventArgs.Sender);
									int addRet = AddChildElement((AECElement)eventArgs.Sender, true);
								}

								break;
							case BaseObjectEventDescription.Removed:
								if (IsTreeElement)
								{
									RemoveBough((AECElement)eventArgs.Sender, UndoMode.None);
								}
								else
								{
									// Counterpart of the insert case. The reference is detached
									// first, then the child is removed without resetting its
									// parent.
									DetachChildElement((AECElement)eventArgs.Sender);
									RemoveChildElement((AECElement)eventArgs.Sender, true);
								}
								break;
							case BaseObjectEventDescription.ExchangeRef: // called after DetachReferences in cloning-stuff
								AECElement elem = eventArgs.Data as AECElement;
								if (elem != null)
								{
									AECElement senderChild = (AECElement)eventArgs.Sender;
									// A tree member is swapped by taking down the old tree,
									// exchanging the reference, and rebuilding from the new
									// element. The rebuild flag passed to the removal is true.
									if (senderChild.IsPartOfTree)
									{
										senderChild.InitDelegates(TreeMutationReason.ExChanged);
										// remove the tree of the exchanged element and rebuild it afterwards
										senderChild.Tree.RemoveTreeFromDocument(new TreeArgs(UndoMode.None, false, true, false));

										ExChangeReference(senderChild, elem);
										elem.InitDelegates(TreeMutationReason.ExChanged);

										object updateData = elem.Tree.GetUpdateData(TreeMutationReason.ExChanged);
										elem.Tree.RebuildTree(updateData);
									}
									else
									{
										ExChangeReference(senderChild, elem);
									}
								}
								break;
							case BaseObjectEventDescription.Moving:
							case BaseObjectEventDescription.Rotating:
							case BaseObjectEventDescription.Mirroring:
							case BaseObjectEventDescription.Transforming:
								// Uses a non-short-circuit OR, so IsPartOfTree is evaluated even
								// when IsTreeElement is true. Either condition triggers the tree
								// transform callback.
								if ((((AECElement)eventArgs.Sender).IsTreeElement) | (((AECElement)eventArgs.Sender).IsPartOfTree))
								{
									((AECElement)eventArgs.Sender).InitDelegates(TreeMutationReason.Transformed);
									((AECElement)eventArgs.Sender).Tree.TransformedTree();
								}
								break;
						}
					}
				}
			}
		}
        #endregion

		#region References and Cloning, De- and Serialization
        public override void DetachReferences()
        {
            // References to this element's own children are kept. Only references to other objects
            // are detached before cloning.
            foreach (Guid guid in ReferencedGuids)
            {
                BaseObject element = Document.FindBaseObjectByGuid(guid) as BaseObject;
                if (element != null)
                {
                    if (!Children.Contains(element as IAECElement))
                    {
                        DetachReferenceTo(element);
                    }
                }
            }
        }

        public override void ExChangeReference(BaseObject removingObject, BaseObject insertingObject)
        {
			#region argument checks
            if (removingObject == null)
            {
                throw new BaseArgumentNullException("removingObject");
            }
            if (insertingObject == null)
            {
                throw new BaseArgumentNullException("insertingObject");
            }
			#endregion

            AECElement removingElement = removingObject as AECElement;
            AECElement insertingElement = insertingObject as AECElement;
            if ((removingElement == null) || (insertingElement == null))
            {
                base.ExChangeReference(removingObject, insertingObject);
                return;
            }

            // This element is the parent of the removed element. The child is replaced in place,
            // and the opening list is updated to match.
            if (Children.Contains(removingElement))
            {
                removingElement.Parent = null;
                removingElement.RemoveReferenceTo(this);
                if (removingElement is BaseOpening)
                {
                    openings.Remove(removingElement as BaseOpening);
                }
                children.Remove(removingElement);

                insertingElement.Parent = this;
                // The reference check is on this→inserting, but the reference is added from the
                // inserting element to this.
                if (!IsTreeElement)
                {
                    if (!HasReferenceTo(insertingElement))
                    {
                        insertingElement.AddReferenceTo(this);
                    }
                }
                if (insertingElement is BaseOpening)
                {
                    int addOpeningRet = openings.Add(insertingElement as BaseOpening);
                }
                int retVal = children.Add(insertingElement);
            }
            else if (Parent == removingObject)
            {
                if (HasReferenceTo(insertingElement))
                {
                    RemoveReferenceTo(insertingElement);
                }
                Parent = insertingElement;
                int retVal = insertingElement.AddChildElement(this, true);
            }
        }

		public override bool PrepareForCopying(bool notifyDereferencedObjects, BaseObjectCollList origs, BaseObjectCollList copies)
		{
			int index = copies.IndexOf(this);
			AECElement origBaseObject;
			// This is a copy: its links are taken from the original at the same index, then
			// remapped to the copies. Related objects that were not copied are dropped from
			// children and openings.
			if (index >= 0)
			{
				origBaseObject = origs[index] as AECElement;
				if (origBaseObject != null)
				{
					parent = origBaseObject.Parent;
					children = origBaseObject.Children;
					openings = origBaseObject.Openings;
				}
			}
			
			parentGuid = Guid.Empty;
			if (parent != null)
			{
				// A parent that was not copied is kept as-is, unlike in PrepareForPasting, where
				// it is cleared.
				index = origs.IndexOf(parent);
				if (index >= 0)
				{
					parent = copies[index] as IAECElement;
				}
			}
			else
			{
				parentGuid = Guid.Empty;
			}

            if (children != null)
            {
                AECElementList helper = new AECElementList();
                foreach (AECElement element in children)
                {
                    if (element != null)
                    {
                        index = origs.IndexOf(element);
                        if (index >= 0)
                        {
                            IAECElement helperElement = copies[index] as IAECElement;
                            if (helperElement != null)
                            {
                               helper.Add(helperElement);
                            }
                        }
                    }
                }
                children = helper;
            }
            if (openings != null)
            {
                BaseOpeningList helper = new BaseOpeningList();
                foreach (BaseOpening opening in openings)
                {
                    if (opening != null)
                    {
                        index = origs.IndexOf(opening);
                        if (index >= 0)
                        {
                            BaseOpening helperOpening = copies[index] as BaseOpening;
                            if (helperOpening != null)
                            {
                                int addRet = helper.Add(helperOpening);
                            }
                        }
                    }
                }
                openings = helper;
            }

        	return base.PrepareForCopying(notifyDereferencedObjects, origs, copies);
		}
		
		public override bool PrepareForPasting(Document document, BFoil foil, BaseObjectCollList copyObjects, BaseObjectCollList pasteObjects)
		{
			int index = pasteObjects.IndexOf(this);
			AECElement origBaseObject;
			if (index >= 0)
			{
				origBaseObject = copyObjects[index] as AECElement;
				if (origBaseObject != null)
				{
					// The same remapping as for copying. Here guids are also refreshed so later
					// serialization and reconstruction point at the pasted objects.
					parent = origBaseObject.Parent;
					children = origBaseObject.Children;
					openings = origBaseObject.Openings;
				}
			}

			if (parent != null)
			{
				index = copyObjects.IndexOf(parent);
				if (index >= 0)
				{
					parent = pasteObjects[index] as IAECElement;
					if (parent != null)
					{
						parentGuid = parent.ObjectGuid;
					}
					else
					{
						parentGuid = Guid.Empty;
					}
				}
				else
				{
					// A parent that is not among the pasted objects is cleared, so the pasted
					// element becomes a root.
					parent = null;
					parentGuid = Guid.Empty;
				}
			}
			else
			{
				parentGuid = Guid.Empty;
			}

            if (children != null)
            {
                if (childGuids == null)
                {
                    childGuids = new GuidCollList();
                }
                childGuids.Clear();
                AECElementList helper = new AECElementList();
                foreach (AECElement element in children)
                {
                    if (element != null)
                    {
                        index = copyObjects.IndexOf(element);
                        if (index >= 0)
                        {
                            IAECElement helperElement = pasteObjects[index] as IAECElement;
                            if (helperElement != null)
                            {
                                helper.Add(helperElement);
                                int addChildRet = childGuids.Add(helperElement.ObjectGuid);
                            }
                        }
                    }
                }
                children = helper;
            }
            if (openings != null)
            {
                if (openingGuids == null)
                {
                    openingGuids = new GuidCollList();
                }
                openingGuids.Clear();
                BaseOpeningList helper = new BaseOpeningList();
                foreach (BaseOpening opening in openings)
                {
                    if (opening != null)
                    {
                        index = copyObjects.IndexOf(opening);
                        if (index >= 0)
                        {
                            BaseOpening helperOpening = pasteObjects[index] as BaseOpening;
                            if (helperOpening != null)
                            {
                                int addRet = helper.Add(helperOpening);
                                int addGuidRet = openingGuids.Add(helperOpening.ObjectGuid);
                            }
                        }
                    }
                }
                openings = helper;
            }

        	return base.PrepareForPasting(document, foil, copyObjects, pasteObjects);
		}

		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();

            // Resolves the guids stored by the deserializing constructor. Guids that do not
            // resolve in the document are skipped silently.
            if (parentGuid == Guid.Empty)
            {
                parent = null;
            }
            else
            {
                parent = objectDocument.FindBaseObjectByGuid(parentGuid) as IAECElement;
            }

            foreach (Guid childGuid in childGuids)
            {
                AECElement childElement = objectDocument.FindBaseObjectByGuid(childGuid) as AECElement;
                if (childElement != null)
                {
                    if (childElement.parent != this)
                    {
                        // The child's parent field is set directly, without going through the
                        // Parent setter, so references are not rebuilt here.
                        childElement.parent = this;
                    }

                    int addChildRet = children.Add(childElement);
                }
            }
            foreach (Guid openingGuid in openingGuids)
            {
                IAECElement openingElement = objectDocument.FindBaseObjectByGuid(openingGuid) as IAECElement;
                if ((openingElement != null) && (openingElement is BaseOpening))
                {
                    int addOpeningRet = openings.Add(openingElement as BaseOpening);
                }
            }
		}

		public override void OnDeserializationFinished()
		{
			base.OnDeserializationFinished();
			// Delegates are re-bound after loading, because delegates are not part of the
			// serialized data.
			if ((IsTreeElement) | (IsPartOfTree))
			{
				InitDelegates(TreeMutationReason.Inserted);
			}
		}
		#endregion

		#region Element Updating
		public override bool InitializeUpdate()
		{
			// Clipping is disabled for the update. It is re-enabled in FinalizeUpdate if it is
			// still off; the returned flag is not used.
			bool enabledOtherClippings = AECManager.DisableClipping();

			if ((IsTreeElement) | (IsPartOfTree))
			{
				InitDelegates(TreeMutationReason.Changed);
			}
			return base.InitializeUpdate();
		}
		
		protected override void InitializeUpdateUndo()
		{
			if ((IsTreeElement) | (IsPartOfTree))
			{
				// Tree members record undo through the tree when an undo delegate is set, so the
				// whole tree is captured.
				if (treeDelegates.delegateAddUndoEntry != null)
				{
					Tree.AddUndoEntry(UndoMode.CreateItem, UndoManager.UndoType.Changed);
				}
				else
				{
					base.InitializeUpdateUndo();
				}
			}
			else
			{
				base.InitializeUpdateUndo();
			}
		}
		
		public override void FinalizeUpdate(bool initializeResult)
		{
			// Wall and room clipping stays off for the whole finalize step. It is restored in
			// finally, but only if this call was the one that disabled it.
			bool isEnabled = AECManager.DisableWallsAndRoomClipping();

			try
			{
				if (objectDocument != null)
				{
					if (DataApplied)
					{
						if (Foil != null)
						{
							if ((IsTreeElement) | (IsPartOfTree))
							{
								AECElement rootElement = GetRoot();
								// The root rebuilds the whole tree. A member only rebuilds its own
								// bough.
								if (this == rootElement)
								{
									object updateData = GetUpdateData(TreeMutationReason.Changed);
									UpdateTree (UndoMode.None, updateData, false, true, false);
								}
								else
								{
									UpdateBough(this, UndoMode.None);
								}
							}
						}
					}

					base.FinalizeUpdate(initializeResult);
			
                    if (!AECManager.ClippingEnabled())
                    {
					    AECManager.EnableClipping(); // may be clipping has to be done: modified roomcontours
                    }
                    if (DataApplied)
                    {
					    AECManager.ChangeElement(this, false);
                    }
				}
			}
			catch
			{
				throw;
			}
			finally
			{
				if (isEnabled)
				{
					AECManager.EnableWallsAndRoomClipping();
				}
			}
		}

		public override void FinalizeTransform()
		{
			base.FinalizeTransform();
		}

		public override void FinalizeInsert(bool sendEvents)
		{
			base.FinalizeInsert(sendEvents);
			if (sendEvents)
			{
				if (!AECManager.ClippingEnabled())
				{
					AECManager.EnableClipping();
				}
				AECManager.InsertElement(this);
			}
		}

		public override void FinalizeRemove(bool sendEvents, BFoil foil)
		{
			base.FinalizeRemove(sendEvents, foil);
			if (sendEvents)
			{
				AECManager.RemoveElement(this, foil);
			}
		}
		#endregion

		#region De/Serialization
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
			// Version 2 is stamped before the base class writes data.
			ObjectVersion = 2;
            base.GetObjectData(info, context);

            info.AddValue("parentGuid", parent == null ? Guid.Empty : parent.ObjectGuid);

            // The guid lists are rebuilt from the live lists on every save, so stale guids from
            // loading or pasting are never written.
            if (childGuids == null)
            {
                childGuids = new GuidCollList();
            }
            else
            {
                childGuids.Clear();
            }
            foreach (IAECElement element in children)
            {
                int addRet = childGuids.Add(element.ObjectGuid);
            }
            info.AddValue("childGuids", childGuids);

            if (openingGuids == null)
            {
                openingGuids = new GuidCollList();
            }
            else
            {
                openingGuids.Clear();
            }
            foreach (IAECElement opening in openings)
            {
                int addOpeningRet = openingGuids.Add(opening.ObjectGuid);
            }
            info.AddValue("openingGuids", openingGuids);

            info.AddValue("TreeElement", IsTreeElement);

			info.AddValue("itemText", this.itemText);
		}
		#endregion

        #region IAECElement Members
        public string ItemText
        {
            get
            {
                return itemText;
            }
            set
            {
                itemText = value;
            }
        }
        /// <summary>
        /// BaseOpeningList of AECElements of type BaseOpening of direct children of this.
        /// This list is no deep copy of direct childs, it is backed up by Children list (no deep copy).
        /// </summary>
        public BaseOpeningList Openings
        {
            get
            {
                return BaseOpeningList.ReadOnly(openings);
            }
        }
		/// <summary>
		/// Checks whether this is an instance of IAECTreeElement.
		/// </summary>
        public bool IsTreeElement
        {
            get
            {
                return this is IAECTreeElement;
            }
        }
		/// <summary>
		/// Checks whether this actually is element of a tree (element itself is tree or part of tree).
		/// </summary>
        public bool IsPartOfTree
        {
            get
            {
                // A tree element counts as part of a tree only when it is not the root. Any
                // element whose parent is a tree element also counts.
                if (IsTreeElement)
                {
                    AECElement rootElement = GetRoot();
                    if (this != rootElement)
                    {
                        return true;
                    }
                }
                if (parent != null)
                {
                    return parent.IsTreeElement;
                }
                return false;
            }
        }
		/// <summary>
		/// Checks whether this actually is the root element (element is tree and not part of a tree).
		/// </summary>
        public bool IsRootOfTree
        {
            get
            {
                if (IsTreeElement)
                {
                    AECElement rootElement = GetRoot();
                    if (this == rootElement)
                    {
                        return true;
                    }
                }
                return false;
            }
        }
		/// <summary>
		/// Returns TreeMutationDelegates providing overridable tree mutability functionality.
		/// </summary>
        public TreeMutationDelegates Tree
        {
            get
            {
                return treeDelegates;
            }
        }
		/// <summary>
		/// Obsoleted - every element is handled by AECManager intersection now, 'false' will always returned!
		/// </summary>
		/// <returns>Returns 'false'.</returns>
		public virtual bool IsHandledByAECManagerIntersection()
		{
			return false;
		}
        /// <summary>
        /// Only takes effect before the element is placed on a foil. It sets the field directly, so
        /// no references are created.
        /// </summary>
        public void SetInsertionParent(AECElement insertionParent)
		{
			if (objectFoil != null)
			{
				return;
			}
			parent = insertionParent;
		}
		/// <summary>
		/// Clips this against a set of other solids.
		/// </summary>
		/// <param name="clipSolids">Specifies the clipping solids.</param>
        public virtual void ClipAgainstSolids(Brivelin.CySolid.Collections.SolidCollList clipSolids)
        {
			if (clipSolids == null)
			{
				throw new BaseArgumentNullException("clipSolids");
			}
			// The visualization is dropped before the solids change. Rebuilding it is left to
			// AECManager.
			DisposeVisualizationObject(false);

			FacesPolys.Clear();
            SubtractSolids(clipSolids);

            // no SetVisualisationObject done here, since AECManager should do its clean up before
            // if you like to clean up all render objects, SetVisualisationObject for all AECEle's!!!
		}
		/// <summary>
		/// Adds a BaseOpening to the openings list of this object.
		/// </summary>
		/// <param name="opening">Specifies the opening element to add.</param>
        /// <returns>Index, -1 if fail.</returns>
        public int AddOpening(BaseOpening opening)
        {
            if (opening == null)
            {
                throw new BaseArgumentNullException("opening");
            }
            if (!HasReferenceTo(opening))
            {
                AddReferenceTo(opening);
            }
            return openings.Add(opening);
        }
		/// <summary>
		/// Removes a BaseOpening of the openings list of this object.
		/// </summary>
		/// <param name="opening">Specifies the opening element to removes.</param>
        public void RemoveOpening(BaseOpening opening)
        {
            if (opening == null)
            {
                throw new BaseArgumentNullException("opening");
            }
            // The reference is removed unconditionally, unlike in AddOpening, which checks first.
            RemoveReferenceTo(opening);
            openings.Remove(opening);
        }
		/// <summary>
		/// Cuts out an opening from this.
		/// </summary>
		/// <param name="opening">Specifies the opening element to be cut out.</param>
        public virtual void CutOutOpening(BaseOpening opening)
        {
            foreach (Solid currentSolid in Solids)
            {
				// An opening solid is rebuilt on demand the first time it is needed.
				if (opening.OpeningSolid == null)
				{
					opening.OnReconstructSolidGeometry();
				}
                if (opening.OpeningSolid != null)
                {
					try
					{
						// A clone is subtracted, so the opening's own solid is not altered by the
						// validation or the difference.
						Solid subtractSolid = (Solid)opening.OpeningSolid.Clone();
						subtractSolid.ValidateDifferenceSolid(currentSolid, DefaultOpeningExtrudeFaces);
						currentSolid.Difference(subtractSolid);
					}
                    catch (BaseException)
					{
					}
                    catch (System.Exception exception)
					{
						Logging.Log(this, "CutOutOpening", exception.Message, LoggingType.Warning);
					}
					finally
					{
						DisposeVisualizationObject(false);
					}
				}
			}
        }
		/// <summary>
		/// Cuts out all openings from this.
		/// </summary>
		public virtual void CutOutOpenings()
		{
            // Only openings registered on this element are cut.
            foreach (BaseOpening opening in openings)
            {
                CutOutOpening(opening);
            }
        }
		/// <summary>
		/// Transfers this (and its geometry) to a new story.
		/// </summary>
		/// <returns>'True' refers to transfer a tree with all its child elements (waited).</returns>
		/// <returns>'False' refers to transfer only outer account (elements below will be handled by other AECElement implementations).</returns>
        public virtual bool TransferToNewStory()
        {
            return true;
        }
		/// <summary>
		/// Called from CatDokiDocument.InsertNewStory to adapt the newly inserted story
		/// in all levels of this.
		/// </summary>
		/// <param name="story">Specifies the newly inserted story in the story list of the document.</param>
		/// <param name="offset">Specifies story height.</param>
        public virtual void OnNewStoryInserted(BStory story, double offset)
        {
            // Story insertion shifts the whole subtree, regardless of tree membership.
            Vector3 translation = new Vector3(0.0f, 0.0f, offset);
            Move(translation, false);
            foreach (AECElement element in Children)
            {
                element.OnNewStoryInserted(story, offset);
            }
        }
		/// <summary>
		/// Called from AECManager to execute post-processing on this (called after OnNewStoryInserted) 
		/// after a story has been inserted to the document.
		/// </summary>
		/// <param name="story">Specifies the newly added story.</param>
		public virtual void AfterNewStoryInserted(BStory story)
		{
		}
		/// <summary>
		/// Called from BStory.ValidateLevel to adapt all levels of this
		/// after the level of the hosting story has been changed.
		/// </summary>
		/// <param name="story">Specifies the hosting story the level has been changed.</param>
		/// <param name="offset">Specifies the story height.</param>
        public virtual void OnStoryLevelChanged(BStory story, double offset)
        {
            Vector3 translation = new Vector3(0.0f, 0.0f, offset);
            Move(translation, false);
            // Tree members are moved with their tree, so only plain elements propagate the level
            // change to their children.
            if (!IsTreeElement)
            {
                if (!IsPartOfTree)
                {
                    foreach (AECElement element in Children)
                    {
                        element.OnStoryLevelChanged(story, offset);
                    }
                }
            }
		}
		/// <summary>
		/// Called from BStory.ValidateHeight to adapt the height of the structural solids of this
		/// after the story height of the hosting story has been changed.
		/// </summary>
		/// <param name="story">Specifies the hosting story holding the modified story height.</param>
		/// <param name="offset">Specifies the difference in height to the former story height.</param>
        public virtual void OnStoryHeightChanged(BStory story, double offset)
        {
            foreach (AECElement element in Children)
            {
                element.OnStoryHeightChanged(story, offset);
            }
        }
		/// <summary>
		/// Called from BStory.ValidateLevel to adapt all levels of this
		/// after the level of the hosting foil of the hosting story has been changed.
		/// </summary>
		/// <param name="story">Specifies the hosting story holding the hosting foil the level has been changed.</param>
		/// <param name="offset">Specifies the story height.</param>
        public virtual void OnFoilLevelChanged(BStory story, double offset)
        {
            Vector3 translation = new Vector3(0.0f, 0.0f, offset);
            Move(translation, false);
            if (!IsTreeElement)
            {
                foreach (AECElement element in Children)
                {
                    element.OnFoilLevelChanged(story, offset);
                }
            }
        }
		/// <summary>
		/// Detaches a child reference.
		/// </summary>
		/// <param name="childElement">Specifies the child, the reference should detach from.</param>
        public virtual void DetachChildElement(AECElement childElement)
		{
            if (childElement == null)
			{
				throw new BaseArgumentNullException("childElement");
			}
			childElement.DetachReferenceTo(this);
            if (childElement is BaseOpening)
            {
                openings.Remove(childElement as BaseOpening);
            }
        }
		/// <summary>
		/// Reattaches a child reference.
		/// </summary>
		/// <param name="childElement">Specifies the child, the reference should reattch to.</param>
        public virtual void ReAttachChildElement(AECElement childElement)
        {
            if (childElement == null)
			{
				throw new BaseArgumentNullException("childElement");
			}
			childElement.ReAttachReferenceTo(this);
            if (children.Contains(childElement))
            {
                if (childElement is BaseOpening)
                {
                    int addRet = openings.Add(childElement as BaseOpening);
                }
            }
        }
        /// <summary>
		/// Clones children of a source AECElement by types.
		/// </summary>
		/// <param name="sourceElement">Specifies the source AECElement to clone the children from.</param>
        /// <param name="types">Specifies the types to clone. Pass 'null' to clone all types (i.e. clone without types).</param>
		public void CloneChildren(AECElement sourceElement, TypeList types)
		{
			CloneChildren(sourceElement, types, false, null, true);
		}
		/// <summary>
		/// Clones children of a source AECElement by types.
		/// </summary>
		/// <param name="sourceElement">Specifies the source AECElement to clone the children from.</param>
		/// <param name="types">Specifies the types to clone. Pass 'null' to clone all types (i.e. clone without types).</param>
		/// <param name="recursive">Whether to drill down for children in children recursivly or not.</param>
		/// <param name="recursiveStop">Pass 'null' to consider no stop types and clone all children down to drill deep; pass type to stop drill de if stype class is found.</param>
		/// <param name="keepGuids">Whether to keep the guids of the source AECElement or not.</param>
		public void CloneChildren(AECElement sourceElement, TypeList types, bool recursive, Type recursiveStop, bool keepGuids)
		{
			// The existing children list is cleared without touching openings or references. The
			// clone copies are swapped with their source links and rewired to this element.
			children.Clear();
			AECElementList newChildren = new AECElementList(sourceElement.Children.Count);
			foreach (AECElement child in sourceElement.Children)
			{
				AECElement origParent = (AECElement)child.Parent;
				AECElement newChild = (AECElement)child.Clone();
                newChild.objectFoilGuid = child.objectFoilGuid;
				
                // The clone inherits the original's references. These are untangled so the copy
                // hangs under this element only.
                child.DetachReferenceTo(this);
                origParent.DetachReferenceTo(newChild);
                newChild.RemoveReferenceTo(origParent); // new parent is 'this'
                if (keepGuids)
                {
                    newChild.objectGuid = child.objectGuid;
                }
                RemoveReferenceTo(child);

				if (types == null) // no types specified - so produce a complete copy
				{
					int addNewRet = newChildren.Add(newChild);
				}
				else
				{
					
                    // Filtering uses the source child's type. The clone is still created for
                    // excluded types, and with recursive set, its own children are still cloned.
                    Type sysType = child.GetType();
					if (types.Contains(sysType, true))
					{
						int addNewRet = newChildren.Add(newChild);
					}
				}
				if (recursive)
				{
					if (recursiveStop == null)
					{
						newChild.CloneChildren(child, types, true, null, keepGuids);
					}
					else
					{
						if (!child.IsTypeEqual(recursiveStop))
						{
							newChild.CloneChildren(child, types, true, recursiveStop, keepGuids);
						}
					}
				}
			}
            
            
		    foreach (AECElement child in newChildren)
			{
				if (!HasReferenceTo(child))
				{
					// A tree child is not referenced from here; its link comes from the Parent
					// setter.
					if (!child.IsTreeElement)
					{
						AddReferenceTo(child);
					}
					int addChildRet = children.Add(child);
					if (child is BaseOpening)
					{
                        int addOpeningRet = openings.Add(child as BaseOpening);
					}
				}
				child.Parent = this;
			}
		}
        /// <summary>
		/// Clone this object and clones its children with default behavior: all types, recursive,
		/// clone with guid of original.
		/// </summary>
		/// <returns>Cloned object of type AECElement.</returns>
        public AECElement CloneWithChildren()
        {
            return CloneWithChildren(null);
        }
		/// <summary>
		/// Clone this object and its children by types and recursivity.
		/// </summary>
		/// <param name="types">Specifies the types to clone. Pass 'null' to clone all types (i.e. clone without types).</param>
		/// <returns>Cloned object of type AECElement.</returns>
        public AECElement CloneWithChildren(TypeList types)
        {
            return CloneWithChildren(types, false);
        }
		/// <summary>
		/// Clone this object and its children by types and recursivity.
		/// </summary>
		/// <param name="types">Specifies the types to clone. Pass 'null' to clone all types (i.e. clone without types).</param>
		/// <param name="recursive">Whether to drill down for children in children recursivly or not.</param>
		/// <returns>Cloned object of type AECElement.</returns>
        public virtual AECElement CloneWithChildren(TypeList types, bool recursive)
        {
            return CloneWithChildren(types, recursive, null, false);
        }
		/// <summary>
		/// Clone this object and its children by types and recursivity.
		/// </summary>
		/// <param name="types">Specifies the types to clone. Pass 'null' to clone all types (i.e. clone without types).</param>
		/// <param name="recursive">Whether to drill down for children in children recursivly or not.</param>
		/// <param name="recursiveStop">Pass 'null' to consider no stop types and clone all children down to drill deep; pass type to stop drill de if stype class is found.</param>
		/// <returns>Cloned object of type AECElement.</returns>
        public virtual AECElement CloneWithChildren(TypeList types, bool recursive, Type recursiveStop)
        {
            return CloneWithChildren(types, recursive, recursiveStop, false);
        }
		/// <summary>
		/// Clone this object and its children by types, recursivity and guids.
		/// </summary>
		/// <param name="types">Specifies the types to clone. Pass 'null' to clone all types (i.e. clone without types).</param>
		/// <param name="recursive">Whether to drill down for children in children recursivly or not.</param>
		/// <param name="recursiveStop">Pass 'null' to consider no stop types and clone all children down to drill deep; pass type to stop drill de if stype class is found.</param>
		/// <param name="keepGuids">Whether to keep the guids of the source AECElement or not.</param>
		/// <returns>Cloned object of type AECElement.</returns>
        public virtual AECElement CloneWithChildren(TypeList types, bool recursive, Type recursiveStop, bool keepGuids)
        {
            // Guids are restored after cloning when keepGuids is set, so undo clones keep the same
            // identity.
            AECElement parentElement = (AECElement)Clone();
            parentElement.CloneChildren(this, types, recursive, recursiveStop, keepGuids);
            if (keepGuids)
            {
                parentElement.objectGuid = objectGuid;
            }

            return parentElement;
        }
		/// <summary>
		/// Finds any children under this of a specific type (or subtype).
		/// </summary>
		/// <param name="sysType">Specifies the type (or subtype) of the children to find. Pass 'null' for all children.</param>
		/// <param name="searchUnderChildrens">Whether to drill down through all childrens or just to search these once.</param>
		/// <returns>BaseObjectCollList of found children (type list of child elements of this).</returns>
        public BaseObjectCollList FindChildren(Type sysType, bool searchUnderChildrens)
		{
			return FindChildren(sysType, searchUnderChildrens, null);
		}
		/// <summary>
		/// Finds any children under this of a specific type (or subtype).
		/// </summary>
		/// <param name="sysType">Specifies the type (or subtype) of the children to find. Pass 'null' for all children.</param>
		/// <param name="searchUnderChildrens">Whether to drill down through all childrens or just to search these once.</param>
		/// <param name="recursiveStop">Pass 'null' to consider no stop types and find all children of a special type level by level way down; pass type to stop find if stype class is found.</param>
		/// <returns>BaseObjectCollList of found children (type list of child elements of this).</returns>
        public BaseObjectCollList FindChildren(Type sysType, bool searchUnderChildrens, Type recursiveStop)
        {
            BaseObjectCollList foundChildren = new BaseObjectCollList();
            if (searchUnderChildrens)
            {
                FindChildren(sysType, ref foundChildren, recursiveStop);
            }
            else
            {
                foreach (IAECElement element in Children)
                {
                    AECElement aecElement = (AECElement)element;
                    if (sysType == null)
                    {
                        int addRet = foundChildren.Add(aecElement);
                    }
                    else
                    {
                        // An exact type match is required, so subclasses are not found even though
                        // the documentation says "or subtype".
                        if (aecElement.GetType() == sysType)
                        {
                            int addRet = foundChildren.Add(aecElement);
                        }
                    }
                }
            }
            
            return foundChildren;
        }
        /// <summary>
		/// Finds the first parent of this by type search upwards.
		/// </summary>
		/// <param name="sysType">Specifies the type (or subtype) of the parent to find. Pass 'null' for parent.</param>
		/// <returns>Found parent of type defined by 'sysType'.</returns>
        public object FindParent(Type sysType)
        {
            if (sysType == null)
            {
                return parent;
            }
            // Subclasses do match here, and this element itself is checked first.
            if (IsTypeEqual(sysType))
            {
                return this;
            }
            
            if (parent == null)
            {
                return null;
            }
            
            AECElement aecParent = parent as AECElement;
            if (aecParent == null)
            {
                return null;
            }
            return aecParent.FindParent(sysType);
        }
		/// <summary>
		/// Finds a parent of this by reference of another parent element.
		/// </summary>
		/// <param name="parentElement">Specifies the parent reference element through upwards search.</param>
		/// <returns>Found parent of same type if defined by 'parentElement'.</returns>
        public object FindParent(AECElement parentElement)
        {
            if (parentElement == null)
            {
                return null;
            }
            if (this.Equals(parentElement))
            {
                return this;
            }
			
            if (parent == null)
            {
                return null;
            }
            AECElement aecParent = parent as AECElement;
            if (aecParent == null)
            {
                return null;
            }
            return aecParent.FindParent(parentElement);
        }
        #endregion
		
		#region Tree Stuff
		/// <summary>
		/// Binds all tree callbacks to this element. Subclasses can override InitDelegates to
		/// redirect them.
		/// </summary>
		private void SetDelegates()
		{
			treeDelegates.SetUndoEntryDelegate = this;
			treeDelegates.SetUpdateDelegates = this;
			treeDelegates.SetRebuildDelegates = this;
			treeDelegates.SetTransformedTreeDelegate = this;
			treeDelegates.SetGetUpdateDataDelegate = this;
		}

        public virtual void InitDelegates(TreeMutationReason reason)
		{
			SetDelegates();
		}
        /// <summary>
		/// This call is typically used before movements where every possibility of getUpdateData, rebuild,
		/// undoEntry ... etc. is covered.
		/// </summary>
		/// <param name="reason">Specifies the tree mutation reason (Transformed for instance!).</param>
		/// <param name="recursive">Wheter to init delegates recursively.</param>
		public virtual void InitDelegates(TreeMutationReason reason, bool recursive)
        {
            InitDelegates(reason);
			if (!recursive)
			{
				return;
			}
            foreach (AECElement element in children)
            {
                element.InitDelegates(reason, recursive);
            }
        }

		public virtual void AddUndoEntry(UndoMode undoMode, UndoManager.UndoType undoType)
		{
            if (undoMode == UndoMode.CreateItem)
			{
				// An undo entry is only opened when none is current. Inside an open entry nothing
				// is recorded here, and the entry is expected to cover this element.
				if (Document.DocUndoManager.CurrentEntry == null)
				{
					bool openRetVal = Document.DocUndoManager.OpenEntry(undoType, GetTypeName(Brivelin.CyGUI.Base.TypeNameCase.FirstCharToLower));
					bool addRetVal = Document.DocUndoManager.AddElement(this);
					Document.DocUndoManager.CloseEntry();
				}
			}
		}
		
        public virtual void RemoveTreeFromDocument(TreeArgs args)
		{
			if (!IsTreeElement)
			{
				return;
			}
			RemoveElementTree(args.UndoMode, args.Reactive, args.DealThis, args.SendEvents);
		}
		
		public virtual void InsertTreeToDocument(TreeArgs args, BFoil insertFoil, bool initDelegates)
		{
			if (!IsTreeElement)
			{
				return;
			}
			InsertElementTree(args.UndoMode, insertFoil, args.Reactive, args.DealThis, args.SendEvents, initDelegates);
			AECManager.InsertElement(this);
		}
		public virtual void InsertTreeToDocument(TreeArgs args, BFoil insertFoil)
		{
			if (!IsTreeElement)
			{
				return;
			}
			InsertElementTree(args.UndoMode, insertFoil, args.Reactive, args.DealThis, args.SendEvents, false);
			AECManager.InsertElement(this);
		}

        public virtual object GetUpdateData(TreeMutationReason reason)
		{
			return this;
		}
		
		public virtual object GetRebuildElement(object sender, TreeMutationReason reason)
		{
			// With no foil, as during paste, the document instance with the same guid is preferred
			// over this detached copy.
			if (Foil == null) // then we're during paste nedia-stuff
			{
				IBaseObject testBaseObject = Document.FindBaseObjectByGuid(objectGuid);
				if (testBaseObject != null)
				{
					return testBaseObject;
				}
			}
			return this;
		}
		
		public virtual void UpdateTree(UndoMode undoMode, object updateData, bool reactive, bool replace, bool sendEvents)
		{
			if (!IsTreeElement)
			{
				return;
			}
			InitDelegates(TreeMutationReason.Changed);
			BFoil actFoil = Foil;
            // Selection is remembered because removing and re-inserting the tree clears it.
            bool selected = IsSelected;
			if (replace)
			{
				Tree.RemoveTreeFromDocument(new TreeArgs(undoMode, reactive, true, sendEvents));
			}
			Tree.RebuildTree(updateData);
			if (replace)
			{
				Tree.InsertTreeToDocument(TreeArgs.defaultTreeArgs, actFoil);
			}
            if (selected)
            {
                IsSelected = true;
            }
		}

		public virtual void TransformedTree()
		{
		}

		internal void RemoveElementTree(UndoMode undoMode, bool reactive, bool dealThis, bool sendEvents)
		{
			// Children are removed first, reactively and without undo or events. Only the caller's
			// own element uses the given options.
			foreach (AECElement element in children)
			{
				element.RemoveElementTree(UndoMode.None, true, true, false);
			}
			if (dealThis)
			{
				if (Foil != null)
				{
					Document.Remove(this, undoMode, reactive, sendEvents);
				}
			}
		}

		public virtual void RemoveBough(AECElement treeElement, UndoMode undoMode)
		{
			if (!IsTreeElement)
			{
				if (!IsPartOfTree)
				{
					return;
				}
			}
			if (GetRoot() == null)
			{
				return;
			}
			bool lockElement = Document.DisableAllViewMans(ViewManEnableToggleFlags.AecElementFlattening);
			try
			{
				treeElement.Tree.AddUndoEntry(undoMode, UndoManager.UndoType.Deleted);
				AECElement parentElement = null;
				AECElement rebuildElement = null;
				if (treeElement.IsTreeElement)
				{
					rebuildElement = treeElement.Tree.GetRebuildElement(TreeMutationReason.Removed) as AECElement;
					if (rebuildElement == null)
					{
						throw new BaseInvalidOperationException("No rebuild element found!");
					}
					parentElement = treeElement.FindParent(rebuildElement) as AECElement;
				}
				else if (treeElement.IsPartOfTree)
				{
					parentElement = treeElement.Parent as AECElement;
					rebuildElement = parentElement;
				}
				// When there is no tree to rebuild, the child is only detached. The parent is
				// reset to this element afterwards because RemoveChildElement cleared it.
				if ((parentElement == null) || (treeElement.Equals(rebuildElement)))
				{
					RemoveChildElement(treeElement, false);
					treeElement.Parent = this;
					return;
				}
				BFoil treeFoil = treeElement.Foil;
				if (treeFoil == null)
				{
					treeFoil = Foil;
				}
				// Order: take the tree out, change the structure, rebuild it, then re-insert on
				// the remembered foil.
				treeElement.Tree.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);
				RemoveChildElement(treeElement, false);
				treeElement.Parent = this;
				object updateData = treeElement.Tree.GetUpdateData(TreeMutationReason.Removed);
				treeElement.Tree.RebuildTree(updateData);
				treeElement.Tree.InsertTreeToDocument(TreeArgs.defaultTreeArgs, treeFoil);
			}
			finally
			{
				if (lockElement)
				{
					Document.EnableAllViewMans(true);
				}
			}
		}

		internal void InsertElementTree(UndoMode undoMode, BFoil insertFoil, bool reactive, bool dealThis, bool sendEvents, bool initDelegates)
		{
			if (initDelegates)
			{
				InitDelegates(TreeMutationReason.Inserted, true);
			}
			// Children are inserted before the element itself, reactively and without undo or
			// events.
			foreach (AECElement element in children)
			{
				element.InsertElementTree(UndoMode.None, insertFoil, true, true, false, false);
			}
			if ((dealThis) && (insertFoil != null))
			{
				if (!insertFoil.BaseObjectList.Contains(this))
				{
					Document.Insert(this, insertFoil, undoMode, reactive, sendEvents);
				}
			}
		}

		public virtual void InsertBough(AECElement treeElement, UndoMode undoMode)
		{
			if (!IsTreeElement)
			{
				if (!IsPartOfTree)
				{
					return;
				}
			}
			if (GetRoot() == null)
			{
				return;
			}
			bool lockElement = Document.DisableAllViewMans(ViewManEnableToggleFlags.AecElementFlattening);
			try
			{
				treeElement.Tree.AddUndoEntry(undoMode, UndoManager.UndoType.Inserted);
				BFoil treeFoil = treeElement.Foil;
				if (treeFoil == null)
				{
					treeFoil = Foil;
				}
				// The grafted element's current tree is taken down before it is added, rebuilt,
				// and re-inserted on its foil. If it has no foil, this element's foil is used.
				treeElement.Tree.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);
				int addRet = AddChildElement(treeElement, false);
				object updateData = treeElement.Tree.GetUpdateData(TreeMutationReason.Inserted);
				treeElement.Tree.RebuildTree(updateData);
				treeElement.Tree.InsertTreeToDocument(TreeArgs.defaultTreeArgs, treeFoil);
			}
			finally
			{
				if (lockElement)
				{
					Document.EnableAllViewMans(true);
				}
			}
		}

		public virtual void UpdateBough(AECElement treeElement, UndoMode undoMode)
		{
			if (!IsTreeElement)
			{
				if (!IsPartOfTree)
				{
					return;
				}
			}
			if (GetRoot() == null)
			{
				return;
			}
			bool lockElement = Document.DisableAllViewMans(ViewManEnableToggleFlags.AecElementFlattening);
			try
			{
				treeElement.InitDelegates(TreeMutationReason.Changed);
				treeElement.Tree.AddUndoEntry(undoMode, UndoManager.UndoType.Changed);
				BFoil treeFoil = treeElement.Foil;
				if (treeFoil == null)
				{
					treeFoil = Foil;
				}
				// This reads and restores this element's selection, not the selection of
				// treeElement.
				bool selected = IsSelected;
				treeElement.Tree.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);
				object updateData = treeElement.Tree.GetUpdateData(TreeMutationReason.Changed);
				treeElement.Tree.UpdateTree(UndoMode.None, updateData, true, false, false);
				treeElement.Tree.InsertTreeToDocument(TreeArgs.defaultTreeArgs, treeFoil);
				if (selected)
				{
					IsSelected = true;
				}
			}
			finally
			{
				if (lockElement)
				{
					Document.EnableAllViewMans(true);
				}
			}
		}
		#endregion
		
		#region Miscellaneous
		public virtual AECElement GetRoot()
        {
            // The upward walk stops at the first parent that is not an AECElement or not a tree
            // element. That last element counts as the root.
            if (parent == null)
            {
                return this;
            }
			AECElement aecParent = parent as AECElement;
            if (aecParent == null)
            {
                return this;
            }
            if (!aecParent.IsTreeElement)
			{
				return this;
			}
            return aecParent.GetRoot();
        }
        /// <summary>
		/// Clones a tree element complety for undo-purposes.
		/// </summary>
		/// <returns>Complete clone of this instance.</returns>
		public virtual AECElement CloneUndoTree()
        {
            if (!IsTreeElement)
            {
                throw new BaseInvalidOperationException("Could only be called by an AECTreeElement!");
            }
            return CloneWithChildren(null, true, null, true);
        }
		protected virtual void SubtractSolids(Brivelin.CySolid.Collections.SolidCollList clipSolids)
		{
			// Clip solids are cloned so each difference leaves the originals untouched. Failures
			// are logged and skipped per pair.
			foreach (Solid solid in solids)
			{
                foreach (Solid clipSolid in clipSolids)
                {
                    try
                    {
                        if(clipSolid != null)
                        {
                            solid.Difference((Solid)clipSolid.Clone());
                        }
                    }
                    catch (BaseException)
                    {
                    }
                    catch(System.Exception exception)
                    {
                        Logging.Log(this, "ClipAgainstSolids", exception.Message, LoggingType.Warning);
                    }
				}
			}
		}

        protected virtual void UpdateVisualizationObject()
		{
			if (visualizationObject == null)
				return;
            
            Transform3DList transformList = null;
            if (objectProps != null)
            {
                if (objectProps.Count > 0)
                {
                    // Only the first property set's texture transforms are applied to the scene.
                    AECProperties props = objectProps[0] as AECProperties;
                    if (props != null)
                    {
                        transformList = props.TextureTransformList;
                    }
                }
            }
            UpdateSceneNode(visualizationObject, transformList);
		}
        
        protected virtual void UpdateSceneNode(ISceneNode sceneNode, Transform3D texTransform)
        {
            if (sceneNode == null)
                return;
            
            if (sceneNode.SolidMaterialIndex >= 0)
			{
				if (sceneNode.SolidMaterialIndex < visualizationMaterials.Count)
				{
					sceneNode.Material.CopyFrom(visualizationMaterials[sceneNode.SolidMaterialIndex], false);
                }
            }
            if (texTransform != null)
            {
                sceneNode.TextureTransform.CopyValuesFrom(texTransform);
            }
            for (int i = 0; i < sceneNode.ChildCount; i++)
            {
                UpdateSceneNode(sceneNode.GetChild(i), texTransform);
            }
        }

        protected virtual void UpdateSceneNode(ISceneNode sceneNode, Transform3DList texTransformList)
        {
            if (sceneNode == null)
                return;
            
			// A node's material index chooses both its material and its texture transform. Indexes
			// that are out of range are left unchanged.
			if (sceneNode.SolidMaterialIndex >= 0)
			{
				if (sceneNode.SolidMaterialIndex < visualizationMaterials.Count)
				{
					sceneNode.Material.CopyFrom(visualizationMaterials[sceneNode.SolidMaterialIndex], false);
                }
            }
            if (texTransformList != null)
            {
                if (sceneNode.SolidMaterialIndex >= 0)
                {
                    if (sceneNode.SolidMaterialIndex < texTransformList.Count)
                    {
                        sceneNode.TextureTransform.CopyValuesFrom(texTransformList[sceneNode.SolidMaterialIndex]);
                    }
                }
            }

            int childCnt = sceneNode.ChildCount;
			for (int i = 0; i < childCnt; i++)
			{
				UpdateSceneNode(sceneNode.GetChild(i), texTransformList);
			}
		}
		#endregion

        #region Private Union Methods
        private bool IsTypeEqual(Type sysType)
        {
            Type ownType = this.GetType();
            if (ownType == sysType)
            {
                return true;
            }
            if (ownType.IsSubclassOf(sysType))
            {
                return true;
            }
            return false;
        }

        private void FindChildren(Type sysType, ref BaseObjectCollList foundChildren, Type recursiveStop)
        {
            foreach (IAECElement element in Children)
            {
                AECElement aecElement = (AECElement)element;
                if (sysType == null)
                {
                    int addRet = foundChildren.Add(aecElement);
                }
                else
                {
                    if (aecElement.GetType() == sysType)
                    {
                        int addRet = foundChildren.Add(aecElement);
                    }
                }
                
                // The recursion goes below elements of the stop type's class, but not below
                // elements of that type itself; those elements are still collected.
                if (recursiveStop == null)
                {
                    aecElement.FindChildren(sysType, ref foundChildren, null);
                }
                else
                {
                    if (!aecElement.IsTypeEqual(recursiveStop))
                    {
                        aecElement.FindChildren(sysType, ref foundChildren, recursiveStop);
                    }
                }
            }
        }
        #endregion

		#endregion
	}
}
