using System;
using System.Runtime.Serialization;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Serialization;
using Brivelin.CyGUI;

namespace Brivelin.CyCore
{
    /// <summary>
    /// Provides a base class for classes that manage a set of <see cref="IViewMap"/>s showing all
    /// <see cref="BaseObject"/>s of a <see cref="Document"/>.
    /// </summary>
    [Serializable]
    public abstract class ViewMan : ViewMapCollList, ISerializable, IDeserializationCallback, ICloneable
    {
        /// <summary>
        /// The version number written by GetObjectData. Streams from older files read as lower
        /// versions.
        /// </summary>
        private const int VersionViewManDefault = 3;

        protected Document document;
        protected Guid viewManGuid;
        protected Visibility viewVisibilities;
        protected Visibility lastVisibilities;
        private uint viewManFlags;
        private int viewManVersion;
        private bool viewManFrozen;

        /// <summary>
        /// Guid.Empty is kept when the stream does not provide a key.
        /// </summary>
        private Guid viewManKey = Guid.Empty;

        /// <summary>
        /// Initializes a new instance of the <c>ViewMan</c> class.
        /// </summary>
        /// <param name="doc">The associated <see cref="Document"/>.</param>
        public ViewMan(Document doc)
        {
            IsUnique = true;
            this.document = doc;
            viewManGuid = Guid.NewGuid();
            viewVisibilities = new Visibility();
            this.lastVisibilities = new Visibility();
            viewManVersion = VersionViewManDefault;
        }
        /// <summary>
        /// Initializes a new instance of the <c>ViewMan</c> class.
        /// </summary>
        /// <param name="source">An instance of a <c>ViewMan</c> already existing, is being used as the new one.</param>
        public ViewMan(ViewMan source)
        {
            // The Guid is shared with the source, not regenerated, so the copy counts as the same
            // view manager. The visibilities are cloned so the copy's changes do not reach the
            // source. The frozen state is not copied and starts unfrozen.
            IsUnique = true;
            document = source.document;
            viewManGuid = source.viewManGuid;
            viewVisibilities = (Visibility)source.viewVisibilities.Clone();
            lastVisibilities = (Visibility)source.lastVisibilities.Clone();
            viewManFlags = source.viewManFlags;
            viewManVersion = source.viewManVersion;
            viewManKey = source.viewManKey;
        }
        /// <summary>
        /// Called when deserializing the object.
        /// </summary>
        /// <param name="info">The <c>SerializationInfo</c> to read the data from.</param>
        /// <param name="context">The source and destination of the serialized stream.</param>
        protected ViewMan(SerializationInfo info, StreamingContext context)
        {
            // The document is not read from the stream. It is set later through ViewManDoc, and
            // OnDeserializationFinished uses it. lastVisibilities stays null until
            // OnDeserializationFinished clones it.
            IsUnique = true;
            viewManGuid = (Guid)info.GetValue("viewManGuid", typeof(Guid));
            viewVisibilities = (Visibility)info.GetValue("viewVisibilities", typeof(Visibility));
            viewManFlags = (uint)info.GetValue("viewManFlags", typeof(uint));

            SerializationContext serContext = context.Context as SerializationContext;
            // The version is read only when a DocumentLoader loads a file newer than file version
            // 0.1. Otherwise it is taken as 0, which also skips the key below.
            if (serContext != null && serContext.CurrentLoader is Brivelin.CyCore.Serialization.DocumentLoader
                && (serContext.FileVersionLow > 1 || serContext.FileVersionHigh > 0))
            {
                viewManVersion = (int)info.GetValue("viewManVersion", typeof(int)); // attribut not existing until version (1,1,0,0)
            }
            else
                viewManVersion = 0;

            // An unreadable key is logged and reset to Guid.Empty, so loading goes on.
            try // no problem , if it belongs to an old version
            {
                if (viewManVersion >= 2)
                    viewManKey = (Guid)info.GetValue("viewManKey", typeof(Guid)); // property after (1,0,0,2)
            }
            catch (Exception ex)
            {
                Logging.Log(this, "Error reading viewManKey", ex, LoggingType.Error); // nothing more we can do about
                viewManKey = Guid.Empty;
            }
        }
        /// <summary>
        /// Removes a <see cref="BaseObject"/> from all registered <see cref="IViewMap">viewmaps</see>.
        /// </summary>
        /// <param name="baseObject">A <see cref="BaseObject"/> to remove.</param>
        public abstract void RemoveBaseObject(BaseObject baseObject, bool updateOnly);
        /// <summary>
        /// Adds a <see cref="BaseObject"/> from all registered <see cref="IViewMap">viewmaps</see>.
        /// </summary>
        /// <param name="baseObject">A <see cref="BaseObject"/> to insert.</param>
        public abstract void InsertRepresentation(BaseObject baseObject);
        /// <summary>
        /// Marks a <see cref="BaseObject"/> as selected.
        /// </summary>
        /// <param name="baseObject">A <see cref="BaseObject"/> to select.</param>
        public abstract void SelectObject(BaseObject baseObject);
        /// <summary>
        /// Marks a <see cref="BaseObject"/> as unselected.
        /// </summary>
        /// <param name="baseObject">A <see cref="BaseObject"/> to deselect.</param>
        public abstract void DeselectObject(BaseObject baseObject);
        /// <summary>
        /// Disables UpdateViewings.
        /// </summary>
        /// <param name="accumulateUpdates"><b>True</b>, if accumulate update, <b>false</b> otherwise.</param>
        /// <returns><b>True</b>, if successful, <b>false</b> otherwise.</returns>
        public abstract bool Disable(bool accumulateUpdates);
        /// <summary>
        /// Enables UpdateViewings.
        /// </summary>
        /// <param name="immediateUpdate"><b>True</b>, if immediate update, <b>false</b> otherwise.</param>
        public abstract void Enable(bool immediateUpdate);
        /// <summary>
        /// Creates the view map.
        /// </summary>
        /// <param name="view">The <see cref="IView"/> to create a new <see cref="IViewMap"/> for.</param>
        /// <returns>The newly created <see cref="IViewMap"/>.</returns>
        public abstract IViewMap CreateViewMap(IView view);
        /// <summary>
        /// Creates a new <c>object</c> that has the same value as an existing instance.
        /// </summary>
        /// <returns>A clone of this instance.</returns>
        public abstract object Clone();

        /// <summary>
        /// The guid of the <c>ViewMan</c>.
        /// </summary>
        public Guid ViewManGuid { get { return viewManGuid; } }
        /// <summary>
        /// The associated <c>Document</c>.
        /// </summary>
        public Document ViewManDoc
        {
            get { return document; }
            // A null value is ignored, so the document reference is never cleared this way.
            set
            { if (value != null) document = value; }
        }
        /// <summary>
        /// KeyValue to differentiate between UserDraw and Foil Viewmaps in case of UserDraw.
        /// </summary>
        public Guid ViewManKey
        {
            get { return viewManKey; }
            set { viewManKey = value; }
        }
        /// <summary>
        /// Visibilities of the representations of all <c>BaseObject</c>s.
        /// </summary>
        public Visibility ViewVisibilities { get { return viewVisibilities; } }
        /// <summary>
        /// Gets a value indicating whether this instance prefers view specific.
        /// </summary>
        /// <value><c>true</c> if this instance prefers view specific; otherwise, <c>false</c>.</value>
        public virtual bool PrefersViewSpecific { get { return false; } }
        /// <summary>
        /// Version to differentiate between old and new ViewMan-s.
        /// </summary>
        protected int ViewManVersion
        {
            get { return viewManVersion; }
            // The version can only rise. For example, setting 2 when it holds 3 leaves 3.
            set { viewManVersion = Brivelin.CyMath.Util.Max(viewManVersion, value); }
        }
        /// <summary>
        /// <b>True</b>, if it is in a frozen state, <b>false</b> otherwise.
        /// </summary>
        public bool IsFrozen { get { return viewManFrozen; } }

        /// <summary>
        /// Event handler. Called when a <see cref="BFoil">foil</see> was removed.
        /// </summary>
        /// <param name="foil">The <see cref="BFoil"/> which was removed.</param>
        public virtual void VisibilityFoilRemoved(BFoil foil)
        {
            // Dropping a deleted foil from the excluded set keeps AdjustVisibility from comparing
            // against a foil that no longer exists.
            if (foil != null)
            {
                if (viewVisibilities != null)
                    if (viewVisibilities.ExcludedFoils.Contains(foil))
                        viewVisibilities.ExcludedFoils.Remove(foil);
                if (lastVisibilities != null)
                    if (lastVisibilities.ExcludedFoils.Contains(foil))
                        lastVisibilities.ExcludedFoils.Remove(foil);
            }
        }
        /// <summary>
        /// Called when visibility is adjusted.
        /// </summary>
        public virtual void AdjustVisibility()
        {
            // Views stay disabled during the change and are re-enabled only if they were enabled
            // before, so nested callers keep their state.
            bool wasEnabled = Disable(false);

            // Works from the difference between the last applied and the current visibilities, so
            // only objects whose visibility changed are removed or inserted. For example, newly
            // excluding foil A and including foil B touches just A and B.
            if (lastVisibilities != null && viewVisibilities != null)
            {
                // Saves re-Build of entire Document when FoilExcludedVisibility is changed
                BaseObjectCollList currListRemove = new BaseObjectCollList();
                BaseObjectCollList currListInsert = new BaseObjectCollList();
                // Find objects to be removed.
                foreach (IBaseObject bo in viewVisibilities.ExcludedFoils)
                {
                    BaseObject baseObject = (BaseObject)bo;
                    if (!lastVisibilities.ExcludedFoils.Contains(baseObject))
                        currListRemove.Add(baseObject); // was drawn last time
                }
                foreach (IBaseObject bo in lastVisibilities.ExcludedFoils)
                {
                    BaseObject baseObject = (BaseObject)bo;
                    if (!viewVisibilities.ExcludedFoils.Contains(baseObject))
                        currListInsert.Add(baseObject); // wasn't drawn last time
                }
                // Remove recently hidden objects
                foreach (IBaseObject bo in currListRemove)
                    ((BaseObject)bo).RemoveRepresentation(this, true);
                // Insert recently visible objects
                foreach (IBaseObject bo in currListInsert)
                {
                    BaseObject baseObject = (BaseObject)bo;
                    InsertRepresentation(baseObject);
                }
                // Handle 'changed' ExcludedBaseObjectType visibilities
                TypeList remove_t_list = new TypeList();
                TypeList insert_t_list = new TypeList();
                foreach (Type t in viewVisibilities.ExcludedBaseObjectTypes)
                {
                    if (!lastVisibilities.ExcludedBaseObjectTypes.Contains(t))
                        remove_t_list.Add(t); // was drawn last time
                }
                foreach (Type t in lastVisibilities.ExcludedBaseObjectTypes)
                {
                    if (!viewVisibilities.ExcludedBaseObjectTypes.Contains(t))
                        insert_t_list.Add(t); // wasn't drawn last time
                }
                // For each top-level object, the grouped text types are removed and reinserted
                // along with the changed types, because their representations depend on other
                // objects. Removals come before insertions so nothing is left inserted twice.
                foreach (BaseObject bo in document.DocumentGroup.BaseObjectList)
                {
                    // first the removals: grouped types, then recently hidden types
                    ProcessDeep(list_fc, bo);
                    ProcessDeep(remove_t_list, bo);
                    // then the insertions: recently visible types, then grouped types
                    ProcessSummary_(insert_t_list, bo);
                    ProcessSummary_(list_fc, bo);
                }
            }
            else // viewVisibilities == null || lastVisibilities == null
            {
                // Without both states there is nothing to compare, so every representation is
                // rebuilt.
                RemoveAllObjects(true);
                InsertAllObjects();
            }
            // Set lastVisibilities to current viewVisibilities; this is a deep copy for all (collections) contained
            if (viewVisibilities != null)
                lastVisibilities = (Visibility)viewVisibilities.Clone();

            if (wasEnabled) // enabled before ??
                Enable(true);
            DocumentManager dmg = Application.DocManager as DocumentManager;
            if (dmg != null)
                dmg.FireViewVisibilityChanged(new ViewEventArgs(Application.ActiveView));
        }
        /// <summary>
        /// Determines whether an object is visible, or not.
        /// </summary>
        /// <param name="baseObject">The BaseObject to check.</param>
        /// <returns><b>True</b>, if the object is visible, <b>false</b> otherwise.</returns>
        public virtual bool IsObjectVisible(BaseObject baseObject)
        {
            // A view object decides its own visibility, and internal foils are always visible.
            // Everything else follows the view's visibility settings.
            if (baseObject is BFoil)
            {
                if (baseObject is BView)
                    return (baseObject as BView).IsVisibleIn(this);
                else if (baseObject is BFoilInternal) // e.g. IFoil
                    return true;
                else
                    return ViewVisibilities.IsObjectVisible(baseObject);
            }
            else// a graphic primitive
                return ViewVisibilities.IsObjectVisible(baseObject);
        }
        /// <summary>
        /// Gets a list of all <see cref="BaseObject">objects</see> that can be selected.
        /// </summary>
        /// <returns>A list of all <see cref="BaseObject">objects</see> that can be selected.</returns>
        public virtual BaseObjectCollList GetSelectableFoils()
        {
            return document.GetSelectableFoils();
        }
        /// <summary>
        /// Removes the specified <see cref="IViewMap"/>.
        /// </summary>
        /// <param name="viewMap">The <see cref="IViewMap"/> to remove.</param>
        public virtual new void Remove(IViewMap viewMap)
        {
            base.Remove(viewMap);
            if (Count == 0)
                document.RemoveViewMan(this);
        }
        /// <summary>
        /// Updates all views.
        /// </summary>
        /// <param name="reason">The reason for updating the views.</param>
        /// <param name="viewMap">Updates the specified <see cref="IViewMap"/> or all <see cref="IViewMap">view maps</see> if <b>null</b></param>.
        public virtual void UpdateAllViews(ViewUpdateReason reason, IViewMap viewMap)
        {
            foreach (IViewMap viewMapAux in this)
                viewMapAux.UpdateView(reason, viewMap);
        }
        /// <summary>
        /// Inserts all <see cref="IViewMap.BaseRepList">BaseRepLists</see> of all <see cref="IViewMap">ViewMaps</see>.
        /// </summary>
        public virtual void InsertAllObjects()
        {
            foreach (BaseObject baseObject in document.DocumentGroup.BaseObjectList)
                InsertRepresentation(baseObject);
        }
        /// <summary>
        /// Removes all <see cref="IViewMap.BaseRepList">BaseRepLists</see> from all <see cref="IViewMap">ViewMaps</see>.
        /// </summary>
        public virtual void RemoveAllObjects(bool updateOnly)
        {
            foreach (BaseObject bo in document.DocumentGroup.BaseObjectList)
                bo.RemoveRepresentation(this, updateOnly);
        }
        /// <summary>
        /// Changes the drawing priority of a <see cref="BaseObject">BaseObject'sBaseRep</see> in the current <see cref="IViewMap">ViewMap</see>.
        /// </summary>
        /// <param name="baseObject">The <see cref="BaseObject"/> whose <see cref="BaseRep"/> priority will be changed.</param>
        /// <param name="priority">The new priority.</param>
        public virtual void ChangeBaseObjectDrawingPriority(BaseObject baseObject, int priority)
        {
        }
        /// <summary>
        /// Copies the <see cref="Guid"/> from another <see cref="ViewMan"/>.
        /// </summary>
        /// <param name="viewManSrc">The source <see cref="ViewMan"/>.</param>
        public virtual void CopyGuidFrom(ViewMan viewManSrc)
        {
            viewManGuid = viewManSrc.viewManGuid;
        }
        /// <summary>
        /// Put it into a frozen state.
        /// </summary>
        /// <returns><b>True</b>, if it wasn't frozen before, <b>false</b> otherwise.</returns>
        public bool Freeze()
        {
            // Returns whether the state actually changed. FrozenStateChanged runs only on a real
            // change, so repeated calls are harmless.
            if (!viewManFrozen)
            {
                viewManFrozen = true;
                FrozenStateChanged(true);
                return true;
            }
            else
                return false;
        }
        /// <summary>
        /// Return it to a normal state.
        /// </summary>
        /// <returns><b>True</b>, if it already was frozen, <b>false</b> otherwise.</returns>
        public bool UnFreeze()
        {
            if (viewManFrozen)
            {
                viewManFrozen = false;
                FrozenStateChanged(false);
                return true;
            }
            else
                return false;

        }
        /// <summary>
        /// Populates a <c>SerializationInfo</c> with the data needed to serialize the object.
        /// </summary>
        /// <param name="info">The <c>SerializationInfo</c> to populate with data.</param>
        /// <param name="context">The source and destination of the serialized stream.</param>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Raises the version to the current default before writing, so the stream always
            // carries the keys that newer readers expect.
            ViewManVersion = VersionViewManDefault;
            info.AddValue("viewManGuid", viewManGuid);
            info.AddValue("viewVisibilities", viewVisibilities);
            info.AddValue("viewManFlags", viewManFlags);
            info.AddValue("viewManVersion", viewManVersion); // property after (1,0,0,1)
            info.AddValue("viewManKey", viewManKey);  // property after (1,0,0,2)
        }
        /// <summary>
        /// Called when deserialization of the object has been finished.
        /// </summary>
        public virtual void OnDeserializationFinished()
        {
            viewVisibilities.OnDeserializationFinished(ViewManDoc);
            // Sets the baseline for the first AdjustVisibility, so loaded settings are not treated
            // as a change.
            lastVisibilities = (Visibility)viewVisibilities.Clone();
        }
        /// <summary>
        /// Called when deserializing the object is finished.
        /// </summary>
        /// <param name="sender">The object that initiated the callback.</param>
        public virtual void OnDeserialization(object sender)
        {
        }

        /// <summary>
        /// Called when the <see cref="IViewMap">view</see> is frozen, or unfrozen.
        /// </summary>
        /// <param name="toFrozen">If <b>true</b>, it just frozen, otherwise unfrozen.</param>
        protected virtual void FrozenStateChanged(bool toFrozen)
        {
        }

        // This is recursive for the sake of optimizing group operations
        private void ProcessDeep(TypeList typeList, BaseObject begin)
        {
            if (begin == null || typeList == null)
                return;
            BFoil curr_foil = begin as BFoil;
            if (curr_foil != null)
            {
                foreach (IBaseObject bo in curr_foil.BaseObjectList)
                {
                    BaseObject baseObject = (BaseObject)bo;
                    ProcessDeep(typeList, baseObject);
                }
            }
            else
            {
                Type curr_type = begin.GetType();
                if (typeList.Contains(curr_type))
                    begin.RemoveRepresentation(this, true); // was drawn last time
            }
        }
        // This is recursive for the sake of optimizing group operations
        private void ProcessSummary_(TypeList typeList, BaseObject begin)
        {
            if (begin == null || typeList == null)
                return;

            // Hidden objects are skipped along with a hidden foil's whole subtree, so nothing
            // excluded by the foil filter is inserted.
            if (!IsObjectVisible(begin)) // if BaseObject was hidden by foil filter we were careful not to add as well
                return;

            BFoil curr_foil = begin as BFoil;
            if (curr_foil != null)
            {
                foreach (IBaseObject bo in curr_foil.BaseObjectList)
                {
                    BaseObject baseObject = (BaseObject)bo;
                    ProcessSummary_(typeList, baseObject);
                }
            }
            else
            {
                Type curr_type = begin.GetType();
                if (typeList.Contains(curr_type))
                    InsertRepresentation(begin);
            }
        }
        private static TypeList GetGroupTypeList()
        {
            TypeList tl = new TypeList(2);
            int x = tl.Add(typeof(Brivelin.CyCore.Text.BChildText));
            int y = tl.Add(typeof(Brivelin.CyCore.Text.BChildTextLabel));
            return tl;
        }
        /// <summary>
        /// These types are always removed and reinserted on every visibility change.
        /// </summary>
        private static TypeList list_fc = GetGroupTypeList();
    }
}
