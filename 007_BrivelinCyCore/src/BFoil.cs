using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Security;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.UndoRedo;

namespace Brivelin.CyCore
{
    /// <summary>
    /// Summary description for BFoil. The classes derived from
    /// BFoil are collectively referred to as foils or object foils. 
    /// </summary>
    [Serializable()]
    public class BFoil : BGroup  
    {
        #region members
        /// <summary>
        /// If true, the corresponding object foil can be selected by user input.
        /// </summary>
        protected bool isSelectable;
        /// <summary>
        /// If <see langword="true"/> some or all of the objects have been modified. 
        /// </summary>
        protected bool isModified;
        /// <summary>
        /// The associated working plane for this object foil. 
        /// </summary>
        protected WorkingPlane workingPlane;
        /// <summary>
        /// The <see cref="ObjectBlackBox"/> property allows native
        /// v7 files to be read into CyCAD and written out again unchanged, 
        /// but now embedded in a CCagg file. This allows users to take their 
        /// v7 file and wrap it in a CCagg file (maybe with some CCagg objects) 
        /// and have the combination work in both CyCAD and CADRA products. 
        /// </summary>
        internal FileChunkList objectBlackBox;
        /// <summary>
        /// The undo entry opened by InitializeUpdate, if any.
        /// </summary>
        private UndoRedoEntry updateEntryOwner;
        #endregion

        #region construction
        /// <summary>
        /// Construct a <see cref="BFoil"/> object on the
        /// provided working plane (via <see cref="WorkingPlane"/>). 
        /// By default, <see cref="BFoil"/> instances are selectable.
        /// </summary>
        /// <param name="doc">The associated <see cref="Document"/>.</param>
        /// <param name="name">The object name.</param>
        /// <param name="workingPlane">The <see cref="WorkingPlane"/>
        /// associated with this object foil.</param>
        public BFoil(Document doc, string name, WorkingPlane workingPlane)
            : this(doc, name, workingPlane, true) { }

        /// <summary>
        /// Construct a <see cref="BFoil"/> object on the
        /// provided working plane (via <see cref="WorkingPlane"/>). It assumes
        /// false for <paramref name="createFoilProperties"/>.
        /// </summary>
        /// <param name="doc">The associated <see cref="Document"/>.</param>
        /// <param name="name">The object name.</param>
        /// <param name="workingPlane">The <see cref="WorkingPlane"/>
        /// associated with this object foil.</param>
        /// <param name="selectable">If <see langword="true"/>, this object
        /// foil is selectable.</param>
        public BFoil(Document doc, string name, WorkingPlane workingPlane, bool selectable)
            : this(doc, name, workingPlane, selectable, false) { }

        /// <summary>
        /// Construct a <see cref="BFoil"/> object on the
        /// provided working plane (via <see cref="WorkingPlane"/>). 
        /// </summary>
        /// <param name="doc">The associated <see cref="Document"/>.</param>
        /// <param name="name">The object name.</param>
        /// <param name="workingPlane">The <see cref="WorkingPlane"/>
        /// associated with this object foil.</param>
        /// <param name="selectable">If <see langword="true"/>, this object
        /// foil is selectable.</param>
        /// <param name="createFoilProperties">If <see langword="true"/>, this object
        /// foil has its foil properties created with default attributes set.</param>
        public BFoil(Document doc, string name, WorkingPlane workingPlane, 
            bool selectable, bool createFoilProperties)
            : base(doc, false)
        {
            // The name is stored as the group name, which NameExtended and ToString report unless
            // a derived class overrides NameExtended.
            groupName = name;
            this.workingPlane = workingPlane;

            // Only BFoilInternal and BFoilBlackBox pass false here; the public three-argument
            // constructor always makes a selectable foil.
            isSelectable = selectable;
            // create default properties if needed
            if(createFoilProperties)
            {
                // The working plane is dereferenced here, so createFoilProperties must be false
                // whenever workingPlane is null, as BFoilBlackBox does.
                FoilProperties props = new FoilProperties();
                // The level starts at the plane's z, so OnAppliedData sees no level change until
                // the user edits it; a plane at z = 2.5 gives Level 2.5.
                props.Level = this.workingPlane.PlanePoint.z;
                props.ObjectName = name;
                // The returned index is not used; FoilProps later finds these properties by type,
                // not by position.
                int index = objectProps.Add(props);
            }
        }

        /// <summary>
        /// Copy constructor. The provided object must not
        /// be <see langword="null"/>.
        /// </summary>
        /// <param name="source">The object to be copied.</param>
        public BFoil(BFoil source)            
            : base(source)
        {
            // Selectability and the modified flag are copied so an undo or clone copy behaves like
            // the source in selection and save prompts.
            isSelectable = source.isSelectable;
            isModified = source.isModified;

            // very important to copy the working plane
            workingPlane = new WorkingPlane(source.workingPlane);
            // copy the origianl object blackbox
            if( source.objectBlackBox != null )
                objectBlackBox = source.objectBlackBox.Copy();
            else
                objectBlackBox = null;

        }

        /// <summary>
        /// Serialization constructor.
        /// </summary>
        /// <param name="info">The serialized object data.</param>
        /// <param name="context">The source and destination of the serialized data.</param>
        protected BFoil(SerializationInfo info, StreamingContext context) 
            : base(info, context)
        {
            // Only isSelectable and workingPlane are read back; isModified and objectBlackBox are
            // not stored by GetObjectData, so they come back as false and null.
            isSelectable = (bool)info.GetValue("isSelectable", typeof(bool));
            workingPlane = (WorkingPlane)info.GetValue("workingPlane", typeof(WorkingPlane));
        }
        #endregion

        #region disposable pattern

        /// <summary>
        /// IDisposable Pattern. 
        /// </summary>
        private bool disposed = false;

        /// <summary>
        /// Disposing a foil disposes each legacy chunk it holds, which is why copies must never
        /// share the objectBlackBox list.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            try
            {
                // The disposed flag makes a second Dispose call skip the chunk loop, while the
                // finally block still passes the call on to the base class.
                if( !this.disposed )
                {                 
                    if( disposing )
                    {
                        if (objectBlackBox != null)
                        {
                            foreach (FileChunk chunk in objectBlackBox)
                            {
                                chunk.Dispose();
                            }
                        }
                    }
                    this.disposed = true;
                }
            }
            finally
            {
                // This is in finally so the base class still releases its resources even when
                // disposing a chunk throws.
                base.Dispose( disposing );
            }
        }
        #endregion

        #region member access

        /// <summary>
        /// Get the name of this <see cref="BFoil"/>. Should be overridden
        /// by derived classes for more desirable behaviors.
        /// </summary>
        public virtual string NameExtended
        {
            get { return groupName; }
        }


        /// <summary>
        /// Get a value indicating if this <see cref="BFoil"/>
        /// instance is selectable.
        /// </summary>
        public virtual bool IsSelectable
        {
            get { return isSelectable; }
        }
        
        /// <summary>
        /// After loading: the layer counts as unchanged.
        /// </summary>
        internal void ResetChangedProperties(object properties)
        {
            isModified = false;
        }

        /// <summary>
        /// If <see langword="true"/> the content of the entire object foil has been modified
        /// and has not been saved to disk since its last modification. This may be reset to 
        /// <see langword="false"/> at any time. Changes that can be detected include adding
        /// new objects and modifying existing objects.
        /// </summary>
        public bool Modified
        {
            get { return isModified; }
            set { isModified = value; }
        }

        /// <summary>
        /// Get or set a value indicating the associated
        /// <see cref="WorkingPlane"/> instance of this foil.
        /// <remarks>
        /// Handling references to working plane at the time
        /// the deserialization event occurs has not been implemented:
        /// when the input stream contains no working plane information,
        /// no working plane is looked up in the active documents.
        /// </remarks>
        /// </summary>
        public virtual WorkingPlane WorkingPlane
        {
            get { return workingPlane; }
            set { workingPlane = value; }
        }

        /// <summary>
        /// This property allows native
        /// v7 files to be read into CyCAD and written out again unchanged, 
        /// but now embedded in a CCagg file. This allows users to take their 
        /// v7 file and wrap it in a CCagg file (maybe with some CCagg objects) 
        /// and have the combination work in both CyCAD and CADRA products. 
        /// </summary>
        public FileChunkList ObjectBlackBox
        {
            get 
            {
                if (objectBlackBox != null)
                    return objectBlackBox;

                return null ; 
            }
        }

        /// <summary>
        /// Get the <see cref="FoilProperties"/> instance associated
        /// with this <see cref="BFoil"/> instance or <see langword="null"/>.
        /// </summary>
        public FoilProperties FoilProps
        {
            get 
            {
                // The result is null when no FoilProperties was added, for example when a foil was
                // built with createFoilProperties false.
                return objectProps.GetTypedObject(typeof(FoilProperties)) as FoilProperties;
            }
        }
        #endregion

        #region overridable methods

        /// <summary>
        /// Update this foil after a modification. When the foil was
        /// replaced by an undo operation, all contained objects are
        /// moved to the restored foil and their views are refreshed.
        /// </summary>
        /// <param name="eventArgs">The modification notification.</param>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            // After an undo restores a saved copy of this foil, each object is moved into that
            // copy. The view removal must come before the owner changes and the reinsert after it,
            // so the views drop the old entry and pick up the new owner.
            if (eventArgs.Description == BaseObjectEventDescription.ObjectUndoChanged)
            {
                BFoil undoFoil = eventArgs.Data as BFoil;
                if (undoFoil != null)
                {
                    foreach (BaseObject baseObject in baseObjectList)
                    {
                        this.Document.ViewManRemove(baseObject, false);
                        // Only objectFoil is changed. objectFoilGuid is left as it is, which stays
                        // correct only if the restored foil keeps this foil's Guid.
                        baseObject.objectFoil = undoFoil;
                        this.Document.ViewManInsert(baseObject, false);
                    }
                }
            }
        }

        /// <summary>
        /// Get the localized type name of this object foil.
        /// </summary>
        /// <param name="nameCase">The requested form of the name.</param>
        /// <returns>The type name.</returns>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.Singular:
                    return ResourceHelper.GetString("hBFoil.typeName");
                case TypeNameCase.Plural:
                    return ResourceHelper.GetString("hBFoil.typeNamePlural");
                case TypeNameCase.Short:
                    return ResourceHelper.GetString("hBFoil.typeNameShort");
                default:
                    return base.GetTypeName(nameCase);
            }
        }

        /// <summary>
        /// Apply the foil properties: the object name and the
        /// working plane level are taken over.
        /// </summary>
        /// <param name="eventArgs">The applied data.</param>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            // The base call runs first so the applied data reaches the FoilProperties before its
            // name and level are read.
            base.OnAppliedData(eventArgs);

            FoilProperties props = FoilProps;
            if (props != null)
            {
                groupName = props.ObjectName;
                // The plane's z is set in place, so every holder of this WorkingPlane instance
                // sees the new level.
                workingPlane.PlanePoint.z = props.Level;
            }
        }

        /// <summary>
        /// Make an 'IUndoable' clone of this object. The created clone will
        /// overwrite its <see cref="BaseObject.Guid"/> with its own when
        /// done by the undo manager.
        /// </summary>
        /// <returns>The cloned <see cref="object"/>.</returns>
        public override object CloneUndo()
        {
            // The copy keeps this foil's Guid so the undo manager can match it back to this foil.
            return new BFoil(this);
        }

        /// <summary>
        /// Make a clone of this instance.
        /// </summary>
        /// <returns>Ret a new instance of this object.</returns>
        public override object Clone()
        {
            // Unlike CloneUndo, a plain clone gets a fresh Guid so it can sit in the document
            // alongside the original.
            return new BFoil(this) { objectGuid = System.Guid.NewGuid() };
        }

        //
        // GroupDialog methods and properties
        //

        public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
        {
            // page dialog needed?
            if (args == null)
                return null;
            
            // create the pages
            IList pages = AddDialogPages(args);

            // specify what to do with data and defaults
            args.PageDialog.DataEventHandling = 
                PageEventHandlingType.OnSelChangedApply
                | PageEventHandlingType.OnButtonApply;
            
            // Defaults get the same apply-on-selection-change and apply-on-button rules as the
            // data.
            args.PageDialog.DefaultsEventHandling =
                PageEventHandlingType.OnSelChangedApply
                | PageEventHandlingType.OnButtonApply;

            return pages;
        }        

        #endregion // overridable methods

        #region virtuals

        /// <summary>
        /// Add a <see cref="BaseObject"/> to this <see cref="BFoil"/>. This
        /// method will set the <see cref="BaseObject.Foil"/> property to this
        /// instance of <see cref="BFoil"/>. It is the preferred method for 
        /// adding a <see cref="BaseObject"/>.
        /// </summary>
        /// <param name="baseObject">The object to be added.</param>
        /// <remarks>
        /// Notifications are not sent in this method.  If notifications are to be sent,
        /// use 'BaseObjectList.Add'.
        /// </remarks>
        public override void AddBaseObject(BaseObject baseObject)
        {
            if (baseObject == null)
            {
                throw new BaseArgumentNullException("baseObject");
            }

            // The list entry, the owner reference and the owner Guid are set together.
            // FinalizeRemove matches objects on the Guid and the other update steps match on Foil,
            // so all three must agree.
            baseObjectList.Add(baseObject);
            baseObject.objectFoil = this;
            baseObject.objectFoilGuid = this.ObjectGuid;
        }

        /// <summary>
        /// Remove a <see cref="BaseObject"/> from this <see cref="BFoil"/>. This
        /// method will reset the <see cref="BaseObject.Foil"/> property
        /// of the provided object. It is the preferred method for removing a <see cref="BaseObject"/>.
        /// </summary>
        /// <param name="baseObject">The object to be removed.</param>
        /// <remarks>
        /// Notifications are not sent in this method.  If notifications are to be sent,
        /// use 'BaseObjectList.Remove'.
        /// </remarks>
        public override void RemoveBaseObject(BaseObject baseObject)
        {
            if (baseObject == null)
            {
                throw new BaseArgumentNullException("baseObject");
            }

            baseObjectList.Remove(baseObject);
            // objectFoilGuid is left unchanged, so after removal the object still carries this
            // foil's Guid even though Foil is null.
            baseObject.objectFoil = null;
        }

        /// <summary>
        /// Since this object implements ISerializable, it needs to
        /// also implement this method.
        /// </summary>
        /// <param name="info">The serialized object data.</param>
        /// <param name="context">The source and destination of the serialized data.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("isSelectable", isSelectable);
            info.AddValue("workingPlane", workingPlane);
        }
        #endregion

        #region events

        public event EventHandler ReconstructedReferences;

        #endregion // events

        #region members 
        /// <summary>
        /// Get a string representation of this <see cref="BFoil"/>.
        /// </summary>
        /// <returns>A new <see cref="string"/>.</returns>
        public override string ToString()
        {
            return string.Format("{0} [{1}]", GetType().Name, this.NameExtended);
        }


        /// <summary>
        /// Get the drop-level value used when foil-data or
        /// datapoints inserted on this foil. If the foil
        /// has a 3D working-plane, the method usually results
        /// to return the z-point, but since the foil creates
        /// the data, the foil behavior should take over.
        /// </summary>
        /// <param name="x">The x-coordinate.</param>
        /// <param name="y">The y-coordinate.</param>
        /// <param name="bottom">Bottom when TRUE, Top when FALSE.</param>
        /// <returns>The top or bottom drop level for the foil container.</returns>
        public virtual double GetDropLevel(double x, double y, bool bottom)
        {
            // A foil without a plane, such as the black box foil, drops data at level 0.0. The x,
            // y and bottom arguments are not used here.
            if (workingPlane != null)
            {
                return workingPlane.PlanePoint.z;
            }

            return 0.0;
        }

        /// <summary>
        /// Get the drop-level value used when foil-data or
        /// datapoints inserted on this foil. If the foil
        /// has a 3D working-plane, the method usually results
        /// to return the z-point, but since the foil creates
        /// the data, the foil behavior should take over.
        /// of true.
        /// </summary>
        /// <param name="x">The x-coordinate.</param>
        /// <param name="y">The y-coordinate.</param>        
        /// <returns>The bottom drop level for the foil container.</returns>
        public virtual double GetDropLevel(double x, double y)
        {
            // A caller that gives no side gets the bottom level.
            return GetDropLevel(x, y, true);
        }

        #region group foil CRUD methods

        /// <summary>
        /// Initialize the updating of the provided managed objects. The objects
        /// will be added to the undo manager and prepared for the update.
        /// </summary>
        /// <param name="objects">The objects to be removed.</param>
        /// <returns>The initialize result.</returns>
        public virtual FoilUpdateResult InitializeInsert(BaseObjectCollList objects)
        {
            // The result stays null when there is no document, no objects or no undo manager. The
            // Finalize step then does not re-enable the views.
            FoilUpdateResult initResult = null;

            // Insert always returns null without an undo manager, so views are never disabled and
            // objects are not prepared in that case.
            if (objectDocument != null)
            {
                if (objects != null)
                {
                    if (objectDocument.DocUndoManager != null)
                    {
                        // disable views
                        initResult = new FoilUpdateResult(objectDocument.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates));

                        foreach (BaseObject o in objects)
                        {
                            // update the object
                            o.InitializeInsert();
                        }
                    }
                }
            }

            return initResult;
        }

        /// <summary>
        /// Finalize the insert of the provided managed objects. the
        /// objects will be added to the undo manager and prepared for the
        /// insert. All appropriate notifications will be created for object
        /// insertion. All undo-capable objects will be inserted in the current
        /// undo entry.
        /// </summary>
        /// <param name="objects">The objects to be finally inserted.</param>
        /// <param name="undoMode">The method used to add objects to undo manager. If
        /// no entry needs to be opened or created, close it first.</param>
        /// <param name="initializeResult">The result data that determines how to actually
        /// add the objects in the final part of the update.</param>
        public virtual void FinalizeInsert(BaseObjectCollList objects, Document.UndoMode undoMode, FoilUpdateResult initializeResult)
        {
            // In CreateItem mode objects are recorded only when the document has an undo
            // manager.
            if ((objectDocument == null) || (objects == null))
                return;

            // Objects are neither checked against this foil nor added to it here, so the caller
            // must add them before finalizing the insert.
            foreach (BaseObject baseObject in objects)
            {
                // The document is notified before the object's own finalize step and before it is
                // viewed, so listeners see it before it is drawn.
                BaseObjectEventArgs args = new BaseObjectEventArgs(baseObject, BaseObjectEventDescription.ObjectDocInserted, objectDocument);
                objectDocument.OnDocumentBaseObjectModified(args);

                baseObject.FinalizeInsert();

                // add to undo manager
                if (undoMode == Document.UndoMode.CreateItem && objectDocument.DocUndoManager != null)
                {
                    // add the object to transaction
                    if (objectDocument.DocUndoManager.CurrentEntry != null)
                    {
                        objectDocument.DocUndoManager.AddElement(baseObject);
                    }
                }

                // view the object
                objectDocument.ViewManInsert(baseObject, false);
            }

            // Views are re-enabled only when the matching Initialize call actually disabled them,
            // so nested updates leave the outer batch alone.
            if (initializeResult != null)
            {
                if (initializeResult.EnableAllViewMans)
                    objectDocument.EnableAllViewMans(true);
            }
        }

        /// <summary>
        /// Initialize the removal of the provided managed objects. The objects
        /// will be added to the undo manager and prepared for the removal.
        /// </summary>
        /// <param name="objects">The objects to be removed.</param>
        /// <param name="undoMode">The method used to add objects to undo manager. If
        /// no entry needs to be opened or created, close it first.</param>
        /// <returns>The initialize result.</returns>
        public virtual FoilUpdateResult InitializeRemove(BaseObjectCollList objects, Document.UndoMode undoMode)
        {
            // The same result must be passed to FinalizeRemove so the views disabled here are
            // re-enabled exactly once.
            FoilUpdateResult initResult = null;

            if (objectDocument != null)
            {
                if (objects != null)
                {
                    if (objectDocument.DocUndoManager != null)
                    {
                        // disable views
                        initResult = new FoilUpdateResult(objectDocument.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates));

                        foreach (BaseObject o in objects)
                        {
                            // Objects that belong to another foil are skipped, so a mixed
                            // collection only records and prepares this foil's objects.
                            if (o.Foil == this)
                            {
                                // add to undo manager
                                if (undoMode == Document.UndoMode.CreateItem)
                                {
                                    if (objectDocument.DocUndoManager.CurrentEntry != null)
                                    {
                                        // The object is recorded for undo before InitializeRemove
                                        // changes it, so the entry holds its state from before the
                                        // removal.
                                        objectDocument.DocUndoManager.AddElement(o);
                                    }
                                }

                                o.InitializeRemove();
                            }
                        }
                    }
                }
            }

            return initResult;
        }

        /// <summary>
        /// Finalize the removal of the provided managed objects. the 
        /// objects will be added to the undo manager and prepared for the 
        /// removal. All appropriate notifications will be created for object 
        /// removal. All undo-capable objects will be removed in the current
        /// undo entry.
        /// </summary>
        /// <param name="objects">The objects to be finally removed.</param>
        /// <param name="initializeResult">The result data that determines how to actually
        /// add the objects in the final part of the update.</param>
        public virtual void FinalizeRemove(BaseObjectCollList objects, FoilUpdateResult initializeResult)
        {
            // Removal matches on objectFoilGuid rather than Foil. It therefore relies on
            // AddBaseObject having set the Guid.
            if ((objectDocument == null) || (objects == null))
                return;

            // The loop does not change the caller's collection. RemoveBaseObject changes only this
            // foil's own list.
            foreach (BaseObject baseObject in objects)
            {
                // do not add objects not in this foil.
                if (baseObject.objectFoilGuid == this.objectGuid)
                {
                    // remove view first
                    objectDocument.ViewManRemove(baseObject, false);
                    
                    // remove element from foil's collection
                    this.RemoveBaseObject(baseObject);

                    // fire notification of the objects
                    BaseObjectEventArgs args = new BaseObjectEventArgs(baseObject, BaseObjectEventDescription.ObjectDocRemoved, objectDocument);
                    // The object has already left the view and the foil when listeners hear of the
                    // removal.
                    objectDocument.OnDocumentBaseObjectModified(args);

                    // call virtual function on the foil.
                    baseObject.FinalizeRemove(this);                    
                }
            }

            if (initializeResult != null)
            {
                if (initializeResult.EnableAllViewMans)
                    objectDocument.EnableAllViewMans(true);
            }
        }

        /// <summary>
        /// Initialize the transformation of this instance with certain
        /// objects maintained in the given object collection. Add all to undo
        /// if and only if the undo is switched on.
        /// </summary>
        /// <param name="objects">The objects to be inserted.</param>
        /// <param name="undoMode">The method used to add objects to undo manager. If
        /// no entry needs to be opened or created, close it first.</param>
        /// <returns>The initialize result.</returns>
        public virtual FoilUpdateResult InitializeTransform(BaseObjectCollList objects, Document.UndoMode undoMode)
        {
            // When there is no undo manager, null is returned and no view is removed, so the
            // finalize step's reinsert finds no earlier removal.
            FoilUpdateResult initResult = null;

            if (objectDocument != null)
            {
                if (objects != null)
                {
                    if (objectDocument.DocUndoManager != null)
                    {
                        // disable views
                        initResult = new FoilUpdateResult(objectDocument.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates));

                        foreach (BaseObject o in objects)
                        {
                            if (o.Foil == this)
                            {
                                // add to undo manager
                                if (undoMode == Document.UndoMode.CreateItem)
                                {
                                    if (objectDocument.DocUndoManager.CurrentEntry != null)
                                    {
                                        // A return of false from AddElement is not acted on; the
                                        // transform goes ahead without an undo record for that
                                        // object.
                                        bool ret = objectDocument.DocUndoManager.AddElement(o);
                                    }
                                }

                                // update object views
                                objectDocument.ViewManRemove(o, false);
                               
                                // update the object
                                o.InitializeTransform();
                            }
                        }
                    }
                }
            }

            // Each object taken out of the views here is put back in FinalizeTransform after it
            // has moved.
            return initResult;
        }

        /// <summary>
        /// Finalize the transformation of the provided managed objects. the
        /// objects will be added to the undo manager and prepared for the transform.
        /// All appropriate notifications will be created for object transformation. 
        /// All undo-capable objects will be transformed in the current undo entry.
        /// </summary>
        /// <param name="objects">The objects to be transformed.</param>
        /// <param name="eventDescription">The notification type to describe the transformation change.</param>
        ///<param name="eventData">Data or object that describes the notification. Array data will be
        /// cast into a <see cref="Vector3List"/>.</param>
        /// <param name="initializeResult">The result data that determines how to actually
        /// update the objects in the final part of the update.</param>
        public virtual void FinalizeTransform(BaseObjectCollList objects, BaseObjectEventDescription eventDescription, object eventData, FoilUpdateResult initializeResult)
        {
            // This must get the same collection as InitializeTransform so that every object
            // removed from the views is put back.
            if ((objectDocument == null) || (objects == null))
                return;

            // cast eventData
            Vector3List details = eventData as Vector3List;

            foreach (BaseObject baseObject in objects)
            {
                // do not add objects not in this foil.
                if (baseObject.Foil == this)
                {
                    // One vector per object is chosen by its position in the collection. For
                    // example, with 3 objects and 2 vectors, the third object gets vector 0.
                    Vector3 vector = null;
                    if (details != null)
                    {
                        // IndexOf finds the first match, so a duplicate entry reuses the vector of
                        // its first position.
                        int index = objects.IndexOf(baseObject);
                        // An empty vector list still reaches details[0] and throws, so a list
                        // passed as data must hold at least one vector.
                        if (index < 0 || index >= details.Count)
                        {
                            // out of range of 'data', use first element
                            vector = details[0];
                        }
                        else
                        {
                            // in range of 'data', use correct element
                            vector = details[index];
                        }
                    }

                    // create event args
                    BaseObjectEventArgs modArgs = null;
                    // When no vector was chosen, the raw event data is passed on unchanged to the
                    // object.
                    if (vector != null)
                    {
                        modArgs = new BaseObjectEventArgs(
                                    baseObject,
                                    eventDescription,
                                    vector);
                    }
                    else
                    {
                        modArgs = new BaseObjectEventArgs(
                                    baseObject,
                                    eventDescription,
                                    eventData);
                    }

                    // update object
                    baseObject.RaiseBaseObjectModified(modArgs);
                    // The geometry notice comes first, then the object's own update, then its
                    // finalize step. Only after these is it viewed again with its new geometry.
                    baseObject.UpdateModified(modArgs);
                    baseObject.FinalizeTransform();
                    
                    // re-add object to view
                    objectDocument.ViewManInsert(baseObject, false);

                    // create event for update
                    BaseObjectEventArgs updateArgs = null;
                    if (vector != null)
                    {
                        updateArgs = new BaseObjectEventArgs(
                                        baseObject,
                                        BaseObjectEventDescription.ObjectFinalizedTransform,
                                        vector);
                    }
                    else
                    {
                        updateArgs = new BaseObjectEventArgs(
                                        baseObject,
                                        BaseObjectEventDescription.ObjectFinalizedTransform,
                                        eventData);
                    }

                    // The second notice tells listeners that the object is back in the views.
                    baseObject.RaiseBaseObjectModified(updateArgs);
                }
            }

            if (initializeResult != null)
            {
                if (initializeResult.EnableAllViewMans)
                    objectDocument.EnableAllViewMans(true);
            }
        }

        /// <summary>
        /// Initialize the resizing of the provided managed objects. The object
        /// will be added to the undo manager and prepared for the resize.
        /// </summary>
        /// <param name="objects">The objects to be removed.</param>
        /// <param name="undoMode">The method used to add objects to undo manager. If
        /// no entry needs to be opened or created, close it first.</param>
        /// <returns>The initialize result.</returns>
        public virtual FoilUpdateResult InitializeResize(BaseObjectCollList objects, Document.UndoMode undoMode)
        {
            // This follows the InitializeTransform rules: only this foil's objects are recorded
            // and taken out of the views.
            FoilUpdateResult initResult = null;

            if ((objectDocument != null) && (objects != null))
            {
                if (objectDocument.DocUndoManager != null)
                {
                    // disable views
                    initResult = new FoilUpdateResult(objectDocument.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates));

                    foreach (BaseObject o in objects)
                    {
                        if (o.Foil == this)
                        {
                            // add to undo manager
                            if (undoMode == Document.UndoMode.CreateItem)
                            {
                                if (objectDocument.DocUndoManager.CurrentEntry != null)
                                {
                                    // A false return is ignored here too; the resize goes on
                                    // without an undo record for that object.
                                    bool ret = objectDocument.DocUndoManager.AddElement(o);
                                }
                            }

                            // update object views
                            objectDocument.ViewManRemove(o, false);

                            // update the object
                            o.InitializeResize();
                        }
                    }
                }
            }

            return initResult;
        }

        /// <summary>
        /// Finalize the resize of the provided managed objects. the
        /// objects will be added to the undo manager and prepared for the resize.
        /// All appropriate notifications will be created for object resize. 
        /// All undo-capable objects will be resized in the current undo entry.
        /// </summary>
        /// <param name="objects">The objects to be resized.</param>
        /// <param name="eventDescription">The notification type to describe the resize change.</param>
        ///<param name="eventData">Data or object that describes the notification. Array data will be
        /// cast into a <see cref="List{BaseObjectEventDataResized}"/>.</param>
        /// <param name="initializeResult">The result data that determines how to actually
        /// update the objects in the final part of the update.</param>
        public virtual void FinalizeResize(BaseObjectCollList objects, BaseObjectEventDescription eventDescription, 
                                           object eventData, FoilUpdateResult initializeResult)
        {
            if ((objectDocument == null) || (objects == null))
                return;

            // cast eventData
            List<BaseObjectEventDataResized> details = eventData as List<BaseObjectEventDataResized>;

            foreach (BaseObject baseObject in objects)
            {
                // do not add objects not in this foil.
                if (baseObject.Foil == this)
                {
                    BaseObjectEventDataResized resizeData = null;
                    if (details != null)
                    {
                        // Resize data is matched by position. Out-of-range indexes use the first
                        // element, and an empty list throws.
                        int index = objects.IndexOf(baseObject);
                        if (index < 0 || index >= details.Count)
                        {
                            // out of range of 'data', use first element
                            resizeData = details[0];
                        }
                        else
                        {
                            // in range of 'data', use correct element
                            resizeData = details[index];
                        }
                    }

                    // create event args
                    BaseObjectEventArgs modArgs = new BaseObjectEventArgs(
                                                                baseObject,
                                                                eventDescription,
                                                                resizeData);

                    // update object
                    baseObject.RaiseBaseObjectModified(modArgs);
                    // When no resize data was found, the object receives null as the event data.
                    baseObject.UpdateModified(modArgs);
                    baseObject.FinalizeResize();

                    // re-add object to view
                    objectDocument.ViewManInsert(baseObject, false);

                    // create event for update
                    BaseObjectEventArgs updateArgs = new BaseObjectEventArgs(
                                                                baseObject,
                                                                BaseObjectEventDescription.ObjectFinalizedResize,
                                                                resizeData);

                    baseObject.RaiseBaseObjectModified(updateArgs);
                }
            }

            // The views are re-enabled only after every object has been put back, so the update is
            // shown in one pass.
            if (initializeResult != null)
            {
                if (initializeResult.EnableAllViewMans)
                    objectDocument.EnableAllViewMans(true);
            }
        }

        /// <summary>
        /// Initialize the updating of this instance with certain
        /// objects to be removed and re-inserted by this method in a single operation.
        /// Any property change causing geometric invalidation may use
        /// this method.
        /// </summary>
        /// <param name="objects">The objects to modify.</param>
        /// <param name="undoText">The undo text description.</param>
        /// <param name="addUndoTypeText">Custom code.</param>
        /// <returns>The initialize result.</returns>
        public virtual FoilUpdateResult InitializeUpdate(BaseObjectCollList objects,
                            string undoText, bool addUndoTypeText)
        {
            // Unlike the other Initialize methods, this one does not check objects for null; a
            // null collection throws when the loop starts.
            FoilUpdateResult initResult = null;

            if (objectDocument != null)
            {
                if (objectDocument.DocUndoManager != null)
                {
                    // disable views
                    initResult = new FoilUpdateResult(objectDocument.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates));
                    
                    // open undo per change
                    if (objectDocument.DocUndoManager.CurrentEntry == null)
                    {
                        // An entry is opened only when none is open, so the change joins an outer
                        // transaction if the caller already started one.
                        bool ret = objectDocument.DocUndoManager.OpenEntry(
                                UndoManager.UndoType.Changed,
                                undoText, null, addUndoTypeText);
                        updateEntryOwner = objectDocument.DocUndoManager.CurrentEntry;
                    }

                    foreach (BaseObject o in objects)
                    {
                        if (o.Foil == this)
                        {
                            //Add to Undo undo buffer
                            if (objectDocument.DocUndoManager.CurrentEntry != null)
                            {
                                // Objects are recorded before the caller changes them, so undo
                                // restores their state from before the update.
                                objectDocument.DocUndoManager.AddElement(o);
                            }

                            // update object views
                            objectDocument.ViewManRemove(o, false);
                        }
                    }
                }
            }

            // The caller changes the objects between this call and FinalizeUpdate, while they are
            // out of the views.
            return initResult;
        }

        /// <summary>
        /// Finalize the update of the provided managed objects. the
        /// objects will be added to the undo manager and prepared for the update.
        /// All appropriate notifications will be created for object update. 
        /// All undo-capable objects will be updated in the current undo entry.
        /// </summary>
        /// <param name="objects">The objects to be updated.</param>
        /// <param name="initializeResult">The result data that determines how to actually
        /// update the objects in the final part of the update.</param>
        public virtual void FinalizeUpdate(BaseObjectCollList objects, FoilUpdateResult initializeResult)
        {
            // When there is no document or undo manager, this method only re-enables views;
            // objects are not viewed again.
            if (objectDocument != null)
            {
                if (objectDocument.DocUndoManager != null)
                {
                    // finalize a potential undo entry
                    if (objectDocument.DocUndoManager.CurrentEntry != null
                        && objectDocument.DocUndoManager.CurrentEntry == updateEntryOwner)
                    {
                        // Only an entry opened by this foil's InitializeUpdate is closed here,
                        // so an outer caller's transaction stays open.
                        updateEntryOwner = null;
                        objectDocument.DocUndoManager.CloseEntry();
                    }

                    // The count numbers only this foil's objects, starting at 1. With objects A, B
                    // and C where B is on another foil, A gets 1 and C gets 2.
                    int count = 0;
                    foreach (BaseObject o in objects)
                    {
                        if (o.Foil == this)
                        {
                            // The count is increased before the event is built, so the first
                            // matching object gets 1, not 0.
                            count++;

                            // create event args
                            BaseObjectEventArgs modArgs = new BaseObjectEventArgs(o,
                                                                BaseObjectEventDescription.ObjectChanged,
                                                                new IntegerObject(count));

                            // update object
                            o.RaiseBaseObjectModified(modArgs);
                            // The object is told of the change before it is put back in the views,
                            // and told again after, with the finalized-update notice.
                            o.UpdateModified(modArgs);

                            // update object views
                            objectDocument.ViewManInsert(o, false);

                            // create event for update
                            BaseObjectEventArgs updateArgs = new BaseObjectEventArgs(o,
                                                                    BaseObjectEventDescription.ObjectFinalizedUpdate,
                                                                    null);

                            o.RaiseBaseObjectModified(updateArgs);
                        }
                    }
                }
            }

            if (initializeResult != null)
            {
                if (initializeResult.EnableAllViewMans)
                    objectDocument.EnableAllViewMans(true);
            }
        }

        /// <summary>
        /// Begin an object undo operation which consists of restoring a collection of
        /// objects into the document, and then replacing all foils that contain some
        /// portion of those objects.
        /// </summary>
        /// <returns>The initialize result.</returns>
        public virtual FoilUpdateResult InitializeUndoReplaceObjects()
        {
            // Only the views are disabled here. Restoring objects and replacing foils is left to
            // the caller, between this call and FinalizeUndoReplaceObjects.
            FoilUpdateResult initResult = null;

            if (objectDocument != null)
            {
                // disable views
                initResult = new FoilUpdateResult(objectDocument.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates));
            }

            return initResult;
        }

        /// <summary>
        /// Finalize the undo operation of the provided managed objects. The objects
        /// will be added to the undo manager and prepared for the update.
        /// All appropriate notifications will be created for object update. 
        /// </summary>
        /// <param name="initializeResult">The result data that determines how to actually
        /// update the objects in the final part of the update.</param>
        public virtual void FinalizeUndoReplaceObjects(FoilUpdateResult initializeResult)
        {
            // The result is null when there is no document, so objectDocument is not used in that
            // case.
            if (initializeResult != null)
            {
                if (initializeResult.EnableAllViewMans)
                    objectDocument.EnableAllViewMans(true);
            }
        }

        #endregion

        #endregion
        #region eventing

        /// <summary>
        /// Handlers are called on the caller's thread with this foil as the sender; with no
        /// subscribers nothing happens.
        /// </summary>
        internal void RaiseReconstructedReferences(EventArgs e)
        {
            if (ReconstructedReferences != null)
                ReconstructedReferences(this, e);
        }

        #endregion // eventing
    }
}
