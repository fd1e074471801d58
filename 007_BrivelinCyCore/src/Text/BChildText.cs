namespace Brivelin.CyCore.Text
{
    using System;
    using System.Collections;
    using System.Runtime.Serialization;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.PrilaZo;
    using ResourceHelper = Brivelin.CyCore.ResourceHelper;


    /// <summary>
    /// General class for child 2d text providered by another object.
    /// </summary>
    [Serializable]
    public class BChildText : BText
    {
        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="BChildText"/> class.
        /// </summary>
        /// <param name="doc">The document.</param>
        /// <param name="parentObject">The parent.</param>
        /// <param name="view">The view.</param>
        /// <param name="properties">The PropText to initialize the view properties.</param>
        /// <param name="addProperties">If true PropText and addProperties will be inserted into the view.</param>
        /// <param name="childTextType">Type of the child text.</param>
        /// <param name="childTextSubType">Sub type of the child text.</param>
        public BChildText (Document doc, BaseObject parentObject, IView view, TextProperties properties, bool addProperties, Type childTextType, int childTextSubType) : this (doc, parentObject, view, properties, addProperties, childTextType, childTextSubType, 0)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BChildText"/> class.
        /// </summary>
        /// <param name="doc">The document.</param>
        /// <param name="parentObject">The parent.</param>
        /// <param name="view">The view.</param>
        /// <param name="properties">The PropText to initialize the view properties.</param>
        /// <param name="addProperties">If true PropText and addProperties will be inserted into the view.</param>
        /// <param name="childTextType">Type of the child text.</param>
        /// <param name="childTextSubType">Sub type of the child text.</param>
        /// <param name="childTextIndex">Index of the child text.</param>
        public BChildText (Document doc, BaseObject parentObject, IView view, TextProperties properties, bool addProperties, Type childTextType, int childTextSubType, int childTextIndex) : this (doc, parentObject, view, false, properties, addProperties, childTextType, childTextSubType, childTextIndex)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BChildText"/> class.
        /// </summary>
        /// <param name="doc">The document.</param>
        /// <param name="parentObject">The parent.</param>
        /// <param name="view">The view.</param>
        /// <param name="viewSpecific">If true the text belongs to the view only.</param>
        /// <param name="properties">The Properties to initialize the view properties.</param>
        /// <param name="addProperties">If true PropText and addProperties will be inserted into the view.</param>
        /// <param name="childTextType">Type of the child text.</param>
        /// <param name="childTextSubType">Sub type of the child text.</param>
        /// <param name="childTextIndex">Index of the child text.</param>
        public BChildText (Document doc, BaseObject parentObject, IView view, bool viewSpecific, TextProperties properties, bool addProperties, Type childTextType, int childTextSubType, int childTextIndex) : base (doc, view, viewSpecific, properties)
        {
            // Version 2 adds the child text index to the stream; the serialization constructor
            // reads "#childTextIndex" only when the stored version is at least 2.
            ObjectVersion = 2;

            // if the text is view specific set the associated objectFoilGuid to the view' obj foil guid
            if (viewSpecific && view != null)
                // set the associated objectFoilGuid to the view' obj foil guid
                objectFoilGuid = view.ViewMap.ViewFoil.ObjectGuid;
            else
                // set the associated objectFoilGuid to the obj foil guid of the parent object
                objectFoilGuid = (parentObject.Foil != null)? parentObject.Foil.ObjectGuid : Guid.Empty;

            // Setting Parent goes through the property setter, so a reference from this text to
            // the parent is added here, before any properties exist.
            Parent = parentObject;

            // save the index
            this.childTextIndex = childTextIndex;

            // A null type leaves the object without ChildTextProperties, and EstablishChildText
            // then returns early, so such a text never takes automatic wording or placement.
            if (childTextType != null)
            {
                // create the ChildTextProperties
                ChildTextProperties childTextProperties = new ChildTextProperties (childTextType, childTextSubType);

                // Add the Property to our object
                // (the position of the inserted object properties changes during the insert because of the double link)
                this.objectProps.Add (childTextProperties);
            }

            // add properties?
            if (addProperties == true)
            {
                // The caller's properties are cloned so that later edits to this text never change
                // the object passed in.
                TextProperties newProperties = (TextProperties)properties.Clone ();

                // Add the Property to our object
                // (the position of the inserted object properties changes during the insert because of the double link)
                int index = this.objectProps.Add (newProperties);
            }

            // Runs last because it needs the parent, the index and both property objects already
            // in place; with a parent that is not an IChildTextProvider it does nothing.
            EstablishChildText ();
        }
        #endregion

        #region Copy Constructor
        /// <summary>
        /// Initializes a new instance of the <see cref="BChildText"/> class.
        /// </summary>
        /// <param name="source">The source.</param>
        public BChildText (BChildText source) : base (source)
        {
            // The parent field is copied directly rather than through Parent, so the copy gets no
            // extra AddReferenceTo call here.
            this.parent = source.parent;
            this.childTextIndex = source.childTextIndex;
        }
        #endregion

        #region Serialization Constructor
        /// <summary>
        /// Needed for reanimating your object when deserialization occures
        /// </summary>
        /// <param name="info">The serialization information.</param>
        /// <param name="context">The streaming context.</param>
        protected BChildText (SerializationInfo info, StreamingContext context)
            : base (info, context)
        {
            // get/restore information
            this.parentGuid = (Guid)info.GetValue ("#parentGuid", typeof (Guid));

            // Streams written with version 1 have no "#childTextIndex" entry, so the index stays 0
            // for them.
            if (this.ObjectVersion >= 2)
                this.childTextIndex = info.GetInt32 ("#childTextIndex");
        }
        #endregion

        #region Flags and Modifications
        /// <summary>
        /// Returns true if object isn't mutable by undefined next modification
        /// </summary>
        public override bool IsMutableBy (Modifications modification)
        {
            // mandatory to supply base implementation...
            if (!base.IsMutableBy (modification))
                return false;

            // exclude specific modi...
            if (FlagSet.AnyFlagsSet (modification, Modifications.Delete))
                return false;

            // Apart from the base restrictions, only deletion is refused: a child text lives and
            // dies with its parent, not on its own.
            return true;
        }
        #endregion

        /// <summary>
        /// Returns the parent for mutating the specified modification.
        /// </summary>
        /// <param name="modification">The modification.</param>
        /// <returns>
        /// The parent object.
        /// </returns>
        /// <remarks>
        /// If no specific parent for mutation is defined, this method will return the object's foil.
        /// </remarks>
        public override BaseObject GetMutationParent (Modifications modification)
        {
            // Mutations are routed to the parent when there is one, so edits of a child text are
            // handled through the object it belongs to; without a parent the base choice, the
            // foil, applies.
            if (parent != null)
                return parent;
            return base.GetMutationParent (modification);
        }

        #region IBaseObject
        /// <summary>
        /// This method gets called right after initialization or data application occurs.  
        /// This is the right place to initialize your object according to the property's content and  
        /// all other relevant settings you may have defined.
        /// </summary>
        /// <param name="eventArgs">Event arguments containing additional data.</param>
        /// <remarks>
        /// Automatically updates child object, to match its data.
        /// </remarks>
        protected override void OnAppliedData (AppliedDataEventArgs eventArgs)
        {
            // Base first, so fonts and world dimensions are rebuilt before the wording and
            // position are taken again from the parent.
            base.OnAppliedData (eventArgs);
            EstablishChildText ();
        }

        /// <summary>
        /// Moves the object by a given translation
        /// </summary>
        public override void Move (Vector3 translation, bool createUndoEntry)
        {
            // The base move is applied first, then automatic placement is switched off; otherwise
            // the next EstablishChildText would put the text back at the parent's position.
            base.Move (translation, createUndoEntry);
            // A move disables the auto placement
            ChildTextProperties childTextProperties = this.ChildTextProps;
            if (childTextProperties != null)
                childTextProperties.AutoPlace = false;
        }

        /// <summary>
        /// Inserts the 2D representation of the object used by the respective ViewMan2D.
        /// </summary>
        public override void Insert2DRep (ViewMan2D viewMan)
        {
            // use the visibility of the parent object to figure out this one
            if (Parent != null && (viewMan.IsObjectVisible (Parent) == false))
                return;
            // Only reached when the parent is absent or visible in this view; a hidden parent
            // hides its child text too.
            base.Insert2DRep (viewMan);
        }
        #endregion

        #region ICloneable Members
        /// <summary>
        /// Creates a new object that is a copy of the current instance
        /// </summary>
        public override object Clone ()
        {
            // The copy keeps the same parent and index but gets a new GUID, so both objects can
            // exist in one document.
            BChildText clonedObject = new BChildText (this);

            // Change the GUID
            clonedObject.objectGuid = Guid.NewGuid ();

            return clonedObject;
        }

        /// <summary>
        /// Creates a new object that is a copy of the current instance for undo purposes
        /// </summary>
        public override object CloneUndo ()
        {
            // Undo copies keep the original GUID so the undo system can match them to this object.
            return new BChildText (this);
        }
        #endregion

        #region IReference members
        /// <summary>
        /// Exchanges a reference from Removing to Inserting
        /// </summary>
        /// <param name="removingObject">Object being removed.</param>
        /// <param name="insertingObject">Object being inserted.</param>
        public override void ExChangeReference (BaseObject removingObject, BaseObject insertingObject)
        {
            base.ExChangeReference (removingObject, insertingObject);        // set new references

            // Any exchange made through this text replaces its parent with the inserting object,
            // whatever object was being removed. The field is set directly, so no reference
            // bookkeeping from the Parent setter runs.
            this.parent = insertingObject;
        }

        /// <summary>
        /// Detaches all references to parent.
        /// </summary>
        public override void DetachReferences ()
        {   // Detach ;-)
            // The base clears references held by others, such as the foil; the reference to the
            // parent is removed below.
            base.DetachReferences ();       // Base class cleans up all objects that are containing references
            // to us --> the foil...

            BaseObject baseObject = this.Parent;
            // Only a reference actually listed in ReferencedGuids is removed, so calling this
            // twice does no harm.
            if (baseObject != null)
            {
                // IndexOf returns -1 when the parent GUID is not referenced.
                if (this.ReferencedGuids.IndexOf (baseObject.ObjectGuid) != -1)
                    this.RemoveReferenceTo (baseObject);
            }
        }
        #endregion

        #region Copy Paste Members
        /// <summary>
        /// method called before serialization to change any instance (reference or data member) into a
        /// format suitable for serialization (i.e. data members should be compatible ...)
        /// </summary>
        public override bool PrepareForCopying (bool notifyDereferencedObjects, BaseObjectCollList origs, BaseObjectCollList copies)
        {
            // check if all needed objects are in the the list
            bool ret = base.PrepareForCopying (notifyDereferencedObjects, origs, copies);

            // The parent is only remapped when the base found all needed objects; on failure the
            // original parent stays.
            if (ret == true)
            {
                // If the parent is part of the copied set, the copy points at the parent's copy,
                // which sits at the same index in copies; a parent outside the set is kept as is.
                if (parent != null)
                {
                    int index = origs.IndexOf (parent);
                    // A negative index means the parent is not being copied along with this text.
                    if (index >= 0)
                        parent = copies [index] as BaseObject;
                }
            }

            return ret;
        }

        /// <summary>
        /// Method gets called for deserialized objects to restore references by members.
        /// </summary>
        public override bool PrepareForPasting (Document document, BFoil foil, BaseObjectCollList copyObjects, BaseObjectCollList pasteObjects)
        {
            // check if all needed objects are in the the list
            bool ret = base.PrepareForPasting (document, foil, copyObjects, pasteObjects);

            // As in PrepareForCopying, the copy list and the paste list run in parallel, so the
            // same index finds the pasted counterpart.
            if (ret == true)
            {
                if (parent != null)
                {
                    int index = copyObjects.IndexOf (parent);
                    // A parent not pasted along stays the original object.
                    if (index >= 0)
                        parent = pasteObjects [index] as BaseObject;
                }
            }

            // The base result is passed on unchanged; false means the paste could not restore all
            // references.
            return ret;
        }
        #endregion

        #region Undo Redo Members
        /// <summary>
        /// Updates the references after a undo/redo operation occured.  
        /// This member is intension to check if any referenced object has been removed/restored during
        /// an undo or redo action and might be overwritted to repair other internally used references.
        /// </summary>
        /// <param name="eventArgs">Event Arguments</param>
        public override void UpdateModified (BaseObjectEventArgs eventArgs)
        {
            // call the base implementation to repair the references
            base.UpdateModified (eventArgs);

            // Base repair runs first; without event data there is nothing further to check.
            if (eventArgs == null)
                return;

            // get the description of the modification
            BaseObjectEventDescription description = eventArgs.Description;

            // When an object comes back by undo, it must not keep a reference to our parent, and
            // our own link to the parent is restored if it was lost.
            if (description == BaseObjectEventDescription.ObjectUndoInserted)
            {
                // Data that is not a BaseObject gives null here, and the block below is skipped.
                BaseObject undoInsertedObject = eventArgs.Data as BaseObject;

                // Both checks are needed: without a parent there is nothing to keep, and the data
                // may be of another type.
                if (this.parent != null && undoInsertedObject != null)
                {
                    // takes care that the undo inserted object doesn't have a reference to this.parent
                    if (undoInsertedObject.ReferencedGuids.Contains (this.parent.ObjectGuid))
                        undoInsertedObject.DetachReferenceTo (this.parent);

                    // add a reference to our parent if we are still connected to him
                    if (!this.HasReferenceTo (this.parent))
                        this.AddReferenceTo (this.parent);
                }
            }
        }
        #endregion

        /// <summary>
        /// Called when the an object we are notified of has been modified
        /// </summary>
        protected override void OnBaseObjectNotification (BaseObjectEventArgs eventArgs)
        {
            // Call base implementation
            base.OnBaseObjectNotification (eventArgs);
            // Notifications are ignored while this object is itself being updated, which avoids
            // reacting to changes it caused.
            if (updatingObject)
                return;

            // Only events sent by our own parent are handled; all others get only the base
            // handling.
            if (this.parent == eventArgs.Sender)
            {
                // Set by DisableAllViewMans; true only when this call turned the view managers
                // off, so only then are they turned back on.
                bool changedViewManEnable;
                // The order of steps in each branch matters: remove from the view managers, change
                // the text, fire the event, then insert again, so views never draw a half updated
                // text.
                switch (eventArgs.Description)
                {
                // These parent events need no reaction from the text.
                case BaseObjectEventDescription.ObjectDeleted:
                case BaseObjectEventDescription.ObjectReferenceAdded:
                case BaseObjectEventDescription.ObjectReferenceRemoved:
                case BaseObjectEventDescription.ObjectResized:
                case BaseObjectEventDescription.ObjectMaterialDropped:
                    break;

                // When the parent leaves the document, the parent drops its link to this text and
                // the text removes itself without an undo entry; undoing the parent removal brings
                // it back through ObjectUndoInserted or ObjectDocInserted.
                case BaseObjectEventDescription.ObjectDocRemoved:
                case BaseObjectEventDescription.ObjectUndoRemoved:
                    // This guard is always true here, because parent equals the sender.
                    if (this.parent != null)
                    {
                        // Removal only happens while still in a foil; a text already out of its
                        // foil is not removed twice.
                        this.parent.DetachReferenceTo (this);
                        // Foil is null once this text is already out of a foil, and then the
                        // removal is skipped.
                        if (Foil != null)
                            Document.Remove (this, Document.UndoMode.None);
                    }
                    // No events are fired here; the document removal reports the change itself.
                    break;

                // The parent came back into the document, so this text tries to rejoin its foil
                // and rebuilds its content from the parent.
                case BaseObjectEventDescription.ObjectDocInserted:
                    // Only a text that is not in a foil is reinserted; if it is already in one,
                    // nothing is done.
                    if (Foil == null)
                    {
                        // disable all viewman and switch
                        // undoflags to accumulated mode
                        changedViewManEnable = Document.DisableAllViewMans (ViewManEnableToggleFlags.AccumulateUpdates);
                        // The finally block makes sure the view managers are enabled again even if
                        // reinsertion throws.
                        try
                        {
                            // Rebuilding happens only when reinsertion worked;
                            // TryReinsertingIntoFoil can also throw when no foil GUID can be
                            // found.
                            if (TryReinsertingIntoFoil () == true)
                            {
                                // The text is removed from and inserted into the view managers
                                // around the rebuild, so its drawn form matches the new wording
                                // and place.
                                Document.ViewManRemove (this, false);
                                EstablishChildText ();
                                Document.ViewManInsert (this, false);
                            }
                        }
                        finally
                        {
                            // Only the call that disabled the view managers enables them, so a
                            // caller that disabled them first keeps control.
                            if (changedViewManEnable)
                                // reenable viewmen and perform
                                // accumulated full updates
                                Document.EnableAllViewMans (true);
                        }
                    }
                    // Without a foil, or when reinsertion failed, the text stays as it is.
                    break;

                // On undo of the parent insertion, the text returns to its foil if needed and the
                // parent links back to it.
                case BaseObjectEventDescription.ObjectUndoInserted:
                    // Here the result of reinsertion is not checked; the parent link below is
                    // restored either way.
                    if (Foil == null)
                        TryReinsertingIntoFoil ();
                    // reattach reference and retrace references in foil
                    // removed by DetachReferences
                    if (this.parent != null)
                        this.parent.ReAttachReferenceTo (this);

                    // Passes the undo insertion on to objects that listen to this text.
                    FireBaseObjectModifiedEvent (BaseObjectEventDescription.ObjectUndoInserted, null, true);
                    // No rebuild happens here; the restored state comes from the undo data.
                    break;

                // The parent's data changed, so wording and placement are taken again from it.
                case BaseObjectEventDescription.ObjectChanged:
                    // disable all viewman and switch
                    // undoflags to accumulated mode
                    changedViewManEnable = Document.DisableAllViewMans (ViewManEnableToggleFlags.AccumulateUpdates);
                    // As above, the finally block restores the view managers even if reinsertion
                    // or the rebuild throws.
                    try
                    {
                        // A text outside its foil first tries to rejoin, so the update below is
                        // not lost.
                        if (Foil == null)
                            TryReinsertingIntoFoil ();

                        // we are inside a foil
                        if (Foil != null)
                        {
                            // Only a text inside a foil is updated; if reinsertion failed, the
                            // change is skipped.
                            Document.ViewManRemove (this, false);
                            // Wording and placement are taken again here; the view managers were
                            // disabled above, so only the final state is drawn.
                            OnParentChanged (eventArgs);
                            // Inserted again after the change so the views show the updated text.
                            Document.ViewManInsert (this, false);
                        }
                    }
                    finally
                    {
                        // Only the call that disabled the view managers enables them again.
                        if (changedViewManEnable)
                            // reenable viewmen and perform
                            // accumulated full updates
                            Document.EnableAllViewMans (true);
                    }

                    // Changes are accumulated while the view managers are disabled, so one full
                    // update follows.
                    break;

                // The text is removed without an undo entry before the parent is replaced with the
                // undo data.
                case BaseObjectEventDescription.ObjectUndoChanged:
                    // Removal comes first so the text can be rebuilt against the restored parent.
                    Document.Remove (this, Document.UndoMode.None);

                    // Data that is not a BaseObject leaves the text removed and the parent
                    // unchanged.
                    BaseObject undoData = eventArgs.Data as BaseObject;
                    // Only with a restored object is the parent swapped and the text rebuilt.
                    if (undoData != null)
                    {
                        // ExChangeReference sets the restored object as the new parent.
                        ExChangeReference (eventArgs.Sender, undoData);
                        // The text is taken again from the restored parent.
                        OnParentChanged (eventArgs);
                    }
                    // No new insertion happens in this branch.
                    break;

                // The text follows a moved parent by the same translation; a text outside a foil
                // does not follow.
                case BaseObjectEventDescription.ObjectMoved:
                    // A text outside a foil ignores transforms of its parent.
                    if (Foil != null)
                    {
                        // Remove, apply, fire, insert again: views show the text only at its new
                        // place.
                        Document.ViewManRemove (this, false);
                        // Moves through base.Move, so automatic placement stays on.
                        OnParentTransformed (eventArgs);
                        // The same translation is passed on to listeners of this text.
                        FireBaseObjectModifiedEvent (BaseObjectEventDescription.ObjectMoved, eventArgs.Data as Vector3, true);
                        // Inserted again after the move so views show the new place.
                        Document.ViewManInsert (this, false);
                    }
                    // Moves are passed on only while the text is in a foil.
                    break;

                // Turns the text around the same center, axis and angle as the parent.
                case BaseObjectEventDescription.ObjectRotated:
                    // A text outside a foil is not rotated along.
                    if (Foil != null)
                    {
                        // The text is removed from the view managers before it changes.
                        Document.ViewManRemove (this, false);
                        // Uses the rotation data sent by the parent.
                        OnParentTransformed (eventArgs);
                        // Listeners get the same rotation data.
                        FireBaseObjectModifiedEvent (BaseObjectEventDescription.ObjectRotated, eventArgs.Data as BaseObjectEventDataRotated, true);
                        // Inserted again after the rotation.
                        Document.ViewManInsert (this, false);
                    }

                    // Rotations are passed on only while the text is in a foil.
                    break;

                // Mirrors the text with the parent's center and axis.
                case BaseObjectEventDescription.ObjectMirrored:
                    // A text outside a foil is not mirrored along.
                    if (Foil != null)
                    {
                        // The text is removed from the view managers before it changes.
                        Document.ViewManRemove (this, false);
                        // Uses the mirror data sent by the parent.
                        OnParentTransformed (eventArgs);
                        // Listeners get the same mirror data.
                        FireBaseObjectModifiedEvent (BaseObjectEventDescription.ObjectMirrored, eventArgs.Data as BaseObjectEventDataMirrored, true);
                        // Inserted again after mirroring.
                        Document.ViewManInsert (this, false);
                    }
                    // Mirroring is passed on only while the text is in a foil.
                    break;

                // A general matrix transform of the parent is applied to the text as well.
                case BaseObjectEventDescription.ObjectTransformed:
                    // A text outside a foil is not transformed along.
                    if (Foil != null)
                    {
                        // The text is removed from the view managers before it changes.
                        Document.ViewManRemove (this, false);
                        // Uses the matrix sent by the parent.
                        OnParentTransformed (eventArgs);
                        // Listeners get the same matrix.
                        FireBaseObjectModifiedEvent (BaseObjectEventDescription.ObjectTransformed, eventArgs.Data as Matrix4, true);
                        // Inserted again after the transform.
                        Document.ViewManInsert (this, false);
                    }
                    // Transforms are passed on only while the text is in a foil.
                    break;

                // Any other description from the parent is ignored.
                default:
                    // Nothing to do for unknown events.
                    break;
                }
            }
        }
        #region IBasicSerialization Members
        /// <summary>
        /// Turns the stored parent GUID back into an object once all objects of the document exist;
        /// the field is set directly, so no reference is added here.
        /// </summary>
        public override void OnReconstructReferences ()
        {
            // Base references are rebuilt first.
            base.OnReconstructReferences ();

            // An empty GUID was written for a text without a parent; any other GUID that cannot be
            // found also leaves the parent null.
            if (this.parentGuid == Guid.Empty)
                parent = null;
            else
                parent = objectDocument.FindBaseObjectByGuid (parentGuid) as BaseObject;
        }
        #endregion
        #region GUI related Members
        /// <summary>
        /// Compiles the dialog page to be used in the object's properties dialog.
        /// </summary>
        /// <param name="args">The <see cref="Brivelin.CyGUI.Base.CyDialogPageArgs"/> initializing the page controls.</param>
        public override IList PreparePageDialog (CyDialogPageArgs args)
        {
            // Without arguments no dialog pages are built.
            if (args == null)
                return null;

            // provide data and default event handling interface to enable selective data handling
            IList pages = AddDialogPages (args);
            // Data and default events go to each data object once.
            args.PageDialog.DataEventHandling = PageEventHandlingType.EachDataObjectOnce;
            // Defaults use the same handling as data.
            args.PageDialog.DefaultsEventHandling = PageEventHandlingType.EachDataObjectOnce;
            // The pages come from AddDialogPages; only the event handling is set here.
            return pages;
        }
        #endregion
        /// <summary>
        /// Populates a <see cref="SerializationInfo"/> with the data needed to serialize the target object.
        /// </summary>
        /// <param name="info">The destination <see cref="SerializationInfo"/> to populate with data.</param>
        /// <param name="context">The destination context for this serialization.</param>
        public override void GetObjectData (SerializationInfo info, StreamingContext context)
        {
            // set base object version
            this.ObjectVersion = 2;

            // let base object first add data
            base.GetObjectData (info, context);
            // BChildText specific:
            info.AddValue ("#parentGuid", parent != null ? parent.ObjectGuid : Guid.Empty);

            // Version 2:
            info.AddValue ("#childTextIndex", childTextIndex);
        }

        #region Public Properties
        /// <summary>
        /// The parent object, whose properties are the basis for this child text.
        /// </summary>
        public BaseObject Parent
        {
            // The field may still be null after deserialization until OnReconstructReferences has
            // run.
            get { return parent; }
            // The setter keeps the reference list in step with the parent: the old link is
            // removed, the new one added once.
            set
            {
                // Setting the same parent again does nothing, so no reference is removed and added
                // back.
                if (parent != value)
                {
                    // detach existing parent
                    if (parent != null)
                        RemoveReferenceTo (parent);
                    // Null is allowed and leaves the text with no parent and no parent reference.
                    parent = value;
                    // attach new parent
                    if (parent != null)
                    {
                        // No reference is added twice.
                        if (!HasReferenceTo (parent))
                            AddReferenceTo (parent);
                    }
                }
            }
        }

        /// <summary>
        /// The text child properties.
        /// </summary>
        public ChildTextProperties ChildTextProps
        {
            // Null when the text was built without a child text type.
            get
            {
                // Looks up the first ChildTextProperties in the property collection by type.
                return objectProps.GetTypedObject (typeof (ChildTextProperties)) as ChildTextProperties;
            }
        }

        /// <summary>
        /// The index of the child text.
        /// </summary>
        public int ChildTextIndex
        {
            // Fixed when the text is created; it tells the parent which of its texts this is.
            get { return childTextIndex; }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Rebuilds the text with the current properties
        /// </summary>
        public void RebuildText ()
        {
            // Public entry for taking wording and placement again from the parent.
            EstablishChildText ();
        }
        #endregion

        #region Protected Methods
        /// <summary>
        /// Called when the notified object has been changed, to adjust this object, if possible.
        /// </summary>
        /// <param name="eventArgs">The event args with the notified object going to change its parent.</param>
        protected virtual void OnParentChanged (BaseObjectEventArgs eventArgs)
        {
            // Other descriptions are ignored here.
            switch (eventArgs.Description)
            {
            // Both a change and its undo take the text again from the parent.
            case BaseObjectEventDescription.ObjectChanged:
            // Undo of a change is handled like a change.
            case BaseObjectEventDescription.ObjectUndoChanged:
                // Rebuilds wording, angle, alignment and position from the parent.
                EstablishChildText ();
                // Nothing else to do after the rebuild.
                break;
            }
        }

        /// <summary>
        /// Called when the notified object has been transformed, to adjust this object, if possible.
        /// </summary>
        /// <param name="eventArgs">The event args with the notified object going to transform itself.</param>
        protected virtual void OnParentTransformed (BaseObjectEventArgs eventArgs)
        {
            // if parent moves, this object moves, too
            switch (eventArgs.Description)
            {
            // base.Move is called rather than Move, so following the parent does not switch off
            // automatic placement.
            case BaseObjectEventDescription.ObjectMoved:
                // No undo entry; the parent's own undo covers this move.
                base.Move (eventArgs.Data as Vector3, false);
                // Move handled.
                break;
            // Rotation data of another type is ignored.
            case BaseObjectEventDescription.ObjectRotated:
                // The cast gives null for data of another type.
                BaseObjectEventDataRotated rotationData = eventArgs.Data as BaseObjectEventDataRotated;
                // Without rotation data the text is not rotated.
                if (rotationData != null)
                    this.Rotate (rotationData.Center, rotationData.Axis, rotationData.Angle, false);
                // Rotation handled.
                break;
            // Mirror data of another type is ignored.
            case BaseObjectEventDescription.ObjectMirrored:
                // The cast gives null for data of another type.
                BaseObjectEventDataMirrored mirrorData = eventArgs.Data as BaseObjectEventDataMirrored;
                // Without mirror data the text is not mirrored.
                if (mirrorData != null)
                    this.Mirror (mirrorData.Center, mirrorData.Axis, false);
                // Mirror handled.
                break;
            // A matrix of another type is ignored.
            case BaseObjectEventDescription.ObjectTransformed:
                // The cast gives null for data of another type.
                Matrix4 newTransformation = eventArgs.Data as Matrix4;
                // Without a matrix the text is not transformed.
                if (newTransformation != null)
                    this.Transform (newTransformation, false);
                // Transform handled.
                break;
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Tries to restore the reference to the owner foil using its guid.
        /// </summary>
        private bool TryReinsertingIntoFoil ()
        {
            // Calling this while still in a foil is an error; callers check Foil first.
            if (objectFoil != null)
                throw new BaseInvalidOperationException (ResourceHelper.GetString ("strMsgReinsertFromUndoRemovedOperation"));

            // If our object foil guid isn't set yet, we set it now.
            if (objectFoilGuid == Guid.Empty)
            {
                // A foil GUID that was never set is taken from the parent's foil; without either,
                // the text has nowhere to go and an exception is thrown.
                if (parent != null && parent.Foil != null)
                {
                    // The GUID is kept, so later calls use the same foil.
                    objectFoilGuid = parent.Foil.ObjectGuid;
                }
                else
                {
                    // Thrown when neither this text nor its parent knows a foil.
                    throw new BaseInvalidOperationException (String.Format ("{0}: No foil identified by GUID.", this.GetType ().Name));
                }
            }

            // retrieve our foil by GUID (we are still removed from the foil)
            BFoil foil = objectDocument.FindBaseObjectByGuid (objectFoilGuid) as BFoil;
            // A foil that cannot be found leaves the text outside, and false is returned.
            if (foil != null)
            {
                // A view specific text may only go into a BView foil and is inserted into that
                // view alone.
                if (IsViewSpecific == true)
                {
                    // Any other foil type is an error for a view specific text.
                    BView view = foil as BView;
                    // A view specific text cannot be placed into an ordinary foil.
                    if (view == null)
                        throw new BaseInvalidOperationException (String.Format ("TryReinsertingIntoFoil failed: an view specific object must only be inserted into a 'BView' type foil."));

                    // insert the object into the associated view only
                    objectDocument.InsertExclusively (this, view.View.ViewMap, Document.UndoMode.None);
                }
                else
                {
                    // insert this ourself to our foil
                    objectDocument.Insert (this, foil, Document.UndoMode.None);
                }
            }

            // Success is measured by whether a foil is set after insertion, not by which branch
            // ran.
            return (objectFoil != null);
        }

        /// <summary>
        /// Evaluates the current text provider to auto match the child object.
        /// </summary>
        private void EstablishChildText ()
        {
            // Parents that do not provide child texts leave the text unchanged.
            IChildTextProvider childProvider = parent as IChildTextProvider;
            // No provider, nothing to take over.
            if (childProvider == null)
                return;

            // A text built without a child text type keeps its own data.
            ChildTextProperties childTextProperties = this.ChildTextProps;
            // Without child text properties there are no auto flags to follow.
            if (childTextProperties == null)
                return;

            // AutoText and AutoPlace are separate: the wording can follow the parent while the
            // place stays where the user put it, and the other way round.
            if (childTextProperties.AutoText != false)
            {
                // get the possibly shortcut displayed text as a string
                TextProperties textProperties = TextProps;
                // Without text properties there is nothing to write the wording into.
                if (textProperties != null)
                {
                    // A null result from the provider keeps the current wording and size.
                    string text = childProvider.GetAutoText (childTextIndex);
                    // Only real text replaces the wording and updates the size.
                    if (text != null)
                    {
                        // set the text
                        textProperties.Text = text;
                        // update current size
                        textProperties.UpdateWorldDimensions (Application.ActiveView, ref rectHeight, ref rectWidth);
                    }
                }
            }

            // Placement is switched off by a user Move, see Move above.
            if (childTextProperties.AutoPlace != false)
            {
                // A null position keeps place, angle and alignment as they are.
                Vector3 newTextPosition = childProvider.GetAutoPosition (childTextIndex);
                // Only with a position are angle, alignment and place taken over.
                if (newTextPosition != null)
                {
                    // Angle and alignment are set only when text properties exist; the position is
                    // set either way.
                    TextProperties textProperties = this.TextProps;
                    // Without text properties only the position is taken over.
                    if (textProperties != null)
                    {
                        // Angle, horizontal and vertical alignment all come from the parent for
                        // the same index.
                        textProperties.Angle = childProvider.GetAutoAngle (childTextIndex);
                        // Horizontal alignment from the parent.
                        textProperties.TextData.HAlign = childProvider.GetAutoHAlign (childTextIndex);
                        // Vertical alignment from the parent.
                        textProperties.TextData.VAlign = childProvider.GetAutoVAlign (childTextIndex);
                    }

                    // Reset drops any earlier rotation or mirroring of the matrix, so only the
                    // parent's position remains and the angle lives in the text properties.
                    transformation.Reset ();
                    // Moves the reset matrix to the position given by the parent.
                    transformation.MoveTo (newTextPosition);
                }
            }
        }
        #endregion

        #region Private Variables
        /// <summary>
        /// The parent, of which this text is a child.
        /// </summary>
        private BaseObject parent;

        /// <summary>
        /// The index of this text, identifying its index in the text property collection in the parent object.
        /// </summary>
        private readonly int childTextIndex;

        /// <summary>
        /// A guid to be used for replacing the parent after deserialization.
        /// </summary>
        private readonly Guid parentGuid;
        #endregion
    }
}
