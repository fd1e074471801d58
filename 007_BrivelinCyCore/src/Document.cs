/*
 * Holds one drawing document: a top-level BGroup whose entries are foils holding base objects,
 * plus the selection, the view managers that draw representations, an undo manager and a tool
 * stack. Most edit methods disable all view managers, fire a static Inserting or Removing event,
 * open an undo entry, change foils through InsertBaseObject or RemoveBaseObject, update the
 * managers, broadcast the change, fire the matching -ed event, close the entry and re-enable the
 * managers. Transform methods collect the distinct foils involved, let each foil keep a
 * FoilUpdateResult in its Tag, change the objects, then finalize the foils. Serialization keeps
 * only docID and viewManContainer.
 */
namespace Brivelin.CyCore
{
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.Tools;
    using Brivelin.CyCore.UndoRedo;
    using Brivelin.CyGUI;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Collections;
    using Brivelin.PrilaZo;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Runtime.Serialization;
    using System.Windows.Forms;

    /// <summary>
    /// Marked serializable and implements IDeserializationCallback, so OnDeserialization runs once
    /// the whole object graph, including the view managers restored from viewManContainer, has been
    /// rebuilt.
    /// </summary>
    [Serializable]
    public class Document : CyDialogObject, IDeserializationCallback
    {
        /// <summary>
        /// Instance event raised at the end of OnDocumentBaseObjectModified, after the objects on
        /// the top-level foils have seen the change, and only when the arguments and their Sender
        /// are not null.
        /// </summary>
        public event DocumentBaseObjectEventHandler DocumentBaseObjectModified;
        /// <summary>
        /// Raised by OnReconstructedReferences with the event arguments passed to it.
        /// </summary>
        public event EventHandler ReconstructedReferences;
        /// <summary>
        /// Raised in SelectObjects once for each newly selected object, before that object's Select
        /// call on each view manager; a single arguments object is reused, with BaseObject set to
        /// the current object.
        /// </summary>
        public event SelectObjectEventHandler SelectingBaseObject;
        /// <summary>
        /// Raised in SelectObjects once per deselected object, before the object's Deselect call on
        /// each view manager; handlers that keep the arguments see their BaseObject overwritten by
        /// the next object.
        /// </summary>
        public event SelectObjectEventHandler DeselectingBaseObject;
        /// <summary>
        /// The events from here on are static, so one subscription hears every document; the sender
        /// passed to handlers is the Document that raised them.
        /// </summary>
        public static event CopyObjectsEventHandler CopyingObjects;
        public static event CopyObjectsEventHandler CopiedObjects;
        /// <summary>
        /// Its handler returns a bool: when it returns true the cmd methods push no built-in tool.
        /// With several handlers, OnCallTransformTool gets the value of the last handler called, as
        /// for any multicast delegate with a return value.
        /// </summary>
        public static event TransformEventHandler CallTransformTool;
        /// <summary>
        /// InsertingObjects and InsertedObjects bracket inserts. ReInsertDeletedObjects reads
        /// CancelEventArgs.Cancel and ResultList1 back from the Inserting arguments, so handlers
        /// can stop that re-insert or replace its object list.
        /// </summary>
        public static event InsertObjectsEventHandler InsertingObjects;
        public static event InsertObjectsEventHandler InsertedObjects;
        /// <summary>
        /// RemovingObjects handlers can cancel or replace the list in DeleteSelectedObjects and
        /// UndoRemove(BaseObjectCollList), which read CancelEventArgs.Cancel, ResultList1 and
        /// ResultList2 after the event; the other remove methods do not look at them.
        /// </summary>
        public static event RemoveObjectsEventHandler RemovingObjects;
        public static event RemoveObjectsEventHandler RemovedObjects;
        /// <summary>
        /// ChangedObjects is fired by MoveObjects, ResizeObjects, RotateObjects and the
        /// centre-and-axis MirrorObjects; FireObjectsChangingEvent is the only path here to
        /// ChangingObjects.
        /// </summary>
        public static event ChangeObjectsEventHandler ChangingObjects;
        public static event ChangeObjectsEventHandler ChangedObjects;
        /// <summary>
        /// Raised at the end of SelectObjects whenever at least one object was selected or
        /// deselected, after the view managers were updated.
        /// </summary>
        public static event DocumentEventHandler SelectedObjectsChanged;
        /// <summary>
        /// Raised by OnShowContextMenu.
        /// </summary>
        public static event CompleteContextMenuEventHandler CompleteContextMenu;
        public static string docNameViewNameSeperator = "_";
        /// <summary>
        /// Counts documents for default names. The public constructor and the deserialization
        /// constructor raise it; CreateFreeDocument does not, so a free document takes the current
        /// count without raising it.
        /// </summary>
        protected static uint docCount = 0;
        protected Guid docID;
        protected bool docIsModified;
        /// <summary>
        /// Views of this document; RemoveView takes a view out of it together with its BView foil.
        /// </summary>
        protected ViewCollList docViewList;
        protected ToolStack docToolStack;
        /// <summary>
        /// View managers that hold the drawn representations; most manager operations in this class
        /// loop over this list. It is the only collection GetObjectData writes.
        /// </summary>
        protected ViewManCollList viewManContainer;
        protected Brivelin.CyCore.BGroup docGroup;
        /// <summary>
        /// True while managers are enabled. DisableAllViewMans acts only when it is true, which
        /// lets nested edit methods share one disabled period.
        /// </summary>
        protected bool viewMansEnabled;
        /// <summary>
        /// Flags given to the outermost DisableAllViewMans call; EnableAllViewMans resets them to
        /// 0.
        /// </summary>
        protected ViewManEnableToggleFlags viewMansToggleBehavior;
        protected UndoManager docUndoManager;
        /// <summary>
        /// Current selection, exposed only as a read-only wrapper. SelectObjects keeps it in step
        /// with each object's IsSelected flag; some delete and undo paths remove entries directly.
        /// </summary>
        protected BaseObjectCollList selectedObjects;
        protected string docFileName;
        /// <summary>
        /// Version numbers set through SetMajorMinorVersion or OnReconstructVersion; the regular
        /// constructor starts both at 0.
        /// </summary>
        protected int versionHigh;
        protected int versionLow;
        private bool disposed;
        /// <summary>
        /// Undo entry that InitializeUpdate opened itself; FinalizeUpdate closes the current entry
        /// only when it is this one, then clears the field.
        /// </summary>
        private UndoRedoEntry updateEntryOwner;

        /// <summary>
        /// Creates a counted document through the internal constructor.
        /// </summary>
        public Document() : this(true)
        {
        }

        /// <summary>
        /// The flag only decides whether docCount is raised; every member, the default DocumentData
        /// and the ActiveFoilChanged subscription are set up in both cases.
        /// </summary>
        internal Document(bool initManagers)
        {
            if (initManagers)
            {
                docCount++;
            }
            // Each new document gets a fresh identity; SetNewGuid can replace it later, and
            // GetObjectData writes it out.
            this.docID = Guid.NewGuid();
            this.docIsModified = false;
            this.docViewList = new ViewCollList();
            this.docViewList.IsUnique = true;
            // The tool stack, root group and undo manager are each given this document when they
            // are created.
            this.docToolStack = new ToolStack(this);
            this.docGroup = new Brivelin.CyCore.BGroup(this);
            this.viewManContainer = new ViewManCollList();
            this.viewManContainer.IsUnique = true;
            this.viewMansEnabled = true;
            this.docUndoManager = new UndoManager(this);
            this.selectedObjects = new BaseObjectCollList();
            this.docFileName = string.Empty;
            DocumentData obj2 = new DocumentData();
            // The DocumentData block must be added before the DocumentName setter below, because
            // DocumentName reads and writes through Data, which looks the block up by its type.
            int num = base.dataObjects.Add(obj2);
            // The default name is a resource string followed by the count: with docCount at 3
            // after the increment, the resource text plus "3" becomes the name. A free document
            // reuses the count as it stands.
            this.DocumentName = ResourceHelper.GetString("Brivelin.CyCore.Document.UI.3") + docCount;
            this.versionHigh = 0;
            this.versionLow = 0;
            // Every document subscribes to the static DocManager event; Dispose unsubscribes it
            // again.
            Application.DocManager.ActiveFoilChanged += new FoilEventHandler(this.OnActiveFoilChanged);
        }

        /// <summary>
        /// Deserialization constructor: only docID and viewManContainer are read back, under the
        /// keys GetObjectData writes. Views, group, tool stack, undo history and selection start
        /// empty, the modified flag is false, and the version fields stay 0 until
        /// OnReconstructVersion sets them.
        /// </summary>
        protected Document(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            docCount++;
            this.docID = (Guid) info.GetValue("docID", typeof(Guid));
            this.docIsModified = false;
            this.docViewList = new ViewCollList();
            this.docViewList.IsUnique = true;
            this.docToolStack = new ToolStack(this);
            this.docGroup = new Brivelin.CyCore.BGroup(this);
            // Restored managers still lack their back-reference to this document;
            // OnDeserialization sets ViewManDoc on each once the graph is complete.
            this.viewManContainer = (ViewManCollList) info.GetValue("viewManContainer", typeof(ViewManCollList));
            this.viewManContainer.IsUnique = true;
            this.viewMansEnabled = true;
            this.docUndoManager = new UndoManager(this);
            this.selectedObjects = new BaseObjectCollList();
            this.docFileName = string.Empty;
            Application.DocManager.ActiveFoilChanged += new FoilEventHandler(this.OnActiveFoilChanged);
        }

        /// <summary>
        /// Managed cleanup runs once: the disposed flag stops repeated work, and only a call with
        /// disposing true unsubscribes, deletes and disposes the objects on each top-level foil,
        /// disposes the foils and clears the undo stacks. base.Dispose sits in finally, so it runs
        /// even when that cleanup throws or the document was already disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (!this.disposed)
                {
                    if (disposing)
                    {
                        Application.DocManager.ActiveFoilChanged -= new FoilEventHandler(this.OnActiveFoilChanged);
                        Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.docGroup.BaseObjectList.GetEnumerator();
                        try
                        {
                            while (enumerator.MoveNext())
                            {
                                // Every top-level entry of docGroup is cast to BFoil here, so only
                                // foils may sit at that level when the document is disposed.
                                BFoil foil = (BFoil) enumerator.Current;
                                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator2 = foil.BaseObjectList.GetEnumerator();
                                try
                                {
                                    while (enumerator2.MoveNext())
                                    {
                                        BaseObject baseObject = (BaseObject) enumerator2.Current;
                                        // Each object gets Delete(false) and then Dispose; its
                                        // foil is disposed only after all of its objects.
                                        baseObject.Delete(false);
                                        baseObject.Dispose();
                                    }
                                }
                                finally
                                {
                                    if (enumerator2 is System.IDisposable)
                                    {
                                        (enumerator2 as System.IDisposable).Dispose();
                                    }
                                }
                                foil.Dispose();
                            }
                        }
                        finally
                        {
                            if (enumerator is System.IDisposable)
                            {
                                (enumerator as System.IDisposable).Dispose();
                            }
                        }
                        // The undo stacks are cleared last, after the objects have been deleted
                        // and disposed.
                        this.docUndoManager.ClearStacks();
                    }
                    this.disposed = true;
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Adds this document's state to the base data. Only docID and viewManContainer are
        /// written; their keys must match those the deserialization constructor reads, and
        /// everything else, such as views or selection, is built fresh on load.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("docID", this.docID);
            info.AddValue("viewManContainer", this.viewManContainer);
        }

        /// <summary>
        /// Runs after deserialization has finished the whole graph, so each restored view manager
        /// is complete when its ViewManDoc is pointed back at this document. An override loses this
        /// step unless it calls the base method.
        /// </summary>
        public virtual void OnDeserialization(object sender)
        {
            Brivelin.CyCore.Collections.IViewManEnumerator enumerator = this.viewManContainer.GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    enumerator.Current.ViewManDoc = this;
                }
            }
            finally
            {
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
            }
        }

        /// <summary>
        /// Maps each TypeNameCase to its own resource string; any other case falls back to the same
        /// string as UpperCase.
        /// </summary>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.UpperCase:
                    return ResourceHelper.GetString("Brivelin.CyCore.Document.UI.0");

                case TypeNameCase.UpperFirstCase:
                    return ResourceHelper.GetString("Brivelin.CyCore.Document.UI.1");

                case TypeNameCase.LowerCase:
                    return ResourceHelper.GetString("Brivelin.CyCore.Document.UI.2");
            }
            return ResourceHelper.GetString("Brivelin.CyCore.Document.UI.0");
        }

        /// <summary>
        /// Sets the page dialog title from resources and switches both data and defaults handling
        /// to Delegate before the base class fills the page list.
        /// </summary>
        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            ((Control) args.PageDialog).Text = ResourceHelper.GetString("Brivelin.CyCore.Document.UI.5");
            args.PageDialog.DataEventHandling = PageEventHandlingType.Delegate;
            args.PageDialog.DefaultsEventHandling = PageEventHandlingType.Delegate;
            return base.PreparePageDialog(args);
        }

        /// <summary>
        /// Applies the changed data blocks through the base class, then refreshes the main window's
        /// title bar whatever changed, and returns the base result.
        /// </summary>
        public override bool ApplyDataToObject(IList changedDataObjects, CyDialogChangeEventArgs eventArgs)
        {
            bool flag = base.ApplyDataToObject(changedDataObjects, eventArgs);
            Application.MDIParent.UpdateTitleBar();
            return flag;
        }

        /// <summary>
        /// Single-block variant: the title bar is refreshed only when the applied block is a
        /// DocumentData; the base result is returned unchanged.
        /// </summary>
        public override bool ApplyDataToObject(CyDialogData data, CyDialogChangeEventArgs eventArgs)
        {
            bool flag = base.ApplyDataToObject(data, eventArgs);
            if (data is DocumentData)
            {
                Application.MDIParent.UpdateTitleBar();
            }
            return flag;
        }

        /// <summary>
        /// Finds the DocumentData block by type among the dialog data objects; the as-cast gives
        /// null when none is present, and DocumentName depends on it.
        /// </summary>
        public DocumentData Data =>
            (base.dataObjects.GetTypedObject(typeof(DocumentData)) as DocumentData);

        public Guid DocumentGuid =>
            this.docID;

        public bool IsModified =>
            this.docIsModified;

        public ViewCollList Views =>
            this.docViewList;

        /// <summary>
        /// The foil of the active view when that view shows this document, else null.
        /// </summary>
        public BFoil ActiveFoil =>
            Application.ActiveDocument == this ? Application.ActiveFoil : null;

        /// <summary>
        /// Counts views that can actually be seen: a view counts only when the view, its ViewMap
        /// and ViewForm are all non-null and the form is Visible. A hidden form or any missing link
        /// counts as not visible; an empty list gives 0.
        /// </summary>
        public int VisibleViewCount
        {
            get
            {
                int num = 0;
                Brivelin.CyCore.Collections.IIViewEnumerator enumerator = this.docViewList.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        IView current = enumerator.Current;
                        if ((current != null) && (current.ViewMap != null) && (current.ViewMap.ViewForm != null) && current.ViewMap.ViewForm.Visible)
                        {
                            num++;
                        }
                    }
                }
                finally
                {
                    if (enumerator is System.IDisposable)
                    {
                        (enumerator as System.IDisposable).Dispose();
                    }
                }
                return num;
            }
        }

        public ToolStack ToolStack =>
            this.docToolStack;

        /// <summary>
        /// Stored in the DocumentData block rather than a field, so the name lives with the dialog
        /// data objects; reading or writing needs Data to be present.
        /// </summary>
        public string DocumentName
        {
            get
            {
                return this.Data.Name;
            }
            set
            {
                this.Data.Name = value;
            }
        }

        public Brivelin.CyCore.BGroup DocumentGroup =>
            this.docGroup;

        public UndoManager DocUndoManager =>
            this.docUndoManager;

        public bool HasSelectedObjects =>
            (this.selectedObjects.Count > 0);

        /// <summary>
        /// Callers get a read-only wrapper; selection changes go through SelectObject or
        /// SelectObjects, which also update IsSelected flags and view managers.
        /// </summary>
        public BaseObjectCollList SelectedObjects =>
            BaseObjectCollList.ReadOnly(this.selectedObjects);

        /// <summary>
        /// True only when the selection is non-empty and every selected entry has the same non-null
        /// Group as the first. Example: a and b both in group g gives true; a in g with c ungrouped
        /// gives false; an empty selection or an ungrouped first entry gives false.
        /// </summary>
        public bool SelectedObjectsAreOneGroup
        {
            get
            {
                if (this.selectedObjects.Count == 0)
                {
                    return false;
                }
                BGroup objectGroup = this.selectedObjects[0].Group;
                if (objectGroup == null)
                {
                    return false;
                }
                for (int i = 1; i < this.selectedObjects.Count; i++)
                {
                    if (this.selectedObjects[i].Group != objectGroup)
                    {
                        return false;
                    }
                }
                return true;
            }
        }

        public string DocumentFileName
        {
            get
            {
                return this.docFileName;
            }
            set
            {
                this.docFileName = value;
            }
        }

        public ViewManCollList ViewManContainer =>
            this.viewManContainer;

        /// <summary>
        /// Scans only the top level of docGroup and returns the first BFoilInternal found; nested
        /// groups are not searched. Throws when none exists, which also makes InsertInternally
        /// throw.
        /// </summary>
        public BFoilInternal FoilInternal
        {
            get
            {
                BFoilInternal baseObject = null;
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.docGroup.BaseObjectList.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    baseObject = enumerator.Current as BFoilInternal;
                    if (baseObject != null)
                    {
                        break;
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                if (baseObject == null)
                {
                    throw new BaseNullReferenceException("Internal Foil not found.");
                }
                return baseObject;
            }
        }

        /// <summary>
        /// Same top-level scan as FoilInternal, but returns null instead of throwing when no
        /// BFoilShell is present.
        /// </summary>
        public BFoilShell FoilShell
        {
            get
            {
                BFoilShell baseObject = null;
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.docGroup.BaseObjectList.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    baseObject = enumerator.Current as BFoilShell;
                    if (baseObject != null)
                    {
                        break;
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                return baseObject;
            }
        }

        public bool IsDisposed =>
            this.disposed;

        public int VersionHigh =>
            this.versionHigh;

        public int VersionLow =>
            this.versionLow;

        /// <summary>
        /// Shows a modal warning box with resource text and no owner window; the dialog result is
        /// not acted on.
        /// </summary>
        public static void ShowFunctionNotAvailable()
        {
            string text = ResourceHelper.GetString("Brivelin.CyCore.Doc.Document.CS.UI.0");
            string caption = ResourceHelper.GetString("Brivelin.CyCore.Doc.Document.CS.UI.1");
            DialogResult result = MessageBox.Show(null, text, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        /// <summary>
        /// Same box with caller-supplied text and the resource caption.
        /// </summary>
        public static void ShowFunctionNotAvailable(string messageText)
        {
            string caption = ResourceHelper.GetString("Brivelin.CyCore.Doc.Document.CS.UI.1");
            DialogResult result = MessageBox.Show(null, messageText, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        /// <summary>
        /// Builds a document that does not raise docCount; it still creates its managers, a name
        /// and the ActiveFoilChanged subscription, so it needs Dispose like any other.
        /// </summary>
        public static Document CreateFreeDocument() =>
            new Document(false);

        /// <summary>
        /// A null foil is ignored. The foil always gets this document as its owner; only with
        /// baseListInsert does it also go into docGroup, through InsertBaseObject with no parent
        /// foil, which accepts it because it is a BFoil.
        /// </summary>
        public void AddFoil(BFoil foil, bool baseListInsert)
        {
            if (foil != null)
            {
                foil.Document = this;
                if (baseListInsert)
                {
                    this.InsertBaseObject(foil, null);
                }
            }
        }

        /// <summary>
        /// This Method returns the BaseObject with the given Guid inside the current Document at first level;
        /// in case it is not found there, the subgroups will be scanned as well
        /// </summary>
        public IBaseObject FindBaseObjectByGuid(Guid keyGuid)
        {
            // First a direct lookup by key in docGroup's list; only on a miss are the lists of
            // top-level BGroup entries searched, one level deep. An object nested two groups down
            // is not found and the method returns null.
            IBaseObject baseObject = this.docGroup.BaseObjectList[keyGuid];
            if (baseObject == null)
            {
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.docGroup.BaseObjectList.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        if (enumerator.Current is BGroup)
                        {
                            BGroup group = enumerator.Current as BGroup;
                            baseObject = group.BaseObjectList[keyGuid];
                            if (baseObject != null)
                            {
                                return baseObject;
                            }
                        }
                    }
                }
                finally
                {
                    if (enumerator is System.IDisposable)
                    {
                        (enumerator as System.IDisposable).Dispose();
                    }
                }
            }
            return baseObject;
        }

        /// <summary>
        /// This Method returns the first BaseObject in the given list whose type is exactly the given type
        /// </summary>
        private IBaseObject FindBaseObjectByType(Brivelin.CyCore.Collections.BaseObjectCollList list, System.Type type)
        {
            // Linear scan in list order; the exact type test means a subclass instance does not
            // match. Each entry is cast to BaseObject. Returns null for an empty list or no match.
            Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = list.GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    BaseObject current = (BaseObject) enumerator.Current;
                    if (current.GetType() == type)
                    {
                        return current;
                    }
                }
            }
            finally
            {
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
            }
            return null;
        }

        /// <summary>
        /// Uses the same two-step search as FindBaseObjectByGuid: the top level first, then each
        /// top-level BGroup's own list, returning the first exact-type match.
        /// </summary>
        public IBaseObject FindBaseObjectByType(System.Type type)
        {
            IBaseObject baseObject = this.FindBaseObjectByType(this.docGroup.BaseObjectList, type);
            if (baseObject == null)
            {
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.docGroup.BaseObjectList.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        if (enumerator.Current is BGroup)
                        {
                            BGroup baseObjectList = enumerator.Current as BGroup;
                            baseObject = this.FindBaseObjectByType(baseObjectList.BaseObjectList, type);
                            if (baseObject != null)
                            {
                                return baseObject;
                            }
                        }
                    }
                }
                finally
                {
                    if (enumerator is System.IDisposable)
                    {
                        (enumerator as System.IDisposable).Dispose();
                    }
                }
            }
            return baseObject;
        }

        /// <summary>
        /// Cut means copying into the shared Application.CopyBuffer, then DeleteSelectedObjects.
        /// Any exception is shown in an error box and logged, not rethrown. An empty selection
        /// leaves the buffer untouched.
        /// </summary>
        public void CutSelection()
        {
            try
            {
                if (this.selectedObjects.Count == 0)
                {
                    return;
                }
                // The buffer is emptied before new clones go in, so afterwards it holds just the
                // clones from this cut.
                if (Application.CopyBuffer.Count > 0)
                {
                    Application.CopyBuffer.Clear();
                }
                // CloneObjects removes skipped originals from the list it receives, so it gets
                // this new list instead of selectedObjects. Objects that may be deleted but not
                // copied are still deleted below, without a clone in the buffer.
                BaseObjectCollList originalObjects = new BaseObjectCollList(this.selectedObjects);
                BaseObjectCollList list2 = this.CloneObjects(originalObjects);
                Application.CopyBuffer.AddRange(list2);
                this.DeleteSelectedObjects();
            }
            catch (System.Exception exception)
            {
                // The error text is built from three resource formats: an operation name, a
                // caption using it, and a message with the name, the exception message and the
                // stack trace.
                string name = ResourceHelper.GetString("Brivelin.CyCore.Document.UI.17");
                string caption = string.Format(ResourceHelper.GetString("Brivelin.CyCore.Document.UI.13"), name);
                string text3 = string.Format(ResourceHelper.GetString("Brivelin.CyCore.Document.UI.14"), new object[] { name, exception.Message, exception.StackTrace });
                MessageBox.Show(text3, caption, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                Brivelin.PrilaZo.Logging.Log(this, text3, LoggingType.Error);
            }
        }

        /// <summary>
        /// Like CutSelection without the delete: clears the shared buffer and fills it with clones
        /// of the copyable selected objects. Errors are shown and logged, not rethrown.
        /// </summary>
        public void CopySelection()
        {
            try
            {
                if (this.selectedObjects.Count == 0)
                {
                    return;
                }
                if (Application.CopyBuffer.Count > 0)
                {
                    Application.CopyBuffer.Clear();
                }
                BaseObjectCollList originalObjects = new BaseObjectCollList(this.selectedObjects);
                BaseObjectCollList list2 = this.CloneObjects(originalObjects);
                Application.CopyBuffer.AddRange(list2);
            }
            catch (System.Exception exception)
            {
                string name = ResourceHelper.GetString("Brivelin.CyCore.Document.UI.16");
                string caption = string.Format(ResourceHelper.GetString("Brivelin.CyCore.Document.UI.13"), name);
                string text3 = string.Format(ResourceHelper.GetString("Brivelin.CyCore.Document.UI.14"), new object[] { name, exception.Message, exception.StackTrace });
                DialogResult result = MessageBox.Show(text3, caption, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                Brivelin.PrilaZo.Logging.Log(this, text3, LoggingType.Error);
            }
        }

        /// <summary>
        /// Clones the given objects, transforms each clone by transMatrix and pastes it into the
        /// active view, view-specific clones into the view's own foil and all others into its
        /// active foil, under one Inserted undo entry. Then the foils of the source objects are
        /// finalized, every clone gets OnPastedObject, the active view's manager is rebuilt and
        /// CopiedObjects fires. Exceptions are only logged.
        /// </summary>
        public void CopyAndInsert(BaseObjectCollList baseObjectList, Matrix4 transMatrix, UndoMode undoMode)
        {
            // Only AccumulateUpdates is passed, so no wait cursor is requested; the finally
            // re-enables with immediateUpdate false, and on success the active view's manager has
            // already been rebuilt by then.
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                // Application.ActiveView must be set; its ViewMap supplies the view foil used for
                // view-specific clones.
                IView activeView = Application.ActiveView;
                BFoil activeFoil = activeView.ActiveFoil;
                BFoil foil2 = activeView.ViewMap.ViewFoil;
                string undoText = ResourceHelper.GetString("Brivelin.CyCore.Document.UI.19");
                if (undoText == null)
                {
                    undoText = "";
                }
                bool flag = this.docUndoManager.OpenEntry(UndoManager.UndoType.Inserted, undoText);
                // Distinct foils of the source objects, not of the clones; these are the foils
                // finalized further down, walked from last to first.
                BaseObjectCollList list = new BaseObjectCollList();
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = baseObjectList.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject current = (BaseObject) enumerator.Current;
                    if (list.Contains(current.Foil))
                    {
                        continue;
                    }
                    list.Add(current.Foil);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                // CloneObjects also drops non-copyable or refusing originals from baseObjectList
                // itself, so the caller's list can shrink.
                BaseObjectCollList transformedCopyBuffer = this.CloneObjects(baseObjectList);
                enumerator = transformedCopyBuffer.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    ((BaseObject) enumerator.Current).Transform(transMatrix, false);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                // PrepareForPasting receives both the originals and the transformed clones,
                // read-only, so each clone can relate itself to the others being pasted.
                BaseObjectCollList list3 = BaseObjectCollList.ReadOnly(baseObjectList);
                BaseObjectCollList transformedList = BaseObjectCollList.ReadOnly(transformedCopyBuffer);
                new Vector3();
                BaseObjectCollList list5 = new BaseObjectCollList();
                enumerator = transformedCopyBuffer.GetEnumerator();
                // A clone whose PrepareForPasting returns false is collected in list5 and not
                // inserted.
                while (enumerator.MoveNext())
                {
                    BaseObject obj3 = (BaseObject) enumerator.Current;
                    if (obj3.IsViewSpecific)
                    {
                        if (obj3.PrepareForPasting(this, foil2, list3, transformedList))
                        {
                            this.InsertExclusively(obj3, activeView.ViewMap, UndoMode.CreateItem);
                            continue;
                        }
                        list5.Add(obj3);
                        continue;
                    }
                    if (obj3.PrepareForPasting(this, activeFoil, list3, transformedList))
                    {
                        this.Insert(obj3, activeFoil, UndoMode.CreateItem);
                        continue;
                    }
                    list5.Add(obj3);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                // The one undo entry opened above is closed once, after every foil that held a
                // source object has been finalized.
                for (int i = list.Count - 1; i >= 0; i--)
                {
                    activeFoil = list[i] as BFoil;
                    if (activeFoil != null)
                    {
                        activeFoil.Modified = true;
                        activeFoil.FinalizeTransform(transformedCopyBuffer, BaseObjectEventDescription.ObjectMirrored, null, activeFoil.Tag as FoilUpdateResult);
                    }
                }
                this.docUndoManager.CloseEntry();
                CopyObjectsEventArgs eventArgs = new CopyObjectsEventArgs(transformedCopyBuffer);
                enumerator = transformedCopyBuffer.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    ((BaseObject) enumerator.Current).OnPastedObject(eventArgs);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                // The active view's manager drops every representation and rebuilds them from the
                // document, so the pasted clones appear in it.
                activeView.ViewMap.ViewMan.RemoveAllObjects(true);
                activeView.ViewMap.ViewMan.InsertAllObjects();
                this.FireObjectsCopiedEvent(eventArgs);
            }
            catch (System.Exception exception)
            {
                Brivelin.PrilaZo.Logging.Log(this, exception.Message, LoggingType.Error);
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(false);
                }
            }
        }

        /// <summary>
        /// Pastes the objects from Application.CopyBuffer.Copy() into the given view, selects them
        /// in place of the old selection and starts a ToolMove so they can be placed. A null view
        /// or empty buffer does nothing; exceptions are shown and logged, not rethrown.
        /// </summary>
        public void Paste(IView view)
        {
            try
            {
                if ((view == null) || (Application.CopyBuffer.Count == 0))
                {
                    return;
                }
                BFoil foil = view.ActiveFoil;
                BFoil foil2 = view.ViewMap.ViewFoil;
                // The objects inserted are those in originalObjects; the buffer's own list only
                // goes read-only to PrepareForPasting.
                BaseObjectCollList originalObjects = Application.CopyBuffer.Copy();
                string undoText = ResourceHelper.GetString("Brivelin.CyCore.Document.UI.19");
                if (undoText == null)
                {
                    undoText = "";
                }
                bool flag = this.docUndoManager.OpenEntry(UndoManager.UndoType.Inserted, undoText);
                BaseObjectCollList move = BaseObjectCollList.ReadOnly(Application.CopyBuffer);
                BaseObjectCollList pasteBuffer = BaseObjectCollList.ReadOnly(originalObjects);
                BaseObjectCollList list3 = new BaseObjectCollList();
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = originalObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject obj2 = (BaseObject) enumerator.Current;
                    // View-specific objects go to the view's own foil and manager through
                    // InsertExclusively; others go into the view's active foil through Insert.
                    // Each insert records into the undo entry opened above.
                    if (obj2.IsViewSpecific)
                    {
                        if (obj2.PrepareForPasting(this, foil2, move, pasteBuffer))
                        {
                            this.InsertExclusively(obj2, view.ViewMap, UndoMode.CreateItem);
                            continue;
                        }
                        list3.Add(obj2);
                        continue;
                    }
                    if (obj2.PrepareForPasting(this, foil, move, pasteBuffer))
                    {
                        this.Insert(obj2, foil, UndoMode.CreateItem);
                        continue;
                    }
                    list3.Add(obj2);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                // Rejected objects are taken out of originalObjects, so OnPastedObject,
                // CopiedObjects and the new selection cover only objects that were inserted.
                enumerator = list3.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject current = (BaseObject) enumerator.Current;
                    originalObjects.Remove(current);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                CopyObjectsEventArgs eventArgs = new CopyObjectsEventArgs(originalObjects);
                enumerator = originalObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    ((BaseObject) enumerator.Current).OnPastedObject(eventArgs);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                // CopiedObjects fires while the undo entry is still open; the entry is closed
                // right after.
                this.FireObjectsCopiedEvent(eventArgs);
                this.docUndoManager.CloseEntry();
                SelectionList list4 = new SelectionList();
                enumerator = originalObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject selectedObject = (BaseObject) enumerator.Current;
                    // Each pasted object becomes a Selection with distance 0.0; SelectObjects with
                    // deselectCurrent true replaces the previous selection with them.
                    int num = list4.Add(new Selection(selectedObject, 0.0));
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                this.SelectObjects(list4, true);
                // A ToolMove on the active foil is pushed onto the view's document's tool stack,
                // so the pasted objects are moved next.
                ToolMove obj3 = new ToolMove(this, foil, false, false, false);
                view.Document.ToolStack.Push(obj3, true);
            }
            catch (System.Exception exception)
            {
                string name = ResourceHelper.GetString("Brivelin.CyCore.Document.UI.17");
                string caption = string.Format(ResourceHelper.GetString("Brivelin.CyCore.Document.UI.13"), name);
                string text3 = string.Format(ResourceHelper.GetString("Brivelin.CyCore.Document.UI.14"), new object[] { name, exception.Message, exception.StackTrace });
                DialogResult result = MessageBox.Show(text3, caption, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                Brivelin.PrilaZo.Logging.Log(this, text3, LoggingType.Error);
            }
        }

        /// <summary>
        /// Forwards the update reason and optional view map to each view manager in
        /// viewManContainer.
        /// </summary>
        public virtual void UpdateAllViews(ViewUpdateReason reason, IViewMap viewMap)
        {
            Brivelin.CyCore.Collections.IViewManEnumerator enumerator = this.viewManContainer.GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    enumerator.Current.UpdateAllViews(reason, viewMap);
                }
            }
            finally
            {
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
            }
        }

        /// <summary>
        /// A null manager is ignored; otherwise it joins viewManContainer and takes part in later
        /// broadcasts from this document.
        /// </summary>
        public virtual void AddViewMan(ViewMan viewMan)
        {
            if (viewMan != null)
            {
                int num = this.viewManContainer.Add(viewMan);
            }
        }

        /// <summary>
        /// A null manager is ignored; a removed manager gets no further broadcasts from this
        /// document.
        /// </summary>
        public virtual void RemoveViewMan(ViewMan viewMan)
        {
            if (viewMan != null)
            {
                this.viewManContainer.Remove(viewMan);
            }
        }

        /// <summary>
        /// Passes no type filter, so every manager in viewManContainer is addressed for objects
        /// that are not view-specific.
        /// </summary>
        public void ViewManInsert(BaseObject baseObject, bool updateOnly)
        {
            this.ViewManInsert(baseObject, updateOnly, null);
        }

        /// <summary>
        /// View-specific objects must sit on a BView foil, otherwise this throws; their
        /// representation goes only to that view's manager, the type filter is ignored, and nothing
        /// happens when the view, its ViewMap or manager is missing. Other objects go to each
        /// manager in viewManContainer that passes the filter. With updateOnly true the addressed
        /// manager also invalidates its views after each insert. A null object does nothing.
        /// </summary>
        public void ViewManInsert(BaseObject baseObject, bool updateOnly, System.Type viewManType)
        {
            if (baseObject != null)
            {
                if (baseObject.IsViewSpecific)
                {
                    if (!(baseObject.Foil is BView))
                    {
                        throw new BaseInvalidOperationException("No Foil attached to view-specific BaseObject - Could not determine affected View.");
                    }
                    IView view = ((BView) baseObject.Foil).View;
                    if (view != null)
                    {
                        if (view.ViewMap != null)
                        {
                            ViewMan viewMan = view.ViewMap.ViewMan;
                            if (viewMan != null)
                            {
                                viewMan.InsertRepresentation(baseObject);
                                if (updateOnly)
                                {
                                    viewMan.UpdateAllViews(ViewUpdateReason.InvalidateView, null);
                                }
                            }
                        }
                    }
                }
                else
                {
                    Brivelin.CyCore.Collections.IViewManEnumerator enumerator = this.viewManContainer.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        ViewMan current = enumerator.Current;
                        // A manager passes when viewManType is null, or its type equals
                        // viewManType or derives from it. Example: with viewManType ViewMan2D a
                        // ViewManTopView passes, since GetViewManTopView treats it as a ViewMan2D.
                        if ((viewManType != null) && ((current.GetType() != viewManType) && !current.GetType().IsSubclassOf(viewManType)))
                        {
                            continue;
                        }
                        current.InsertRepresentation(baseObject);
                        if (updateOnly)
                        {
                            current.UpdateAllViews(ViewUpdateReason.InvalidateView, null);
                        }
                    }
                    if (enumerator is System.IDisposable)
                    {
                        (enumerator as System.IDisposable).Dispose();
                    }
                }
            }
        }

        public void ViewManRemove(BaseObject baseObject, bool updateOnly)
        {
            this.ViewManRemove(baseObject, updateOnly, null);
        }

        /// <summary>
        /// Unlike ViewManInsert there is no view-specific branch: the object removes its own
        /// representation from each manager that passes the same type filter, so the object must
        /// not be null once any manager passes.
        /// </summary>
        public void ViewManRemove(BaseObject baseObject, bool updateOnly, System.Type viewManType)
        {
            Brivelin.CyCore.Collections.IViewManEnumerator enumerator = this.viewManContainer.GetEnumerator();
            while (enumerator.MoveNext())
            {
                ViewMan current = enumerator.Current;
                if ((viewManType != null) && ((current.GetType() != viewManType) && !current.GetType().IsSubclassOf(viewManType)))
                {
                    continue;
                }
                baseObject.RemoveRepresentation(current, updateOnly);
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
        }

        /// <summary>
        /// Only the outermost call does work: it disables every manager, remembers the flags and
        /// returns true. A nested call finds managers already disabled and returns false, so its
        /// caller must not re-enable them. Example: GroupObjects disables and gets true, its inner
        /// Insert gets false, and the managers come back only in GroupObjects' finally.
        /// </summary>
        public bool DisableAllViewMans(ViewManEnableToggleFlags toggleBehavior)
        {
            if (this.viewMansEnabled)
            {
                this.viewMansEnabled = false;
                this.viewMansToggleBehavior = toggleBehavior;
                // Only the AccumulateUpdates bit reaches the managers:
                // WaitCursor|AccumulateUpdates and AccumulateUpdates both pass true, flags without
                // that bit pass false. Other bits are only stored in viewMansToggleBehavior.
                bool flag = (toggleBehavior & ViewManEnableToggleFlags.AccumulateUpdates) == ViewManEnableToggleFlags.AccumulateUpdates;
                Brivelin.CyCore.Collections.IViewManEnumerator enumerator = this.viewManContainer.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    bool flag2 = enumerator.Current.Disable(flag);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// No-op while managers are enabled. Otherwise every manager is enabled with
        /// immediateUpdate, then the stored flags are cleared and the enabled state is set again,
        /// making the next DisableAllViewMans the outermost one.
        /// </summary>
        public void EnableAllViewMans(bool immediateUpdate)
        {
            if (!this.viewMansEnabled)
            {
                Brivelin.CyCore.Collections.IViewManEnumerator enumerator = this.viewManContainer.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    enumerator.Current.Enable(immediateUpdate);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                this.viewMansToggleBehavior = 0;
                this.viewMansEnabled = true;
            }
        }

        /// <summary>
        /// Removes the first BView whose View is the given view straight from docGroup's list, not
        /// through RemoveBaseObject, so managers get no VisibilityFoilRemoved call; then drops the
        /// view from Views. The break right after Remove stops the loop before the enumerator moves
        /// on over the changed list.
        /// </summary>
        public void RemoveView(IView view)
        {
            Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.docGroup.BaseObjectList.GetEnumerator();
            while (enumerator.MoveNext())
            {
                // Each top-level entry is cast to BFoil before the BView test.
                BView current = (BFoil) enumerator.Current as BView;
                if ((current != null) && (current.View == view))
                {
                    this.docGroup.BaseObjectList.Remove(current);
                    break;
                }
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
            this.Views.Remove(view);
        }

        /// <summary>
        /// Wraps one object in a SelectionList with distance 0.0; without deselectCurrent the call
        /// toggles that object when others are already selected, as described in SelectObjects.
        /// </summary>
        public void SelectObject(BaseObject baseObject, bool deselectCurrent)
        {
            SelectionList selectionList = new SelectionList();
            int num = selectionList.Add(new Selection(baseObject, 0.0));
            this.SelectObjects(selectionList, deselectCurrent);
        }

        /// <summary>
        /// Works in three phases. With deselectCurrent, every current selection entry is cleared,
        /// grouped ones together with their group's members, and collected in list. Then
        /// selectionList is applied: into an empty selection each object is added; into a non-empty
        /// one each object is toggled. Finally, if anything changed, deselected objects are
        /// reported first, then selected ones, to handlers and to every view manager. A grouped
        /// object brings its group's members along in each phase.
        /// </summary>
        public void SelectObjects(SelectionList selectionList, bool deselectCurrent)
        {
            BaseObjectCollList list = new BaseObjectCollList();
            BaseObjectCollList collection = new BaseObjectCollList();
            if (deselectCurrent)
            {
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.selectedObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject current = (BaseObject) enumerator.Current;
                    // An ungrouped, non-group object is just cleared. A BGroup, or an object in
                    // one, clears each direct member of that group and adds them to list once
                    // each.
                    if (!(current is BGroup) && (current.Group == null))
                    {
                        current.IsSelected = false;
                        list.Add(current);
                    }
                    else
                    {
                        BGroup group = (current is BGroup) ? (current as BGroup) : current.Group;
                        if (group != null)
                        {
                            Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator2 = group.BaseObjectList.GetEnumerator();
                            while (enumerator2.MoveNext())
                            {
                                IBaseObject item = enumerator2.Current;
                                item.IsSelected = false;
                                if (!list.Contains(item))
                                {
                                    int num2 = list.Add(item);
                                }
                            }
                            if (enumerator2 is System.IDisposable)
                            {
                                (enumerator2 as System.IDisposable).Dispose();
                            }
                        }
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                // After clearing, the selection is empty, so the branch below adds rather than
                // toggles.
                this.selectedObjects.Clear();
            }
            // Additive branch: the selection is empty here, either because it was cleared above or
            // because nothing was selected.
            if (((selectionList != null) && (selectionList.Count > 0)) && (this.selectedObjects.Count == 0))
            {
                Brivelin.CyCore.Collections.ISelectionEnumerator enumerator3 = selectionList.GetEnumerator();
                while (enumerator3.MoveNext())
                {
                    BaseObject selectedObject = enumerator3.Current.SelectedObject;
                    // Picking a group or any member of one selects the whole group through
                    // AddGroupToSelectedObjects; the picked object itself is only added as one of
                    // the members.
                    if ((selectedObject is BGroup) || (selectedObject.Group != null))
                    {
                        BGroup group2 = (selectedObject is BGroup) ? (selectedObject as BGroup) : selectedObject.Group;
                        if (group2 != null)
                        {
                            AddGroupToSelectedObjects(group2, this.selectedObjects, collection, list, false);
                        }
                        continue;
                    }
                    selectedObject.IsSelected = true;
                    int num3 = this.selectedObjects.Add(selectedObject);
                    int num4 = collection.Add(selectedObject);
                }
                if (enumerator3 is System.IDisposable)
                {
                    (enumerator3 as System.IDisposable).Dispose();
                }
            }
            else if (((selectionList != null) && (selectionList.Count > 0)) && (this.selectedObjects.Count > 0))
            {
                // Toggle branch, reached only when deselectCurrent is false and something is
                // already selected. Example: selection {a}, list [a, b], both ungrouped: a is
                // removed and deselected, b added, leaving {b}.
                Brivelin.CyCore.Collections.ISelectionEnumerator enumerator4 = selectionList.GetEnumerator();
                while (enumerator4.MoveNext())
                {
                    BaseObject obj3 = enumerator4.Current.SelectedObject;
                    // Groups toggle member by member: members already selected are dropped, the
                    // rest are added.
                    if ((obj3 is BGroup) || (obj3.Group != null))
                    {
                        BGroup group3 = (obj3 is BGroup) ? (obj3 as BGroup) : obj3.Group;
                        if (group3 != null)
                        {
                            AddGroupToSelectedObjects(group3, this.selectedObjects, collection, list, true);
                        }
                    }
                    else if (this.selectedObjects.Contains(obj3))
                    {
                        this.selectedObjects.Remove(obj3);
                        obj3.IsSelected = false;
                        list.Add(obj3);
                    }
                    else
                    {
                        this.selectedObjects.Add(obj3);
                        obj3.IsSelected = true;
                        collection.Add(obj3);
                    }
                }
                if (enumerator4 is System.IDisposable)
                {
                    (enumerator4 as System.IDisposable).Dispose();
                }
            }
            // When nothing changed, no events fire and managers stay untouched. An object can be
            // in both lists, as when deselectCurrent is true and the same object is picked again;
            // it is deselected first and selected after, so it ends selected in the managers.
            if ((collection.Count > 0) || (list.Count > 0))
            {
                SelectObjectEventArgs eventArgs;
                // Every event gets the pick point and view map of selectionList; a null list gives
                // null for both.
                if (selectionList != null)
                {
                    eventArgs = new SelectObjectEventArgs(selectionList.BangPoint, selectionList.ViewMap);
                }
                else
                {
                    eventArgs = new SelectObjectEventArgs(null, null);
                }
                bool flag = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
                try
                {
                    // Reshape hooks are shown or hidden only when the active view map is a
                    // ViewMap2D; in other view maps objects just get Select and Deselect.
                    ViewMap2D _d = Application.ActiveViewMap as ViewMap2D;
                    Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator5 = list.GetEnumerator();
                    while (enumerator5.MoveNext())
                    {
                        BaseObject obj4 = (BaseObject) enumerator5.Current;
                        if (this.DeselectingBaseObject != null)
                        {
                            eventArgs.BaseObject = obj4;
                            this.DeselectingBaseObject(this, eventArgs);
                        }
                        Brivelin.CyCore.Collections.IViewManEnumerator enumerator6 = this.viewManContainer.GetEnumerator();
                        while (enumerator6.MoveNext())
                        {
                            ViewMan viewMan = enumerator6.Current;
                            obj4.Deselect(viewMan);
                        }
                        if (enumerator6 is System.IDisposable)
                        {
                            (enumerator6 as System.IDisposable).Dispose();
                        }
                        if ((obj4 is IReshapeable) && (_d != null))
                        {
                            _d.HideHooks(obj4);
                        }
                    }
                    if (enumerator5 is System.IDisposable)
                    {
                        (enumerator5 as System.IDisposable).Dispose();
                    }
                    Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator7 = collection.GetEnumerator();
                    while (enumerator7.MoveNext())
                    {
                        BaseObject obj5 = (BaseObject) enumerator7.Current;
                        if (this.SelectingBaseObject != null)
                        {
                            eventArgs.BaseObject = obj5;
                            this.SelectingBaseObject(this, eventArgs);
                        }
                        Brivelin.CyCore.Collections.IViewManEnumerator enumerator8 = this.viewManContainer.GetEnumerator();
                        while (enumerator8.MoveNext())
                        {
                            ViewMan man2 = enumerator8.Current;
                            obj5.Select(man2);
                        }
                        if (enumerator8 is System.IDisposable)
                        {
                            (enumerator8 as System.IDisposable).Dispose();
                        }
                        if ((obj5 is IReshapeable) && (_d != null))
                        {
                            _d.ShowHooks(obj5);
                        }
                    }
                    if (enumerator7 is System.IDisposable)
                    {
                        (enumerator7 as System.IDisposable).Dispose();
                    }
                    Application.MDIParent.UpdateModificationHowButtons(true);
                    if (SelectedObjectsChanged != null)
                    {
                        SelectedObjectsChanged(new DocumentEventArgs(this));
                    }
                }
                finally
                {
                    if (flag)
                    {
                        this.EnableAllViewMans(true);
                    }
                }
            }
        }

        /// <summary>
        /// Returns the modifications all selected objects allow: it starts from a fixed set and,
        /// for every object and every value of Modifications, clears the value the object refuses,
        /// giving the intersection. Example: if one of two objects refuses Delete, Delete is
        /// missing from the result. RotateInViewPlane is not in the start set and is added
        /// afterwards only when every selected object is an IGrapics2DElement. An empty selection
        /// returns 0.
        /// </summary>
        public Modifications GetSelectedObjectsModifications()
        {
            Modifications all = Modifications.Delete | Modifications.Copy | Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ | Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ | Modifications.MirrorByAxis | Modifications.MirrorByPlane | Modifications.Transform | Modifications.ChangeDrawingPriority | Modifications.AssignProperties | Modifications.MirrowX | Modifications.MirrowY;
            if (this.selectedObjects.Count > 0)
            {
                bool flag = true;
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.selectedObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject current = (BaseObject) enumerator.Current;
                    IEnumerator enumerator2 = Enum.GetValues(typeof(Modifications)).GetEnumerator();
                    while (enumerator2.MoveNext())
                    {
                        Modifications modification = (Modifications) enumerator2.Current;
                        if (!current.IsMutableBy(modification))
                        {
                            all &= ~modification;
                        }
                    }
                    if (enumerator2 is System.IDisposable)
                    {
                        (enumerator2 as System.IDisposable).Dispose();
                    }
                    if (!(current is Brivelin.CyCore.Graphics2D.IGrapics2DElement))
                    {
                        flag = false;
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                if (flag)
                {
                    all |= Modifications.RotateInViewPlane;
                }
                return all;
            }
            return 0;
        }

        /// <summary>
        /// Deletes the deletable selected objects under one Deleted undo entry, while Removing
        /// handlers may cancel or replace the list. Each object is taken off its foil, recorded for
        /// undo, removed from every view manager, broadcast as ObjectDocRemoved and dropped from
        /// the selection. Nothing happens when no selected object allows Delete.
        /// </summary>
        public void DeleteSelectedObjects()
        {
            BaseObjectCollList originalObjects = new BaseObjectCollList();
            Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.selectedObjects.GetEnumerator();
            while (enumerator.MoveNext())
            {
                BaseObject current = (BaseObject) enumerator.Current;
                if (current.IsMutableBy(Modifications.Delete))
                {
                    int num = originalObjects.Add(current);
                }
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
            if (originalObjects.Count != 0)
            {
                string g = null;
                // Undo text: a resource string for several objects, the single object's upper-case
                // type name for one.
                if (originalObjects.Count > 1)
                {
                    g = ResourceHelper.GetString("Brivelin.CyCore.Document.UI.20");
                }
                else if (originalObjects[0] is BaseObject)
                {
                    g = ((BaseObject) originalObjects[0]).GetTypeName(TypeNameCase.UpperCase);
                }
                bool flag = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
                try
                {
                    // The outer DisableClipping pair carries no object list; it surrounds the real
                    // delete, whose own Removing/Removed pair uses args2.
                    RemoveObjectsEventArgs eventArgs = new RemoveObjectsEventArgs(this, null, false, false, RemoveObjectsEventArgs.RemoveType.DisableClipping);
                    this.FireObjectsRemovingEvent(eventArgs);
                    RemoveObjectsEventArgs args2 = new RemoveObjectsEventArgs(this, originalObjects, false, false, RemoveObjectsEventArgs.RemoveType.Delete);
                    this.FireObjectsRemovingEvent(args2);
                    try
                    {
                        // A cancelling handler ends the method here, before any undo entry is
                        // opened; the outer finally still restores selection mode and managers.
                        if (args2.CancelEventArgs.Cancel)
                        {
                            return;
                        }
                        // A handler can return a replacement list in ResultList1, which replaces
                        // the objects to delete. If that leaves nothing, the undo text comes from
                        // ResultList2: the type name when it holds exactly one BaseObject, the
                        // plural resource text when it is null or holds other than one entry.
                        if (args2.ResultList1 != null)
                        {
                            originalObjects.Clear();
                            originalObjects.AddRange(args2.ResultList1);
                        }
                        if (originalObjects.Count == 0)
                        {
                            if ((args2.ResultList2 != null) && (args2.ResultList2.Count == 1))
                            {
                                if (args2.ResultList2[0] is BaseObject)
                                {
                                    g = ((BaseObject) args2.ResultList2[0]).GetTypeName(TypeNameCase.UpperCase);
                                }
                            }
                            else
                            {
                                g = ResourceHelper.GetString("Brivelin.CyCore.Document.UI.20");
                            }
                        }
                        bool enabledState = this.docUndoManager.OpenEntry(UndoManager.UndoType.Deleted, g);
                        enumerator = originalObjects.GetEnumerator();
                        while (enumerator.MoveNext())
                        {
                            BaseObject objectToBeRemoved = (BaseObject) enumerator.Current;
                            // InitializeRemove runs while the object is still on its foil; the
                            // foil is read before removal and handed to FinalizeRemove afterwards.
                            objectToBeRemoved.InitializeRemove();
                            BFoil foil = objectToBeRemoved.Foil;
                            if (foil != null)
                            {
                                foil.Modified = true;
                            }
                            objectToBeRemoved.IsSelected = false;
                            this.RemoveBaseObject(objectToBeRemoved);
                            // The object is recorded into the entry opened above, after it has
                            // left its foil.
                            bool flag3 = this.DocUndoManager.AddElement(objectToBeRemoved);
                            this.ViewManRemove(objectToBeRemoved, false);
                            BaseObjectEventArgs e = new BaseObjectEventArgs(objectToBeRemoved, BaseObjectEventDescription.ObjectDocRemoved, this);
                            this.OnDocumentBaseObjectModified(e);
                            // The object leaves selectedObjects directly, so deleted objects get
                            // no Deselecting event or Deselect call.
                            this.selectedObjects.Remove(objectToBeRemoved);
                            objectToBeRemoved.FinalizeRemove(foil);
                        }
                        if (enumerator is System.IDisposable)
                        {
                            (enumerator as System.IDisposable).Dispose();
                        }
                        this.FireObjectsRemovedEvent(args2);
                    }
                    catch (System.Exception exception)
                    {
                        Brivelin.PrilaZo.Logging.Log(this, exception.Message, LoggingType.Error);
                        this.FireObjectsRemovedEvent(eventArgs);
                        this.docUndoManager.CloseEntry();
                        throw;
                    }
                    // The DisableClipping Removing/Removed pair brackets the real delete. Its
                    // Removed event is raised even when the inner delete threw, because the catch
                    // above raises it before passing the exception on.
                    this.FireObjectsRemovedEvent(eventArgs);
                    this.docUndoManager.CloseEntry();
                }
                finally
                {
                    // Runs whether the delete finished, was cancelled or threw.
                    Application.MDIParent.SetSelectionMode(true);
                    if (flag)
                    {
                        this.EnableAllViewMans(true);
                    }
                }
            }
        }

        /// <summary>
        /// Walks the group's list recursively, nested groups first, then treats each entry, nested
        /// group objects included, as a member. Without multiselecting every member is selected and
        /// added to both lists once. With it each member toggles: a selected member is removed and
        /// reported as deselected unless it was selected earlier in the same call; an unselected
        /// one is added and reported as selected. Example: toggling group g {a, b} where only a is
        /// selected leaves b selected and a deselected.
        /// </summary>
        private static void AddGroupToSelectedObjects(BGroup group, BaseObjectCollList expandedSelectedObjects, BaseObjectCollList multiSelectedObjects, BaseObjectCollList multiDeselectedObjects, bool multiselecting)
        {
            Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = group.BaseObjectList.GetEnumerator();
            while (enumerator.MoveNext())
            {
                IBaseObject baseObject = enumerator.Current;
                if (baseObject is BGroup)
                {
                    AddGroupToSelectedObjects(baseObject as BGroup, expandedSelectedObjects, multiSelectedObjects, multiDeselectedObjects, multiselecting);
                }
                if (multiselecting)
                {
                    if (expandedSelectedObjects.Contains(baseObject))
                    {
                        expandedSelectedObjects.Remove(baseObject);
                        baseObject.IsSelected = false;
                        if (!multiSelectedObjects.Contains(baseObject))
                        {
                            int num2 = multiDeselectedObjects.Add(baseObject);
                        }
                        continue;
                    }
                    int num3 = expandedSelectedObjects.Add(baseObject);
                    baseObject.IsSelected = true;
                    if (!multiSelectedObjects.Contains(baseObject))
                    {
                        int num4 = multiSelectedObjects.Add(baseObject);
                    }
                    continue;
                }
                baseObject.IsSelected = true;
                if (!expandedSelectedObjects.Contains(baseObject))
                {
                    int num = expandedSelectedObjects.Add(baseObject);
                }
                if (!multiSelectedObjects.Contains(baseObject))
                {
                    int num5 = multiSelectedObjects.Add(baseObject);
                }
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
        }

        /// <summary>
        /// Needs a foil and at least two entries. A new BGroup takes each BaseObject entry as a
        /// member, and the group is inserted into the foil with the given undo mode. With
        /// CreateItem a GroupObjects undo entry wraps the insert and the optional selection, which
        /// replaces the current selection with the group.
        /// </summary>
        public void GroupObjects(BFoil foil, BaseObjectCollList objectsToGroup, bool selectGroup, UndoMode undoMode)
        {
            if ((foil != null) && (objectsToGroup.Count >= 2))
            {
                bool flag = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
                try
                {
                    BGroup baseObject = new BGroup(this, true);
                    Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = objectsToGroup.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        BaseObject obj3 = enumerator.Current as BaseObject;
                        if (obj3 != null)
                        {
                            baseObject.AddBaseObject(obj3);
                        }
                    }
                    if (enumerator is System.IDisposable)
                    {
                        (enumerator as System.IDisposable).Dispose();
                    }
                    if (undoMode == UndoMode.CreateItem)
                    {
                        bool flag2 = this.docUndoManager.OpenEntry(UndoManager.UndoType.GroupObjects, ResourceHelper.GetString("Brivelin.CyCore.Document.UI.29"));
                    }
                    this.Insert(baseObject, foil, undoMode);
                    if (selectGroup)
                    {
                        this.SelectObject(baseObject, true);
                    }
                    if (undoMode == UndoMode.CreateItem)
                    {
                        this.docUndoManager.CloseEntry();
                    }
                }
                finally
                {
                    if (flag)
                    {
                        this.EnableAllViewMans(true);
                    }
                }
            }
        }

        /// <summary>
        /// Collapses the selection to top-level units: an ungrouped object stands for itself, a
        /// grouped one for its group, each once. Example: selection {a, b, c} with b and c in group
        /// g gives [a, g], so g becomes nested in the new group. If collapsing leaves fewer than
        /// two entries, GroupObjects does nothing. The view's active foil receives the group.
        /// </summary>
        public void GroupSelectedObjects(IView activeView)
        {
            if ((activeView != null) && (this.selectedObjects.Count >= 2))
            {
                BaseObjectCollList objectsToGroup = new BaseObjectCollList();
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.selectedObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    IBaseObject item = enumerator.Current;
                    BGroup group = item.Group;
                    if (group == null)
                    {
                        if (!objectsToGroup.Contains(item))
                        {
                            objectsToGroup.Add(item);
                        }
                    }
                    else if (!objectsToGroup.Contains(group))
                    {
                        int num = objectsToGroup.Add(group);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                this.GroupObjects(activeView.ActiveFoil, objectsToGroup, true, UndoMode.CreateItem);
            }
        }

        /// <summary>
        /// Ungroups by clearing each member's ObjectGroup, removing the group object itself with an
        /// UngroupObjects undo entry, giving the members representations in every view manager
        /// again, and optionally selecting them instead of the old selection. An empty group adds
        /// nothing to removedObjects, so Remove does nothing.
        /// </summary>
        public void UngroupObjects(BGroup group, bool selectObjects, UndoMode undoMode)
        {
            if (group != null)
            {
                bool flag = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
                try
                {
                    BaseObjectCollList removedObjects = new BaseObjectCollList();
                    SelectionList selectionList = new SelectionList();
                    Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = group.BaseObjectList.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        IBaseObject baseObject = enumerator.Current;
                        if (!selectionList.Contains(baseObject))
                        {
                            BaseObject obj2 = baseObject as BaseObject;
                            if (obj2 != null)
                            {
                                obj2.ObjectGroup = null;
                                int num = selectionList.Add(new Selection(baseObject as BaseObject, 0.0));
                            }
                        }
                        if (!removedObjects.Contains(group))
                        {
                            int num2 = removedObjects.Add(group);
                        }
                    }
                    if (enumerator is System.IDisposable)
                    {
                        (enumerator as System.IDisposable).Dispose();
                    }
                    // The list form of Remove opens and closes its own entry when undoMode is
                    // CreateItem, and lets the group's foil carry out the removal.
                    this.Remove(removedObjects, undoMode, UndoManager.UndoType.UngroupObjects, ResourceHelper.GetString("Brivelin.CyCore.Document.UI.30"), false);
                    Brivelin.CyCore.Collections.ISelectionEnumerator enumerator2 = selectionList.GetEnumerator();
                    while (enumerator2.MoveNext())
                    {
                        Selection current = enumerator2.Current;
                        if (current.SelectedObject != null)
                        {
                            // Members are put back into every view manager after the group object
                            // is gone.
                            this.ViewManInsert(current.SelectedObject, false);
                        }
                    }
                    if (enumerator2 is System.IDisposable)
                    {
                        (enumerator2 as System.IDisposable).Dispose();
                    }
                    if (selectObjects)
                    {
                        this.SelectObjects(selectionList, true);
                    }
                }
                finally
                {
                    if (flag)
                    {
                        this.EnableAllViewMans(true);
                    }
                }
            }
        }

        /// <summary>
        /// Ungroups the group of the first selected object only; when that object has no group,
        /// UngroupObjects gets null and does nothing.
        /// </summary>
        public void UngroupSelectedObjects(IView activeView)
        {
            if ((activeView != null) && (this.selectedObjects.Count >= 1))
            {
                BGroup group = this.selectedObjects[0].Group as BGroup;
                this.UngroupObjects(group, true, UndoMode.CreateItem);
            }
        }

        /// <summary>
        /// Single-object insert used by most other inserts. Order: Inserting event,
        /// InitializeInsert, adding to the foil (or to docGroup when the object is itself a foil
        /// and foil is null), foil marked modified, representations in every manager, undo record,
        /// ObjectDocInserted broadcast with the reactive flag, Inserted event, FinalizeInsert. With
        /// sendEvents false the two events and the broadcast are skipped.
        /// </summary>
        public void Insert(BaseObject baseObject, BFoil foil, UndoMode undoMode, bool reactive, bool sendEvents)
        {
            if (baseObject == null)
            {
                throw new BaseArgumentNullException("baseObject");
            }
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                BaseObjectCollList originalObjects = new BaseObjectCollList();
                int num = originalObjects.Add(baseObject);
                InsertObjectsEventArgs eventArgs = new InsertObjectsEventArgs(this, originalObjects, false, false);
                if (sendEvents)
                {
                    this.FireObjectsInsertingEvent(eventArgs);
                }
                baseObject.InitializeInsert(sendEvents);
                this.InsertBaseObject(baseObject, foil);
                if (foil != null)
                {
                    foil.Modified = true;
                }
                this.ViewManInsert(baseObject, false);
                // With CreateItem the object is recorded only if an undo entry is already open;
                // nothing opens one here, so the string overloads wrap this call in their own
                // entry.
                if (undoMode == UndoMode.CreateItem)
                {
                    if (this.docUndoManager.CurrentEntry != null)
                    {
                        bool flag = this.docUndoManager.AddElement(baseObject);
                    }
                }
                if (sendEvents)
                {
                    BaseObjectEventArgs e = new BaseObjectEventArgs(baseObject, BaseObjectEventDescription.ObjectDocInserted, this);
                    e.Reactive = reactive;
                    this.OnDocumentBaseObjectModified(e);
                }
                if (sendEvents)
                {
                    this.FireObjectsInsertedEvent(eventArgs);
                }
                baseObject.FinalizeInsert(sendEvents);
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Inserts with events on and the given reactive flag.
        /// </summary>
        public void Insert(BaseObject baseObject, BFoil foil, UndoMode undoMode, bool reactive)
        {
            this.Insert(baseObject, foil, undoMode, reactive, true);
        }

        /// <summary>
        /// Non-reactive insert with events.
        /// </summary>
        public void Insert(BaseObject baseObject, BFoil foil, UndoMode undoMode)
        {
            this.Insert(baseObject, foil, undoMode, false);
        }

        /// <summary>
        /// Inserts inside its own Inserted undo entry, named after the object's upper-case type
        /// name when undoText is null or empty.
        /// </summary>
        public void Insert(BaseObject baseObject, BFoil foil, string undoText)
        {
            if ((undoText == null) || (undoText.Length == 0))
            {
                undoText = baseObject.GetTypeName(TypeNameCase.UpperCase);
            }
            this.docUndoManager.OpenEntry(UndoManager.UndoType.Inserted, undoText);
            this.Insert(baseObject, foil, UndoMode.CreateItem);
            this.docUndoManager.CloseEntry();
        }

        /// <summary>
        /// The empty text makes the entry carry the object's type name.
        /// </summary>
        public void Insert(BaseObject baseObject, BFoil foil)
        {
            this.Insert(baseObject, foil, string.Empty);
        }

        /// <summary>
        /// Inserts the list with the foil's own finalizing, singleEventOnly being false.
        /// </summary>
        public void Insert(BaseObjectCollList baseObjectList, BFoil foil, UndoMode undoMode)
        {
            this.Insert(baseObjectList, foil, undoMode, false);
        }

        /// <summary>
        /// Inserts a list into one foil, which must not be null, firing Inserting and Inserted once
        /// for the whole list. The foil's InitializeInsert result is kept and handed back to its
        /// FinalizeInsert with undoMode. With singleEventOnly that call is replaced by a per-object
        /// loop doing FinalizeInsert, an undo record into an open entry and representations in
        /// every manager, with no per-object broadcast.
        /// </summary>
        public void Insert(BaseObjectCollList baseObjectList, BFoil foil, UndoMode undoMode, bool singleEventOnly)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                InsertObjectsEventArgs eventArgs = new InsertObjectsEventArgs(this, baseObjectList, false, false);
                this.FireObjectsInsertingEvent(eventArgs);
                FoilUpdateResult tag = foil.InitializeInsert(baseObjectList);
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = baseObjectList.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject baseObject = (BaseObject) enumerator.Current;
                    this.InsertBaseObject(baseObject, foil);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                foil.Modified = true;
                if (!singleEventOnly)
                {
                    foil.FinalizeInsert(baseObjectList, undoMode, tag);
                }
                else
                {
                    enumerator = baseObjectList.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        BaseObject obj4 = (BaseObject) enumerator.Current;
                        obj4.FinalizeInsert();
                        if (undoMode == UndoMode.CreateItem)
                        {
                            if (this.docUndoManager.CurrentEntry != null)
                            {
                                bool flag = this.docUndoManager.AddElement(obj4);
                            }
                        }
                        this.ViewManInsert(obj4, false);
                    }
                    if (enumerator is System.IDisposable)
                    {
                        (enumerator as System.IDisposable).Dispose();
                    }
                }
                this.FireObjectsInsertedEvent(eventArgs);
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Wraps the list insert in one Inserted entry; undoText is used as given.
        /// </summary>
        public void Insert(BaseObjectCollList baseObjectList, BFoil foil, string undoText)
        {
            bool flag = this.docUndoManager.OpenEntry(UndoManager.UndoType.Inserted, undoText);
            this.Insert(baseObjectList, foil, UndoMode.CreateItem);
            this.docUndoManager.CloseEntry();
        }

        /// <summary>
        /// Puts an object back during undo or redo: no undo record is made, InitializeInsert runs
        /// before the Inserting event, the event arguments carry true for both flags, and the
        /// broadcast is ObjectUndoInserted.
        /// </summary>
        public void UndoInsert(BaseObject baseObject, BFoil foil)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                baseObject.InitializeInsert();
                BaseObjectCollList originalObjects = new BaseObjectCollList(1);
                int num = originalObjects.Add(baseObject);
                InsertObjectsEventArgs eventArgs = new InsertObjectsEventArgs(this, originalObjects, true, true);
                this.FireObjectsInsertingEvent(eventArgs);
                this.InsertBaseObject(baseObject, foil);
                if (foil != null)
                {
                    foil.Modified = true;
                }
                this.ViewManInsert(baseObject, false);
                BaseObjectEventArgs e = new BaseObjectEventArgs(baseObject, BaseObjectEventDescription.ObjectUndoInserted, this);
                this.OnDocumentBaseObjectModified(e);
                this.FireObjectsInsertedEvent(eventArgs);
                baseObject.FinalizeInsert();
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Inserts a view-specific object into the view's own BView foil and gives it a
        /// representation only in that view's manager. Throws on a null object or view map, or when
        /// the view map has no view foil or manager. Marks the object view-specific, records it
        /// into an open undo entry with CreateItem and broadcasts ObjectDocInserted, but fires no
        /// Inserting or Inserted event.
        /// </summary>
        public void InsertExclusively(BaseObject baseObject, IViewMap viewMap, UndoMode undoMode)
        {
            if (baseObject == null)
            {
                throw new BaseArgumentNullException("baseObject");
            }
            if (viewMap == null)
            {
                throw new BaseArgumentNullException("viewMap");
            }
            BView foil = viewMap.ViewFoil;
            if (foil == null)
            {
                throw new BaseArgumentException(ResourceHelper.GetString("Brivelin.CyCore.Doc.Document.CS.Errorcode.0"), "viewMap");
            }
            ViewMan viewMan = viewMap.ViewMan;
            if (viewMan == null)
            {
                throw new BaseArgumentException(ResourceHelper.GetString("Brivelin.CyCore.Doc.Document.CS.Errorcode.1"), "viewMap");
            }
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                baseObject.IsViewSpecific = true;
                baseObject.InitializeInsert(true);
                this.InsertBaseObject(baseObject, foil);
                foil.Modified = true;
                viewMan.InsertRepresentation(baseObject);
                if (undoMode == UndoMode.CreateItem)
                {
                    if (this.docUndoManager.CurrentEntry != null)
                    {
                        this.docUndoManager.AddElement(baseObject);
                    }
                }
                BaseObjectEventArgs e = new BaseObjectEventArgs(baseObject, BaseObjectEventDescription.ObjectDocInserted, this);
                this.OnDocumentBaseObjectModified(e);
                baseObject.FinalizeInsert(true);
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Wraps the insert in one Inserted undo entry with the given text.
        /// </summary>
        public void InsertExclusively(BaseObject baseObject, IViewMap viewMap, string undoText)
        {
            bool flag = this.docUndoManager.OpenEntry(UndoManager.UndoType.Inserted, undoText);
            this.InsertExclusively(baseObject, viewMap, UndoMode.CreateItem);
            this.docUndoManager.CloseEntry();
        }

        /// <summary>
        /// Sends a broadcast for each object, singleEventOnly being false.
        /// </summary>
        public void InsertExclusively(BaseObjectCollList baseObjectList, IViewMap viewMap, UndoMode undoMode)
        {
            this.InsertExclusively(baseObjectList, viewMap, undoMode, false);
        }

        /// <summary>
        /// List form of InsertExclusively with the same checks. All objects are first marked
        /// view-specific, initialized and added to the view's foil; a second pass broadcasts each
        /// one (skipped with singleEventOnly), finalizes it, records it for undo and gives it a
        /// representation in the view's manager. Inserting and Inserted fire once for the whole
        /// list.
        /// </summary>
        public void InsertExclusively(BaseObjectCollList baseObjectList, IViewMap viewMap, UndoMode undoMode, bool singleEventOnly)
        {
            if (baseObjectList == null)
            {
                throw new BaseArgumentNullException("baseObjectList");
            }
            if (viewMap == null)
            {
                throw new BaseArgumentNullException("viewMap");
            }
            BView foil = viewMap.ViewFoil;
            if (foil == null)
            {
                throw new BaseArgumentException(ResourceHelper.GetString("Brivelin.CyCore.Doc.Document.CS.Errorcode.0"), "viewMap");
            }
            ViewMan viewMan = viewMap.ViewMan;
            if (viewMan == null)
            {
                throw new BaseArgumentException(ResourceHelper.GetString("Brivelin.CyCore.Doc.Document.CS.Errorcode.1"), "viewMap");
            }
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                InsertObjectsEventArgs eventArgs = new InsertObjectsEventArgs(this, baseObjectList, false, false);
                this.FireObjectsInsertingEvent(eventArgs);
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = baseObjectList.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject obj2 = (BaseObject) enumerator.Current;
                    obj2.IsViewSpecific = true;
                    obj2.InitializeInsert();
                    this.InsertBaseObject(obj2, foil);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                foil.Modified = true;
                enumerator = baseObjectList.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject obj3 = (BaseObject) enumerator.Current;
                    if (!singleEventOnly)
                    {
                        BaseObjectEventArgs e = new BaseObjectEventArgs(obj3, BaseObjectEventDescription.ObjectDocInserted, this);
                        this.OnDocumentBaseObjectModified(e);
                    }
                    obj3.FinalizeInsert();
                    if (undoMode == UndoMode.CreateItem)
                    {
                        if (this.docUndoManager.CurrentEntry != null)
                        {
                            bool flag = this.docUndoManager.AddElement(obj3);
                        }
                    }
                    viewMan.InsertRepresentation(obj3);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                this.FireObjectsInsertedEvent(eventArgs);
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Wraps the list insert in one Inserted undo entry with the given text.
        /// </summary>
        public void InsertExclusively(BaseObjectCollList baseObjectList, IViewMap viewMap, string undoText)
        {
            bool flag = this.docUndoManager.OpenEntry(UndoManager.UndoType.Inserted, undoText);
            this.InsertExclusively(baseObjectList, viewMap, UndoMode.CreateItem);
            this.docUndoManager.CloseEntry();
        }

        /// <summary>
        /// Inserts into the document's BFoilInternal; FoilInternal throws when there is none.
        /// </summary>
        public void InsertInternally(BaseObject baseObject, UndoMode undoMode)
        {
            BFoilInternal foilInternal = this.FoilInternal;
            this.Insert(baseObject, foilInternal, undoMode);
        }

        /// <summary>
        /// Wraps the internal insert in one Inserted undo entry.
        /// </summary>
        public void InsertInternally(BaseObject baseObject, string undoText)
        {
            bool flag = this.docUndoManager.OpenEntry(UndoManager.UndoType.Inserted, undoText);
            this.InsertInternally(baseObject, UndoMode.CreateItem);
            this.docUndoManager.CloseEntry();
        }

        /// <summary>
        /// Single-object remove. Order: InitializeRemove, Removing event, foil marked modified,
        /// IsSelected cleared, taken off its foil, undo record into an open entry with CreateItem,
        /// removed from every view manager, ObjectDocRemoved broadcast and Removed event when
        /// sendEvents, then FinalizeRemove with the former foil. Only the IsSelected flag is
        /// cleared; selectedObjects is left as it is.
        /// </summary>
        public void Remove(BaseObject baseObject, UndoMode undoMode, bool reactive, bool sendEvents)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                baseObject.InitializeRemove(sendEvents);
                BaseObjectCollList originalObjects = new BaseObjectCollList(1);
                originalObjects.Add(baseObject);
                RemoveObjectsEventArgs eventArgs = new RemoveObjectsEventArgs(this, originalObjects, reactive, false);
                if (sendEvents)
                {
                    this.FireObjectsRemovingEvent(eventArgs);
                }
                BFoil bFoil = baseObject.Foil;
                if (bFoil != null)
                {
                    bFoil.Modified = true;
                }
                baseObject.IsSelected = false;
                this.RemoveBaseObject(baseObject);
                if (undoMode == UndoMode.CreateItem)
                {
                    if (this.DocUndoManager.CurrentEntry != null)
                    {
                        bool flag = this.DocUndoManager.AddElement(baseObject);
                    }
                }
                this.ViewManRemove(baseObject, false);
                if (sendEvents)
                {
                    BaseObjectEventArgs e = new BaseObjectEventArgs(baseObject, BaseObjectEventDescription.ObjectDocRemoved, this, reactive);
                    this.OnDocumentBaseObjectModified(e);
                    this.FireObjectsRemovedEvent(eventArgs);
                }
                baseObject.FinalizeRemove(bFoil);
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Removes with events on and the given reactive flag.
        /// </summary>
        public void Remove(BaseObject baseObject, UndoMode undoMode, bool reactive)
        {
            this.Remove(baseObject, undoMode, reactive, true);
        }

        /// <summary>
        /// Non-reactive remove with events.
        /// </summary>
        public void Remove(BaseObject baseObject, UndoMode undoMode)
        {
            this.Remove(baseObject, undoMode, false);
        }

        /// <summary>
        /// Removes inside its own Deleted undo entry with no text.
        /// </summary>
        public void Remove(BaseObject baseObject)
        {
            bool flag = this.docUndoManager.OpenEntry(UndoManager.UndoType.Deleted, null);
            this.Remove(baseObject, UndoMode.CreateItem);
            this.docUndoManager.CloseEntry();
        }

        /// <summary>
        /// List remove delegated to the foils: the distinct foils of the objects each get
        /// InitializeRemove with the whole list, their results kept in Tag, then FinalizeRemove in
        /// reverse order. Example: objects on foils [F1, F2] initialize F1, F2 and finalize F2, F1.
        /// Removing and Removed fire once; with CreateItem the entry opens after Removing. Throws
        /// on null, does nothing on an empty list.
        /// </summary>
        public void Remove(BaseObjectCollList baseObjectList, UndoMode undoMode, UndoManager.UndoType undoType, string undoText, bool reactive)
        {
            if (baseObjectList == null)
            {
                throw new BaseArgumentNullException("baseObjectList");
            }
            if (baseObjectList.Count != 0)
            {
                bool flag = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
                try
                {
                    RemoveObjectsEventArgs eventArgs = new RemoveObjectsEventArgs(this, baseObjectList, reactive, false);
                    this.FireObjectsRemovingEvent(eventArgs);
                    BaseObjectCollList list = new BaseObjectCollList();
                    Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = baseObjectList.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        BaseObject obj2 = (BaseObject) enumerator.Current;
                        if (!list.Contains(obj2.Foil))
                        {
                            int num = list.Add(obj2.Foil);
                        }
                    }
                    if (enumerator is System.IDisposable)
                    {
                        (enumerator as System.IDisposable).Dispose();
                    }
                    if (undoMode == UndoMode.CreateItem)
                    {
                        bool flag2 = this.docUndoManager.OpenEntry(undoType, undoText);
                    }
                    enumerator = list.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        BFoil foil = ((BaseObject) enumerator.Current) as BFoil;
                        if (foil != null)
                        {
                            foil.Tag = foil.InitializeRemove(baseObjectList, undoMode);
                        }
                    }
                    if (enumerator is System.IDisposable)
                    {
                        (enumerator as System.IDisposable).Dispose();
                    }
                    for (int i = list.Count - 1; i >= 0; i--)
                    {
                        BFoil foil2 = list[i] as BFoil;
                        if (foil2 != null)
                        {
                            foil2.Modified = true;
                            foil2.FinalizeRemove(baseObjectList, foil2.Tag as FoilUpdateResult);
                        }
                    }
                    if (undoMode == UndoMode.CreateItem)
                    {
                        this.docUndoManager.CloseEntry();
                    }
                    this.FireObjectsRemovedEvent(eventArgs);
                }
                finally
                {
                    if (flag)
                    {
                        this.EnableAllViewMans(true);
                    }
                }
            }
        }

        /// <summary>
        /// Default list remove: Deleted undo type, a resource text, not reactive.
        /// </summary>
        public void Remove(BaseObjectCollList baseObjectList, UndoMode undoMode)
        {
            this.Remove(baseObjectList, undoMode, UndoManager.UndoType.Deleted, ResourceHelper.GetString("Brivelin.CyCore.Document.UI.25"), false);
        }

        /// <summary>
        /// Undo-side replay of a delete: as in DeleteSelectedObjects, handlers may cancel or
        /// replace the list through ResultList1, which rewrites the caller's list, but nothing is
        /// recorded for undo and the broadcast is ObjectUndoRemoved. Each object also leaves
        /// selectedObjects. An empty list does nothing.
        /// </summary>
        public void UndoRemove(BaseObjectCollList objectsToDelete)
        {
            if (objectsToDelete.Count != 0)
            {
                bool flag = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
                try
                {
                    RemoveObjectsEventArgs args2 = new RemoveObjectsEventArgs(this, objectsToDelete, false, true, RemoveObjectsEventArgs.RemoveType.Delete);
                    this.FireObjectsRemovingEvent(args2);
                    if (!args2.CancelEventArgs.Cancel)
                    {
                        if (args2.ResultList1 != null)
                        {
                            objectsToDelete.Clear();
                            objectsToDelete.AddRange(args2.ResultList1);
                        }
                        Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = objectsToDelete.GetEnumerator();
                        while (enumerator.MoveNext())
                        {
                            BaseObject objectToBeRemoved = (BaseObject) enumerator.Current;
                            objectToBeRemoved.InitializeRemove();
                            BFoil bFoil = objectToBeRemoved.Foil;
                            if (bFoil != null)
                            {
                                bFoil.Modified = true;
                            }
                            objectToBeRemoved.IsSelected = false;
                            this.RemoveBaseObject(objectToBeRemoved);
                            this.ViewManRemove(objectToBeRemoved, false);
                            BaseObjectEventArgs e = new BaseObjectEventArgs(objectToBeRemoved, BaseObjectEventDescription.ObjectUndoRemoved, this);
                            this.OnDocumentBaseObjectModified(e);
                            this.selectedObjects.Remove(objectToBeRemoved);
                            objectToBeRemoved.FinalizeRemove(bFoil);
                        }
                        if (enumerator is System.IDisposable)
                        {
                            (enumerator as System.IDisposable).Dispose();
                        }
                        this.FireObjectsRemovedEvent(args2);
                    }
                }
                finally
                {
                    if (flag)
                    {
                        this.EnableAllViewMans(true);
                    }
                }
            }
        }

        /// <summary>
        /// Single-object undo-side removal: Removing fires before InitializeRemove, no cancel check
        /// is made, nothing is recorded for undo and the broadcast is ObjectUndoRemoved.
        /// </summary>
        public void UndoRemove(BaseObject baseObject)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                BaseObjectCollList originalObjects = new BaseObjectCollList();
                int num = originalObjects.Add(baseObject);
                RemoveObjectsEventArgs eventArgs = new RemoveObjectsEventArgs(this, originalObjects, false, true, RemoveObjectsEventArgs.RemoveType.Delete);
                this.FireObjectsRemovingEvent(eventArgs);
                baseObject.InitializeRemove();
                BFoil foil = baseObject.Foil;
                if (foil != null)
                {
                    foil.Modified = true;
                }
                this.RemoveBaseObject(baseObject);
                this.ViewManRemove(baseObject, false);
                BaseObjectEventArgs args2 = new BaseObjectEventArgs(baseObject, BaseObjectEventDescription.ObjectUndoRemoved, this);
                this.OnDocumentBaseObjectModified(args2);
                this.FireObjectsRemovedEvent(eventArgs);
                baseObject.FinalizeRemove(foil);
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Swaps one object instance for another in the same foil during undo: removingObject is
        /// announced as ObjectUndoChanged with insertingObject as data, taken off through
        /// RemoveFromFoil and finalized; insertingObject then goes into that same foil through
        /// InsertToFoil. No Inserting or Removing events fire and no view manager is called
        /// directly here. The selection follows the objects' IsSelected flags.
        /// </summary>
        public void UndoChangeReplaceObject(BaseObject removingObject, BaseObject insertingObject)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                removingObject.InitializeRemove();
                BFoil foil = removingObject.Foil;
                if (foil != null)
                {
                    foil.Modified = true;
                }
                // The broadcast runs before removal, while removingObject is still on its foil.
                BaseObjectEventArgs e = new BaseObjectEventArgs(removingObject, BaseObjectEventDescription.ObjectUndoChanged, insertingObject);
                this.OnDocumentBaseObjectModified(e);
                removingObject.RemoveFromFoil(this);
                removingObject.FinalizeRemove(foil);
                if (removingObject.IsSelected)
                {
                    this.selectedObjects.Remove(removingObject);
                }
                insertingObject.InitializeInsert();
                insertingObject.InsertToFoil(this, foil);
                // insertingObject is added to selectedObjects only when its IsSelected flag is set
                // and it is not listed yet.
                if (insertingObject.IsSelected && !this.selectedObjects.Contains(insertingObject))
                {
                    int num = this.selectedObjects.Add(insertingObject);
                }
                BaseObjectEventArgs args2 = new BaseObjectEventArgs(insertingObject, BaseObjectEventDescription.ObjectChanged, null);
                insertingObject.RaiseBaseObjectModified(args2);
                // Two notices follow: ObjectChanged through RaiseBaseObjectModified, then
                // UpdateModified with ObjectUndoInserted naming the object it replaced.
                BaseObjectEventArgs args3 = new BaseObjectEventArgs(insertingObject, BaseObjectEventDescription.ObjectUndoInserted, removingObject, true);
                insertingObject.UpdateModified(args3);
                insertingObject.FinalizeInsert();
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Puts deleted objects back during undo. Handlers of the inner Inserting event may cancel
        /// or replace the list, and ResultList1 rewrites the caller's list. Each object is
        /// initialized, put back on its foil, marked modified, given representations in every
        /// manager, broadcast as ObjectUndoInserted and finalized; nothing is recorded for undo. An
        /// empty list fires nothing.
        /// </summary>
        public void ReInsertDeletedObjects(BaseObjectCollList objects)
        {
            bool flag = false;
            try
            {
                flag = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
                if (objects.Count != 0)
                {
                    // This is the same bracketing as in DeleteSelectedObjects: a DisableClipping
                    // Inserting/Inserted pair surrounds the real re-insert. Exceptions at every
                    // level are logged and swallowed, so the outer Inserted event and the re-enabling of the
                    // view managers always run.
                    InsertObjectsEventArgs eventArgs = new InsertObjectsEventArgs(this, objects, false, true, InsertObjectsEventArgs.InsertType.DisableClipping);
                    this.FireObjectsInsertingEvent(eventArgs);
                    try
                    {
                        InsertObjectsEventArgs args2 = new InsertObjectsEventArgs(this, objects, false, true);
                        this.FireObjectsInsertingEvent(args2);
                        if (!args2.CancelEventArgs.Cancel)
                        {
                            if (args2.ResultList1 != null)
                            {
                                objects.Clear();
                                objects.AddRange(args2.ResultList1);
                            }
                            try
                            {
                                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = objects.GetEnumerator();
                                while (enumerator.MoveNext())
                                {
                                    BaseObject objectToBeInserted = (BaseObject) enumerator.Current;
                                    objectToBeInserted.InitializeInsert();
                                    BFoil foil = objectToBeInserted.Foil;
                                    if (foil == null)
                                    {
                                        // An object without a foil that is itself a BFoil returns
                                        // to docGroup.
                                        if (objectToBeInserted is BFoil)
                                        {
                                            this.InsertBaseObject(objectToBeInserted, null);
                                        }
                                        else
                                        {
                                            // An object that lost its foil reference is put back
                                            // onto the foil recorded by its objectFoilGuid.
                                            // FindBaseObjectByGuid searches the top level and one
                                            // level of groups. If no match is found, foil is null
                                            // and InsertBaseObject throws, which the catch below
                                            // logs.
                                            foil = this.FindBaseObjectByGuid(objectToBeInserted.objectFoilGuid) as BFoil;
                                            this.InsertBaseObject(objectToBeInserted, foil);
                                        }
                                    }
                                    else
                                    {
                                        this.InsertBaseObject(objectToBeInserted, foil);
                                    }
                                    if (foil != null)
                                    {
                                        foil.Modified = true;
                                    }
                                    this.ViewManInsert(objectToBeInserted, false);
                                    BaseObjectEventArgs e = new BaseObjectEventArgs(objectToBeInserted, BaseObjectEventDescription.ObjectUndoInserted, this);
                                    this.OnDocumentBaseObjectModified(e);
                                    objectToBeInserted.FinalizeInsert();
                                }
                                if (enumerator is System.IDisposable)
                                {
                                    (enumerator as System.IDisposable).Dispose();
                                }
                                // The inner Inserted fires only when the loop ran through without
                                // an exception.
                                this.FireObjectsInsertedEvent(args2);
                            }
                            catch (System.Exception exception)
                            {
                                Brivelin.PrilaZo.Logging.Log(this, exception.Message, LoggingType.Error);
                            }
                        }
                    }
                    catch (System.Exception exception2)
                    {
                        Brivelin.PrilaZo.Logging.Log(this, exception2.Message, LoggingType.Error);
                    }
                    this.FireObjectsInsertedEvent(eventArgs);
                }
            }
            catch (System.Exception exception3)
            {
                Brivelin.PrilaZo.Logging.Log(this, exception3.Message, LoggingType.Error);
            }
            finally
            {
                if (flag)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Opens properties for the selection: one object runs its
        /// IDefaultTaskCustomizer.OnDefaultTask when it has one, otherwise its own dialog; several
        /// objects share one tree dialog titled from resources. An empty selection does nothing.
        /// </summary>
        public void PropertiesDialog(IViewMap viewMap)
        {
            if (this.selectedObjects.Count != 0)
            {
                if (this.selectedObjects.Count == 1)
                {
                    BaseObject item = this.selectedObjects[0] as BaseObject;
                    if (item is IDefaultTaskCustomizer)
                    {
                        (item as IDefaultTaskCustomizer).OnDefaultTask(viewMap, null);
                    }
                    else if (item != null)
                    {
                        item.ShowDialog(Application.MDIWindow);
                    }
                }
                else
                {
                    // The tree dialog gets the selection list itself, not the read-only wrapper.
                    DialogResult result = ((CyPageDialog) new CyTreeDialog { CustomizedDialogTitle = ResourceHelper.GetString("Brivelin.CyCore.Document.UI.31") }).ShowDialog(Application.MDIWindow, (ICyDialogObject) null, (IList) this.selectedObjects);
                }
            }
        }

        /// <summary>
        /// Asks the object to change its drawing priority in each view manager; no undo record is
        /// made here.
        /// </summary>
        public void ChangeBaseObjectDrawingPriority(BaseObject baseObject, int priority)
        {
            Brivelin.CyCore.Collections.IViewManEnumerator enumerator = this.viewManContainer.GetEnumerator();
            while (enumerator.MoveNext())
            {
                ViewMan viewMan = enumerator.Current;
                baseObject.ChangeDrawingPriority(viewMan, priority);
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
        }

        /// <summary>
        /// Move command for the selection. CallTransformTool handlers get the first chance; if none
        /// returns true, a single selected object may provide its own tool for MoveX|MoveY|MoveZ,
        /// otherwise a ToolMove on the view's active foil is pushed. activeView must not be null.
        /// An empty selection does nothing.
        /// </summary>
        public void cmdMoveSelection(IView activeView, bool withReferencePoint)
        {
            if (this.selectedObjects.Count > 0)
            {
                if (!this.OnCallTransformTool(new TransformEventArgs(TransformEventArgs.eTransformtype.translation_global, activeView, Brivelin.CyMath.Util.AxisType.Vector, withReferencePoint, null, activeView.Document.SelectedObjects)))
                {
                    Brivelin.CyCore.Tools.Tool tool = null;
                    if (this.selectedObjects.Count == 1)
                    {
                        tool = ((BaseObject) this.selectedObjects[0]).GetMutationTool(Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ);
                    }
                    if (tool == null)
                    {
                        tool = new ToolMove(this, activeView.ActiveFoil, withReferencePoint, true, false);
                    }
                    activeView.Document.ToolStack.Push(tool, true);
                }
            }
        }

        /// <summary>
        /// Mirror command: axis 'x' or 'X' mirrors about x, any other character about y.
        /// CallTransformTool handlers get the first chance, as in cmdMoveSelection.
        /// </summary>
        public void cmdMirrowSelection(IView activeView, char axis, bool withReferencePoint)
        {
            if (this.selectedObjects.Count > 0)
            {
                if (!this.OnCallTransformTool(new TransformEventArgs(TransformEventArgs.eTransformtype.mirror, activeView, Brivelin.CyMath.Util.AxisType.Vector, withReferencePoint, null, activeView.Document.SelectedObjects)))
                {
                    Brivelin.CyCore.Tools.Tool tool = null;
                    ToolMirrow.eAxis axis2 = ToolMirrow.eAxis.y;
                    if ((axis == 'x') || (axis == 'X'))
                    {
                        axis2 = ToolMirrow.eAxis.x;
                    }
                    if (tool == null)
                    {
                        tool = new ToolMirrow(this, activeView.ActiveFoil, axis2, withReferencePoint, true, false);
                    }
                    activeView.Document.ToolStack.Push(tool, true);
                }
            }
        }

        /// <summary>
        /// Rotate command about the given axis; needs a view with a ViewMap and counts the
        /// selection of activeView's document. If no CallTransformTool handler returns true, an
        /// exclusive ToolRotate is pushed.
        /// </summary>
        public void cmdRotateSelection(IView activeView, Brivelin.CyMath.Util.AxisType axis, bool withReferencePoint)
        {
            if ((activeView != null) && (activeView.ViewMap != null))
            {
                if (activeView.Document.SelectedObjects.Count > 0)
                {
                    if (!this.OnCallTransformTool(new TransformEventArgs(TransformEventArgs.eTransformtype.rotate_global, activeView, axis, withReferencePoint, null, activeView.Document.SelectedObjects)))
                    {
                        ToolRotate obj2 = new ToolRotate(this, activeView.ActiveFoil, null, null, Brivelin.CyCore.Tools.Tool.ExclusiveMode.Exclusive, axis, withReferencePoint);
                        activeView.Document.ToolStack.Push(obj2, true);
                    }
                }
            }
        }

        /// <summary>
        /// Rotation in the view plane works only in a ViewMap2D; any other view map does nothing.
        /// </summary>
        public void cmdRotateSelectionInViewPlane(IView activeView, bool withReferencePoint)
        {
            if ((activeView != null) && ((activeView.ViewMap != null) && (activeView.ViewMap is ViewMap2D)))
            {
                if (activeView.Document.SelectedObjects.Count > 0)
                {
                    if (!this.OnCallTransformTool(new TransformEventArgs(TransformEventArgs.eTransformtype.rotate_local, activeView, Brivelin.CyMath.Util.AxisType.Vector, withReferencePoint, null, activeView.Document.SelectedObjects)))
                    {
                        ToolRotateInViewPlane obj2 = new ToolRotateInViewPlane(this, activeView.ActiveFoil, activeView, withReferencePoint);
                        activeView.Document.ToolStack.Push(obj2, true);
                    }
                }
            }
        }

        /// <summary>
        /// Each document hears ActiveFoilChanged from the shared DocManager, so every live document
        /// aborts all its tools whenever the active foil changes, not only the document that holds
        /// that foil. Errors are logged by stack trace only.
        /// </summary>
        private void OnActiveFoilChanged(FoilEventArgs eventArgs)
        {
            try
            {
                if (this.ToolStack != null)
                {
                    this.ToolStack.AbortAllTools();
                }
            }
            catch (System.Exception exception)
            {
                Brivelin.PrilaZo.Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Moves one object through MoveObjects with a one-element translation list.
        /// </summary>
        public void MoveObject(BaseObject theObject, Vector3 translation, bool createUndoEntry)
        {
            BaseObjectCollList objects = new BaseObjectCollList(1);
            objects.Add(theObject);
            Vector3List translations = new Vector3List(1);
            translations.Add(translation);
            this.MoveObjects(objects, translations, createUndoEntry);
        }

        /// <summary>
        /// Moves objects in one batch: the distinct foils of the objects get InitializeTransform,
        /// each object is moved by its translation, the foils get FinalizeTransform in reverse
        /// order, and ChangedObjects fires. With createUndoEntry one Moved entry holds the
        /// translations, and the foils record with CreateItem.
        /// </summary>
        public void MoveObjects(BaseObjectCollList objects, Vector3List translations, bool createUndoEntry)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                BaseObjectCollList expandedObjects = new BaseObjectCollList();
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = objects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject baseObject = (BaseObject) enumerator.Current;
                    if (!expandedObjects.Contains(baseObject.Foil))
                    {
                        int num = expandedObjects.Add(baseObject.Foil);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                if (createUndoEntry)
                {
                    bool flag = this.DocUndoManager.OpenEntry(UndoManager.UndoType.Moved, ResourceHelper.GetString("Brivelin.CyCore.Document.MoveObjectsUndo"), translations);
                }
                enumerator = expandedObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BFoil foil = ((BaseObject) enumerator.Current) as BFoil;
                    if (foil != null)
                    {
                        foil.Tag = foil.InitializeTransform(objects, createUndoEntry ? UndoMode.CreateItem : UndoMode.None);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                int num2 = 0;
                while (num2 < objects.Count)
                {
                    BaseObject obj3 = objects[num2] as BaseObject;
                    // Translations pair with objects by index; past the end of the list the first
                    // translation is used. Example: three objects with [t0, t1] move by t0, t1 and
                    // t0. The list must hold at least one vector.
                    Vector3 num = (num2 >= 0) && (num2 < translations.Count) ? translations[num2] : translations[0];
                    // A null or near-zero translation leaves the object unmoved, though its foil
                    // is still finalized.
                    if (((obj3 != null) && (num != null)) && !Brivelin.CyMath.Util.NearZero(num.LengthSquared))
                    {
                        obj3.Move(num, false);
                    }
                    num2++;
                }
                for (int i = expandedObjects.Count - 1; i >= 0; i--)
                {
                    BFoil foil2 = expandedObjects[i] as BFoil;
                    if (foil2 != null)
                    {
                        foil2.Modified = true;
                        foil2.FinalizeTransform(objects, BaseObjectEventDescription.ObjectMoved, translations, foil2.Tag as FoilUpdateResult);
                    }
                }
                ChangeObjectsEventArgs args2 = new ChangeObjectsEventArgs(this, objects);
                this.FireObjectsChangedEvent(args2);
                if (createUndoEntry)
                {
                    this.DocUndoManager.CloseEntry();
                }
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Resizes one object through ResizeObjects with a one-element data list.
        /// </summary>
        public void ResizeObject(BaseObject theObject, BaseObjectEventDataResized resizeData, bool createUndoEntry)
        {
            BaseObjectCollList objects = new BaseObjectCollList(1);
            int num = objects.Add(theObject);
             List<BaseObjectEventDataResized> resizeDataList = new List<BaseObjectEventDataResized>();
             resizeDataList.Add(resizeData);
            this.ResizeObjects(objects, resizeDataList, createUndoEntry);
        }

        /// <summary>
        /// Same batch pattern as MoveObjects with InitializeResize and FinalizeResize:
        /// resizeDataList pairs with objects by index, falling back to its first entry past the
        /// end, and null data skips the object. One Resized undo entry holds the data list when
        /// createUndoEntry is set.
        /// </summary>
        public void ResizeObjects(BaseObjectCollList objects, List<BaseObjectEventDataResized> resizeDataList, bool createUndoEntry)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                BaseObjectCollList expandedObjects = new BaseObjectCollList();
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = objects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject baseObject = (BaseObject) enumerator.Current;
                    if (!expandedObjects.Contains(baseObject.Foil))
                    {
                        expandedObjects.Add(baseObject.Foil);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                if (createUndoEntry)
                {
                    this.DocUndoManager.OpenEntry(UndoManager.UndoType.Resized, ResourceHelper.GetString("Brivelin.CyCore.Document.MoveObjectsUndo"), resizeDataList);
                }
                enumerator = expandedObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BFoil foil = ((BaseObject) enumerator.Current) as BFoil;
                    if (foil != null)
                    {
                        foil.Tag = foil.InitializeResize(objects, createUndoEntry ? UndoMode.CreateItem : UndoMode.None);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                for (int i = 0; i < objects.Count; i++)
                {
                    BaseObject obj3 = objects[i] as BaseObject;
                    BaseObjectEventDataResized resizeData = (i >= 0) && (i < resizeDataList.Count) ? resizeDataList[i] : resizeDataList[0];
                    if (((obj3 != null) && (resizeData != null)))
                    {
                        obj3.Resize(resizeData, false);
                    }
                }
                for (int j = expandedObjects.Count - 1; j >= 0; j--)
                {
                    BFoil foil2 = expandedObjects[j] as BFoil;
                    if (foil2 != null)
                    {
                        foil2.Modified = true;
                        foil2.FinalizeResize(objects, BaseObjectEventDescription.ObjectResized, resizeDataList, foil2.Tag as FoilUpdateResult);
                    }
                }
                ChangeObjectsEventArgs args2 = new ChangeObjectsEventArgs(this, objects);
                this.FireObjectsChangedEvent(args2);
                if (createUndoEntry)
                {
                    this.DocUndoManager.CloseEntry();
                }
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Rotates one object through RotateObjects.
        /// </summary>
        public void RotateObject(BaseObject theObject, Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            BaseObjectCollList objects = new BaseObjectCollList(1);
            int num = objects.Add(theObject);
            this.RotateObjects(objects, center, axis, angle, createUndoEntry);
        }

        /// <summary>
        /// Rotates each object about one centre, axis and angle in a batch, using the same foil
        /// initialize/finalize pattern and a Rotated undo entry with undoText. With
        /// rotateInViewPlane, IGrapics2DElement objects use RotateInViewPlane with centre and angle
        /// only; all other objects use Rotate with the axis.
        /// </summary>
        public void RotateObjects(BaseObjectCollList objects, Vector3 center, Vector3 axis, double angle, bool createUndoEntry, bool rotateInViewPlane, string undoText)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                BaseObjectCollList expandedObjects = new BaseObjectCollList();
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = objects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject baseObject = (BaseObject) enumerator.Current;
                    if (!expandedObjects.Contains(baseObject.Foil))
                    {
                        int num = expandedObjects.Add(baseObject.Foil);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                // One BaseObjectEventDataRotated serves both the undo entry and each foil's
                // FinalizeTransform.
                BaseObjectEventDataRotated args = new BaseObjectEventDataRotated(center, axis, angle);
                if (createUndoEntry)
                {
                    bool flag = this.DocUndoManager.OpenEntry(UndoManager.UndoType.Rotated, undoText, args);
                }
                enumerator = expandedObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BFoil foil = ((BaseObject) enumerator.Current) as BFoil;
                    if (foil != null)
                    {
                        foil.Tag = foil.InitializeTransform(objects, createUndoEntry ? UndoMode.CreateItem : UndoMode.None);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                enumerator = objects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject obj3 = (BaseObject) enumerator.Current;
                    if (rotateInViewPlane && (obj3 is Brivelin.CyCore.Graphics2D.IGrapics2DElement))
                    {
                        (obj3 as Brivelin.CyCore.Graphics2D.IGrapics2DElement).RotateInViewPlane(center, angle);
                    }
                    else
                    {
                        obj3.Rotate(center, axis, angle, false);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                for (int i = expandedObjects.Count - 1; i >= 0; i--)
                {
                    BFoil foil2 = expandedObjects[i] as BFoil;
                    if (foil2 != null)
                    {
                        foil2.Modified = true;
                        foil2.FinalizeTransform(objects, BaseObjectEventDescription.ObjectRotated, args, foil2.Tag as FoilUpdateResult);
                    }
                }
                ChangeObjectsEventArgs e = new ChangeObjectsEventArgs(this, objects);
                this.FireObjectsChangedEvent(e);
                if (createUndoEntry)
                {
                    this.DocUndoManager.CloseEntry();
                }
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Standard rotation: no view-plane routing and the default resource text.
        /// </summary>
        public void RotateObjects(BaseObjectCollList objects, Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            this.RotateObjects(objects, center, axis, angle, createUndoEntry, false, ResourceHelper.GetString("Brivelin.CyCore.Document.MoveObjectsUndo"));
        }

        /// <summary>
        /// Mirrors one object about a centre and axis.
        /// </summary>
        public void MirrorObject(BaseObject theObject, Vector3 center, Vector3 axis, bool createUndoEntry)
        {
            BaseObjectCollList objects = new BaseObjectCollList(1);
            int num = objects.Add(theObject);
            this.MirrorObjects(objects, center, axis, createUndoEntry);
        }

        /// <summary>
        /// Mirrors each object about the centre and axis in the batch pattern; one
        /// BaseObjectEventDataMirrored feeds both the Mirrored undo entry and FinalizeTransform,
        /// and ChangedObjects fires at the end.
        /// </summary>
        public void MirrorObjects(BaseObjectCollList objects, Vector3 center, Vector3 axis, bool createUndoEntry)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                BaseObjectCollList expandedObjects = new BaseObjectCollList();
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = objects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject baseObject = (BaseObject) enumerator.Current;
                    if (!expandedObjects.Contains(baseObject.Foil))
                    {
                        expandedObjects.Add(baseObject.Foil);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                BaseObjectEventDataMirrored args = new BaseObjectEventDataMirrored(center, axis);
                if (createUndoEntry)
                {
                    bool flag = this.DocUndoManager.OpenEntry(UndoManager.UndoType.Mirrored, ResourceHelper.GetString("Brivelin.CyCore.Document.MoveObjectsUndo"), args);
                }
                enumerator = expandedObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BFoil foil = ((BaseObject) enumerator.Current) as BFoil;
                    if (foil != null)
                    {
                        foil.Tag = foil.InitializeTransform(objects, createUndoEntry ? UndoMode.CreateItem : UndoMode.None);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                enumerator = objects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    ((BaseObject) enumerator.Current).Mirror(center, axis, false);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                for (int i = expandedObjects.Count - 1; i >= 0; i--)
                {
                    BFoil foil2 = expandedObjects[i] as BFoil;
                    if (foil2 != null)
                    {
                        foil2.Modified = true;
                        foil2.FinalizeTransform(objects, BaseObjectEventDescription.ObjectMirrored, args, foil2.Tag as FoilUpdateResult);
                    }
                }
                ChangeObjectsEventArgs e = new ChangeObjectsEventArgs(this, objects);
                this.FireObjectsChangedEvent(e);
                if (createUndoEntry)
                {
                    this.DocUndoManager.CloseEntry();
                }
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Applies a mirror matrix through Transform with a Transformed undo entry. Unlike the
        /// centre-and-axis form, the foils are finalized in list order, not reversed, and no
        /// ChangedObjects event fires.
        /// </summary>
        public void MirrorObjects(BaseObjectCollList objects, Matrix4 mirrowMatrix, bool createUndoEntry)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                BaseObjectCollList expandedObjects = new BaseObjectCollList();
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = objects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject baseObject = (BaseObject) enumerator.Current;
                    if (!expandedObjects.Contains(baseObject.Foil))
                    {
                        expandedObjects.Add(baseObject.Foil);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                if (createUndoEntry)
                {
                    this.DocUndoManager.OpenEntry(UndoManager.UndoType.Transformed, ResourceHelper.GetString("Brivelin.CyCore.Document.MoveObjectsUndo"), mirrowMatrix);
                }
                enumerator = expandedObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BFoil foil = ((BaseObject) enumerator.Current) as BFoil;
                    if (foil != null)
                    {
                        foil.Tag = foil.InitializeTransform(objects, createUndoEntry ? UndoMode.CreateItem : UndoMode.None);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                enumerator = objects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    ((BaseObject) enumerator.Current).Transform(mirrowMatrix, false);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                enumerator = expandedObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BFoil foil2 = ((BaseObject) enumerator.Current) as BFoil;
                    if (foil2 != null)
                    {
                        foil2.Modified = true;
                        foil2.FinalizeTransform(objects, BaseObjectEventDescription.ObjectMirrored, mirrowMatrix, foil2.Tag as FoilUpdateResult);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                if (createUndoEntry)
                {
                    this.DocUndoManager.CloseEntry();
                }
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Mirrors one object about a plane.
        /// </summary>
        public void MirrorObject(BaseObject theObject, Plane plane, bool createUndoEntry)
        {
            BaseObjectCollList objects = new BaseObjectCollList(1);
            int num = objects.Add(theObject);
            this.MirrorObjects(objects, plane, createUndoEntry);
        }

        /// <summary>
        /// Mirrors each object about the plane; foils finalize in reverse order, and no
        /// ChangedObjects event fires.
        /// </summary>
        public void MirrorObjects(BaseObjectCollList objects, Plane plane, bool createUndoEntry)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                BaseObjectCollList expandedObjects = new BaseObjectCollList();
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = objects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject baseObject = (BaseObject) enumerator.Current;
                    if (!expandedObjects.Contains(baseObject.Foil))
                    {
                        int num = expandedObjects.Add(baseObject.Foil);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                BaseObjectEventDataMirrored args = new BaseObjectEventDataMirrored(plane);
                if (createUndoEntry)
                {
                    bool flag = this.DocUndoManager.OpenEntry(UndoManager.UndoType.Mirrored, ResourceHelper.GetString("Brivelin.CyCore.Document.MoveObjectsUndo"), args);
                }
                enumerator = expandedObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BFoil foil = ((BaseObject) enumerator.Current) as BFoil;
                    if (foil != null)
                    {
                        foil.Tag = foil.InitializeTransform(objects, createUndoEntry ? UndoMode.CreateItem : UndoMode.None);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                enumerator = objects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    ((BaseObject) enumerator.Current).Mirror(plane, false);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                for (int i = expandedObjects.Count - 1; i >= 0; i--)
                {
                    BFoil foil2 = expandedObjects[i] as BFoil;
                    if (foil2 != null)
                    {
                        foil2.Modified = true;
                        foil2.FinalizeTransform(objects, BaseObjectEventDescription.ObjectMirrored, args, foil2.Tag as FoilUpdateResult);
                    }
                }
                if (createUndoEntry)
                {
                    this.DocUndoManager.CloseEntry();
                }
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Transforms one object through TransformObjects.
        /// </summary>
        public void TransformObject(BaseObject theObject, Matrix4 matrix, bool createUndoEntry)
        {
            BaseObjectCollList objects = new BaseObjectCollList(1);
            int num = objects.Add(theObject);
            this.TransformObjects(objects, matrix, createUndoEntry);
        }

        /// <summary>
        /// Applies the matrix to each object with a Transformed undo entry holding it; foils
        /// finalize in list order with ObjectTransformed, and no ChangedObjects event fires.
        /// </summary>
        public void TransformObjects(BaseObjectCollList objects, Matrix4 matrix, bool createUndoEntry)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                BaseObjectCollList expandedObjects = new BaseObjectCollList();
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = objects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject baseObject = (BaseObject) enumerator.Current;
                    if (!expandedObjects.Contains(baseObject.Foil))
                    {
                        int num = expandedObjects.Add(baseObject.Foil);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                if (createUndoEntry)
                {
                    this.DocUndoManager.OpenEntry(UndoManager.UndoType.Transformed, ResourceHelper.GetString("Brivelin.CyCore.Document.MoveObjectsUndo"), matrix);
                }
                enumerator = expandedObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BFoil foil = ((BaseObject) enumerator.Current) as BFoil;
                    if (foil != null)
                    {
                        foil.Tag = foil.InitializeTransform(objects, createUndoEntry ? UndoMode.CreateItem : UndoMode.None);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                enumerator = objects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    ((BaseObject) enumerator.Current).Transform(matrix, false);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                enumerator = expandedObjects.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BFoil foil2 = ((BaseObject) enumerator.Current) as BFoil;
                    if (foil2 != null)
                    {
                        foil2.Modified = true;
                        foil2.FinalizeTransform(objects, BaseObjectEventDescription.ObjectTransformed, matrix, foil2.Tag as FoilUpdateResult);
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                if (createUndoEntry)
                {
                    this.DocUndoManager.CloseEntry();
                }
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Drops a material onto an object: the event data captures old and new material and
        /// texture transforms first, the representation is removed, oldMaterial takes newMaterial's
        /// values in place and oldTexTrans takes newTexTrans's values when both exist, then the
        /// object is told through ObjectMaterialDropped and its representation rebuilt. With
        /// createUndoEntry a MaterialDropped entry named after the object's type holds that data
        /// and the object.
        /// </summary>
        public void ReplaceMaterialOnBaseObject(BaseObject theObject, Brivelin.MeltaBex.Public.IMaterial oldMaterial, Brivelin.MeltaBex.Public.IMaterial newMaterial, Vector3 hitPosition, Transform3D oldTexTrans, Transform3D newTexTrans, bool createUndoEntry)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                BaseObjectEventDroppedMaterial args = new BaseObjectEventDroppedMaterial(hitPosition, oldMaterial, newMaterial, null, null, oldTexTrans, newTexTrans, true);
                if (createUndoEntry)
                {
                    string name = theObject.GetTypeName(TypeNameCase.UpperCase);
                    bool flag = this.DocUndoManager.OpenEntry(UndoManager.UndoType.MaterialDropped, name, args);
                    bool flag2 = this.DocUndoManager.AddElement(theObject);
                }
                this.ViewManRemove(theObject, false);
                oldMaterial.CopyFrom(newMaterial, false);
                if ((oldTexTrans != null) && (newTexTrans != null))
                {
                    oldTexTrans.CopyValuesFrom(newTexTrans);
                }
                BaseObjectEventDroppedMaterial material2 = new BaseObjectEventDroppedMaterial(args.dropPoint, oldMaterial, newMaterial, null, null, args.oldTextureTransform, args.newTextureTransform, true);
                BaseObjectEventArgs args2 = new BaseObjectEventArgs(theObject, BaseObjectEventDescription.ObjectMaterialDropped, material2);
                theObject.RaiseBaseObjectModified(args2);
                theObject.UpdateModified(args2);
                this.ViewManInsert(theObject, false);
                if (createUndoEntry)
                {
                    this.DocUndoManager.CloseEntry();
                }
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Undo or redo of a material drop: the material is found by materialData.materialGuid, or
        /// a new base material is created when none exists. Undo copies the saved old values into
        /// it and the old texture transform into the new one; redo copies the new values and the
        /// new transform into the old one. With an object, its representation is removed before and
        /// rebuilt after, and it is notified with ObjectUndoMaterialDropped. A null object only
        /// changes the material.
        /// </summary>
        public void UndoReplaceMaterialOnBaseObject(BaseObject obj, BaseObjectEventDroppedMaterial materialData, bool isUndo)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                Brivelin.MeltaBex.Public.IMaterial material;
                if (obj != null)
                {
                    BFoil foil = obj.Foil;
                    if (foil != null)
                    {
                        foil.Modified = true;
                    }
                    this.ViewManRemove(obj, false);
                }
                material = Brivelin.MeltaBex.Public.SceneManager.FindMaterial(materialData.materialGuid);
                if (isUndo)
                {
                    if (material == null)
                    {
                        material = Brivelin.MeltaBex.Public.SceneManager.CreateBaseMaterial();
                    }
                    materialData.oldMatData.CopyValuesTo(material);
                    if ((materialData.oldTextureTransform != null) && (materialData.newTextureTransform != null))
                    {
                        materialData.newTextureTransform.CopyValuesFrom(materialData.oldTextureTransform);
                    }
                }
                else
                {
                    if (material == null)
                    {
                        material = Brivelin.MeltaBex.Public.SceneManager.CreateBaseMaterial();
                    }
                    materialData.newMatData.CopyValuesTo(material);
                    if ((materialData.oldTextureTransform != null) && (materialData.newTextureTransform != null))
                    {
                        materialData.oldTextureTransform.CopyValuesFrom(materialData.newTextureTransform);
                    }
                }
                if (obj != null)
                {
                    BaseObjectEventDroppedMaterial material2;
                    if (isUndo)
                    {
                        material2 = new BaseObjectEventDroppedMaterial(materialData.dropPoint, material, material, null, null, materialData.oldTextureTransform, materialData.newTextureTransform, true);
                    }
                    else
                    {
                        material2 = new BaseObjectEventDroppedMaterial(materialData.dropPoint, material, material, null, null, materialData.newTextureTransform, materialData.oldTextureTransform, true);
                    }
                    BaseObjectEventArgs args2 = new BaseObjectEventArgs(obj, BaseObjectEventDescription.ObjectUndoMaterialDropped, material2);
                    obj.RaiseBaseObjectModified(args2);
                    obj.UpdateModified(args2);
                    this.ViewManInsert(obj, false);
                }
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Drops a texture onto a material: the event data is built before the change, so it holds
        /// the material's old BaseTexture next to newTexture. The representation is removed,
        /// BaseTexture replaced, the normal map cleared on request and the texture transform copied
        /// when both exist, then the object is notified and redrawn. With createUndoEntry a
        /// TextureDropped entry holds the data and the object.
        /// </summary>
        public void ReplaceTextureOnBaseObject(BaseObject theObject, Brivelin.MeltaBex.Public.IMaterial theMaterial, Brivelin.MeltaBex.Public.ITexture newTexture, Vector3 hitPosition, bool clearNormalMap, Transform3D oldTexTrans, Transform3D newTexTrans, bool createUndoEntry)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                BaseObjectEventDroppedMaterial args = new BaseObjectEventDroppedMaterial(hitPosition, theMaterial, null, theMaterial.BaseTexture, newTexture, oldTexTrans, newTexTrans, false);
                if (createUndoEntry)
                {
                    string name = theObject.GetTypeName(TypeNameCase.UpperCase);
                    bool flag = this.DocUndoManager.OpenEntry(UndoManager.UndoType.TextureDropped, name, args);
                    bool flag2 = this.DocUndoManager.AddElement(theObject);
                }
                this.ViewManRemove(theObject, false);
                theMaterial.BaseTexture = newTexture;
                if (clearNormalMap)
                {
                    theMaterial.NormalMap = null;
                }
                if ((oldTexTrans != null) && (newTexTrans != null))
                {
                    oldTexTrans.CopyValuesFrom(newTexTrans);
                }
                BaseObjectEventDroppedMaterial material2 = new BaseObjectEventDroppedMaterial(args.dropPoint, theMaterial, null, null, null, args.oldTextureTransform, args.newTextureTransform, false);
                BaseObjectEventArgs args2 = new BaseObjectEventArgs(theObject, BaseObjectEventDescription.ObjectMaterialDropped, material2);
                theObject.RaiseBaseObjectModified(args2);
                theObject.UpdateModified(args2);
                this.ViewManInsert(theObject, false);
                if (createUndoEntry)
                {
                    this.DocUndoManager.CloseEntry();
                }
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Undo or redo of a texture drop: the saved old or new texture is set back on the material
        /// found by GUID, with texture transforms copied as in UndoReplaceMaterialOnBaseObject.
        /// When the material cannot be found nothing changes and the object is not notified, but
        /// its representation is still removed and rebuilt.
        /// </summary>
        public void UndoReplaceTextureOnBaseObject(BaseObject obj, BaseObjectEventDroppedMaterial materialData, bool isUndo)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                Brivelin.MeltaBex.Public.IMaterial material;
                if (obj != null)
                {
                    BFoil foil = obj.Foil;
                    if (foil != null)
                    {
                        foil.Modified = true;
                    }
                    this.ViewManRemove(obj, false);
                }
                material = Brivelin.MeltaBex.Public.SceneManager.FindMaterial(materialData.materialGuid);
                if (material != null)
                {
                    if (isUndo)
                    {
                        material.BaseTexture = materialData.oldTexture;
                        if ((materialData.oldTextureTransform != null) && (materialData.newTextureTransform != null))
                        {
                            materialData.newTextureTransform.CopyValuesFrom(materialData.oldTextureTransform);
                        }
                    }
                    else
                    {
                        material.BaseTexture = materialData.newTexture;
                        if ((materialData.oldTextureTransform != null) && (materialData.newTextureTransform != null))
                        {
                            materialData.oldTextureTransform.CopyValuesFrom(materialData.newTextureTransform);
                        }
                    }
                    if (obj != null)
                    {
                        BaseObjectEventDroppedMaterial material2;
                        if (isUndo)
                        {
                            material2 = new BaseObjectEventDroppedMaterial(materialData.dropPoint, material, null, null, null, materialData.oldTextureTransform, materialData.newTextureTransform, false);
                        }
                        else
                        {
                            material2 = new BaseObjectEventDroppedMaterial(materialData.dropPoint, material, null, null, null, materialData.newTextureTransform, materialData.oldTextureTransform, false);
                        }
                        BaseObjectEventArgs args2 = new BaseObjectEventArgs(obj, BaseObjectEventDescription.ObjectUndoMaterialDropped, material2);
                        obj.RaiseBaseObjectModified(args2);
                        obj.UpdateModified(args2);
                    }
                }
                if (obj != null)
                {
                    this.ViewManInsert(obj, false);
                }
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Opens a batch of object changes and must be paired with FinalizeUpdate, passing the list
        /// returned here. That list holds the distinct foils of the objects, and its Tag holds the
        /// DisableAllViewMans result so FinalizeUpdate knows whether to re-enable. Each foil's
        /// InitializeUpdate result is kept in the foil's Tag.
        /// </summary>
        public virtual BaseObjectCollList InitializeUpdate(BaseObjectCollList objects, string undoText, bool addUndoTypeText)
        {
            BaseObjectCollList expandedObjects = new BaseObjectCollList();
            Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = objects.GetEnumerator();
            while (enumerator.MoveNext())
            {
                BaseObject baseObject = (BaseObject) enumerator.Current;
                if (!expandedObjects.Contains(baseObject.Foil))
                {
                    int num = expandedObjects.Add(baseObject.Foil);
                }
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
            expandedObjects.Tag = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            // An undo entry is opened only when none is already open, so updates made inside an
            // enclosing undo entry join it instead of starting a new one. FinalizeUpdate closes
            // only the entry opened here.
            if (this.docUndoManager.CurrentEntry == null)
            {
                this.docUndoManager.OpenEntry(UndoManager.UndoType.Changed, undoText, null, addUndoTypeText);
                this.updateEntryOwner = this.docUndoManager.CurrentEntry;
            }
            enumerator = expandedObjects.GetEnumerator();
            while (enumerator.MoveNext())
            {
                BFoil foil = ((BaseObject) enumerator.Current) as BFoil;
                if (foil != null)
                {
                    foil.Tag = foil.InitializeUpdate(objects, undoText, addUndoTypeText);
                }
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
            return expandedObjects;
        }

        /// <summary>
        /// Closes a batch from InitializeUpdate: foils get FinalizeUpdate in reverse order, foils
        /// whose Tag is not a FoilUpdateResult are skipped, the undo entry is closed only if
        /// InitializeUpdate opened it and it is still current, and managers are re-enabled only if
        /// that call disabled them.
        /// </summary>
        public virtual void FinalizeUpdate(BaseObjectCollList objects, BaseObjectCollList initializeResult)
        {
            for (int i = initializeResult.Count - 1; i >= 0; i--)
            {
                BFoil foil = initializeResult[i] as BFoil;
                if (foil != null)
                {
                    FoilUpdateResult tag = foil.Tag as FoilUpdateResult;
                    if (tag != null)
                    {
                        foil.FinalizeUpdate(objects, tag);
                    }
                }
            }
            if (this.docUndoManager.CurrentEntry != null && this.docUndoManager.CurrentEntry == this.updateEntryOwner)
            {
                this.updateEntryOwner = null;
                this.docUndoManager.CloseEntry();
            }
            if (initializeResult.Tag is bool)
            {
                if ((bool) initializeResult.Tag)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Prepares an undo replace on foils the caller names: the list's Tag gets the
        /// DisableAllViewMans result and each foil's Tag its InitializeUndoReplaceObjects result.
        /// The same list is returned for FinalizeUndoReplaceObjects.
        /// </summary>
        public virtual BaseObjectCollList InitializeUndoReplaceObjects(BaseObjectCollList involvedFoils)
        {
            involvedFoils.Tag = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            foreach (IBaseObject current in involvedFoils)
            {
                BFoil foil = current as BFoil;
                if (foil != null)
                {
                    foil.Tag = foil.InitializeUndoReplaceObjects();
                }
            }
            return involvedFoils;
        }

        /// <summary>
        /// Finalizes those foils in reverse order, skipping ones without a FoilUpdateResult tag,
        /// then re-enables managers only if the matching initialize call disabled them.
        /// </summary>
        public virtual void FinalizeUndoReplaceObjects(BaseObjectCollList involvedFoils)
        {
            for (int i = involvedFoils.Count - 1; i >= 0; i--)
            {
                BFoil foil = involvedFoils[i] as BFoil;
                if (foil != null)
                {
                    FoilUpdateResult tag = foil.Tag as FoilUpdateResult;
                    if (tag != null)
                    {
                        foil.FinalizeUndoReplaceObjects(tag);
                    }
                }
            }
            if ((involvedFoils.Tag is bool) && ((bool) involvedFoils.Tag))
            {
                this.EnableAllViewMans(true);
            }
        }

        /// <summary>
        /// Clones one object, offset by translation.
        /// </summary>
        public void CloneObject(BaseObject theObject, Vector3 translation, bool createUndoEntry)
        {
            BaseObjectCollList objects = new BaseObjectCollList(1);
            objects.Add(theObject);
            this.CloneObjects(objects, translation, createUndoEntry);
        }

        /// <summary>
        /// Clones objects into the same foils as their originals, moved by translation. Each clone
        /// finds its original through Tag, set by the private CloneObjects. View-specific clones
        /// need the original on a BView foil and go into that view through InsertExclusively;
        /// others go through Insert. Each clone gets OnPastedObject before insertion. Clones
        /// refused by PrepareForPasting are not inserted and leave transformedCopyBuffer before
        /// CopiedObjects fires.
        /// </summary>
        public void CloneObjects(BaseObjectCollList objects, Vector3 translation, bool createUndoEntry)
        {
            bool enabledState = this.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                bool flag2;
                // An Inserted undo entry is opened only when undo is wanted and none is open, so a
                // clone inside an enclosing entry joins it; only an entry opened here is closed
                // below. Its text is the type name for one object, a resource text otherwise.
                if (createUndoEntry)
                {
                    flag2 = this.DocUndoManager.CurrentEntry == null;
                }
                else
                {
                    flag2 = false;
                }
                bool flag = flag2;
                if (flag)
                {
                    if (objects.Count == 1)
                    {
                        bool opened = this.DocUndoManager.OpenEntry(UndoManager.UndoType.Inserted, ((BaseObject) objects[0]).GetTypeName(TypeNameCase.UpperCase));
                    }
                    else
                    {
                        bool flag4 = this.DocUndoManager.OpenEntry(UndoManager.UndoType.Inserted, ResourceHelper.GetString("Brivelin.CyCore.Document.UI.25"));
                    }
                }
                BaseObjectCollList copyBuffer = new BaseObjectCollList(objects);
                BaseObjectCollList transformedCopyBuffer = this.CloneObjects(copyBuffer);
                BaseObjectCollList delObjList = new BaseObjectCollList();
                BaseObjectCollList move = BaseObjectCollList.ReadOnly(copyBuffer);
                BaseObjectCollList pasteBuffer = BaseObjectCollList.ReadOnly(transformedCopyBuffer);
                CopyObjectsEventArgs eventArgs = new CopyObjectsEventArgs(transformedCopyBuffer);
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = transformedCopyBuffer.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject current = (BaseObject) enumerator.Current;
                    BaseObject pasteItem = current.Tag as BaseObject;
                    if (pasteItem != null)
                    {
                        if (current.IsViewSpecific)
                        {
                            BView foil = pasteItem.Foil as BView;
                            if (current.PrepareForPasting(this, pasteItem.Foil, move, pasteBuffer) && (foil != null))
                            {
                                current.Move(translation, false);
                                current.OnPastedObject(eventArgs);
                                this.InsertExclusively(current, foil.View.ViewMap, createUndoEntry ? UndoMode.CreateItem : UndoMode.None);
                            }
                            else
                            {
                                int vr5 = delObjList.Add(current);
                            }
                            continue;
                        }
                        if (current.PrepareForPasting(this, pasteItem.Foil, move, pasteBuffer))
                        {
                            current.Move(translation, false);
                            current.OnPastedObject(eventArgs);
                            this.Insert(current, pasteItem.Foil, createUndoEntry ? UndoMode.CreateItem : UndoMode.None);
                        }
                        else
                        {
                            int vr6 = delObjList.Add(current);
                        }
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                enumerator = delObjList.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BaseObject item = (BaseObject) enumerator.Current;
                    transformedCopyBuffer.Remove(item);
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
                this.FireObjectsCopiedEvent(eventArgs);
                if (flag)
                {
                    this.DocUndoManager.CloseEntry();
                }
            }
            finally
            {
                if (enabledState)
                {
                    this.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Top-level foils with IsSelectable set, in docGroup order; nested entries are not looked
        /// at.
        /// </summary>
        public BaseObjectCollList GetSelectableFoils()
        {
            BaseObjectCollList foils = new BaseObjectCollList();
            Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.docGroup.BaseObjectList.GetEnumerator();
            while (enumerator.MoveNext())
            {
                BFoil foil = enumerator.Current as BFoil;
                if (foil != null)
                {
                    if (!foil.IsSelectable)
                    {
                        continue;
                    }
                    int num = foils.Add(foil);
                }
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
            return foils;
        }

        /// <summary>
        /// Top-level foils for a foil list. View foils are kept whenever includeViewFoils is true,
        /// whatever their IsSelectable flag; other foils need IsSelectable. With false, no BView is
        /// listed.
        /// </summary>
        public FoilSelectionList GetFoilSelectionList(bool includeViewFoils)
        {
            FoilSelectionList list = new FoilSelectionList();
            Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.docGroup.BaseObjectList.GetEnumerator();
            while (enumerator.MoveNext())
            {
                BFoil foil = enumerator.Current as BFoil;
                if (foil != null)
                {
                    if (!includeViewFoils && (foil is BView))
                    {
                        continue;
                    }
                    if (!foil.IsSelectable && !(foil is BView))
                    {
                        continue;
                    }
                    int num = list.Add(foil);
                }
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
            return list;
        }

        /// <summary>
        /// Returns the first ViewManTopView in viewManContainer; if there is none, creates one for
        /// this document and fills it with all objects. This method does not add the new manager to
        /// viewManContainer.
        /// </summary>
        public ViewMan2D GetViewManTopView()
        {
            ViewMan2D dd = null;
            Brivelin.CyCore.Collections.IViewManEnumerator enumerator = this.viewManContainer.GetEnumerator();
            while (enumerator.MoveNext())
            {
                ViewMan current = enumerator.Current;
                if (current is ViewManTopView)
                {
                    dd = current as ViewManTopView;
                    break;
                }
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
            if (dd == null)
            {
                dd = new ViewManTopView(this, (Matrix4) null);
                dd.InsertAllObjects();
            }
            return dd;
        }

        /// <summary>
        /// Each Fire method raises its static event only when it has subscribers and the arguments
        /// are not null, passing this document as sender.
        /// </summary>
        public void FireObjectsCopyingEvent(CopyObjectsEventArgs eventArgs)
        {
            if (((CopyingObjects != null) && (eventArgs != null)))
            {
                CopyingObjects(this, eventArgs);
            }
        }

        public void FireObjectsCopiedEvent(CopyObjectsEventArgs eventArgs)
        {
            if ((CopiedObjects != null) && (eventArgs != null))
            {
                CopiedObjects(this, eventArgs);
            }
        }

        public void FireObjectsInsertingEvent(InsertObjectsEventArgs eventArgs)
        {
            if (((InsertingObjects != null) && (eventArgs != null)))
            {
                InsertingObjects(this, eventArgs);
            }
        }

        public void FireObjectsInsertedEvent(InsertObjectsEventArgs eventArgs)
        {
            if (((InsertedObjects != null) && (eventArgs != null)))
            {
                InsertedObjects(this, eventArgs);
            }
        }

        public void FireObjectsRemovingEvent(RemoveObjectsEventArgs eventArgs)
        {
            if ((RemovingObjects != null) && (eventArgs != null))
            {
                RemovingObjects(this, eventArgs);
            }
        }

        public void FireObjectsRemovedEvent(RemoveObjectsEventArgs eventArgs)
        {
            if (((RemovedObjects != null) && (eventArgs != null)))
            {
                RemovedObjects(this, eventArgs);
            }
        }

        public void FireObjectsChangingEvent(ChangeObjectsEventArgs eventArgs)
        {
            if (((ChangingObjects != null) && (eventArgs != null)))
            {
                ChangingObjects(this, eventArgs);
            }
        }

        public void FireObjectsChangedEvent(ChangeObjectsEventArgs eventArgs)
        {
            if (((ChangedObjects != null) && (eventArgs != null)))
            {
                ChangedObjects(this, eventArgs);
            }
        }

        /// <summary>
        /// Returns false without subscribers or with null arguments; otherwise the handler's
        /// result, which for several handlers is the last one's.
        /// </summary>
        internal bool OnCallTransformTool(TransformEventArgs eventArgs)
        {
            if (((CallTransformTool != null) && (eventArgs != null)))
            {
                return CallTransformTool(this, eventArgs);
            }
            return false;
        }

        /// <summary>
        /// Raises CompleteContextMenu when it has subscribers and the arguments are not null.
        /// </summary>
        internal void OnShowContextMenu(CompleteContextMenuEventArgs eventArgs)
        {
            if ((CompleteContextMenu != null) && (eventArgs != null))
            {
                CompleteContextMenu(this, eventArgs);
            }
        }

        /// <summary>
        /// Setting true marks only the document. Setting false clears the document flag and the
        /// Modified flag of each foil at the top level of docGroup; only top-level entries are
        /// reached.
        /// </summary>
        internal void SetModifiedFlag(bool state)
        {
            this.docIsModified = state;
            if (!state)
            {
                Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = this.docGroup.BaseObjectList.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    BFoil foil = enumerator.Current as BFoil;
                    if (foil != null)
                    {
                        foil.Modified = state;
                    }
                }
                if (enumerator is System.IDisposable)
                {
                    (enumerator as System.IDisposable).Dispose();
                }
            }
        }

        /// <summary>
        /// Replaces the identity that GetObjectData writes and DocumentGuid returns.
        /// </summary>
        internal void SetNewGuid()
        {
            this.docID = Guid.NewGuid();
        }

        internal void SetMajorMinorVersion(int majorVersion, int minorVersion)
        {
            this.versionHigh = majorVersion;
            this.versionLow = minorVersion;
        }

        /// <summary>
        /// Keeps the file version the document was read from.
        /// </summary>
        internal void OnReconstructVersion(int majorVersion, int minorVersion)
        {
            SetMajorMinorVersion(majorVersion, minorVersion);
        }

        /// <summary>
        /// After loading: the document and its layers count as unchanged.
        /// </summary>
        internal void ResetChangedProperties(object properties)
        {
            SetModifiedFlag(false);
        }

        /// <summary>
        /// Before writing: an edit still open is closed into the undo history, so it is saved
        /// complete.
        /// </summary>
        internal void PrepareForSave()
        {
            if ((this.DocUndoManager != null) && (this.DocUndoManager.CurrentEntry != null))
            {
                this.DocUndoManager.CloseEntry();
            }
        }

        /// <summary>
        /// Broadcasts a change to each BaseObject on each top-level foil. Each foil's list is
        /// cloned before the walk, so handlers may add or remove objects on that foil. An exception
        /// ends the walk and is only logged. A removed object has already left its foil, so for
        /// ObjectDocRemoved and ObjectUndoRemoved the sender itself is told directly. Then
        /// DocumentBaseObjectModified fires. Null arguments or a null Sender skip all of this.
        /// </summary>
        internal void OnDocumentBaseObjectModified(BaseObjectEventArgs eventArgs)
        {
            if ((eventArgs != null) && (eventArgs.Sender != null))
            {
                try
                {
                    for (int i = 0;  i < this.docGroup.BaseObjectList.Count; i++)
					{
						BFoil foil = this.docGroup.BaseObjectList[i] as BFoil;
                        if (foil != null)
                        {
							foreach (IBaseObject selObj in foil.BaseObjectList.Clone() as BaseObjectCollList)
							{
								BaseObject baseObject = selObj as BaseObject;
								if (baseObject != null)
								{
									baseObject.OnDocumentBaseObjectModified(this, eventArgs);
								}
							}
                        }
                    }
                }
                catch (System.Exception exception)
                {
                    Brivelin.PrilaZo.Logging.Log(this, exception.StackTrace, LoggingType.Error);
                }
                if ((eventArgs.Description == BaseObjectEventDescription.ObjectDocRemoved) || (eventArgs.Description == BaseObjectEventDescription.ObjectUndoRemoved))
                {
                    eventArgs.Sender.OnDocumentBaseObjectModified(this, eventArgs);
                }
            }
            if (((this.DocumentBaseObjectModified != null) && (eventArgs != null)) && (eventArgs.Sender != null))
            {
                this.DocumentBaseObjectModified(this, eventArgs);
            }
        }

        /// <summary>
        /// Raises ReconstructedReferences with the arguments given.
        /// </summary>
        internal void OnReconstructedReferences(System.EventArgs e)
        {
            if (this.ReconstructedReferences != null)
            {
                this.ReconstructedReferences(this, e);
            }
        }

        /// <summary>
        /// Builds clones of the copyable originals. Each clone's Tag points to its original;
        /// originals that are not copyable are removed from originalObjects, the caller's list.
        /// Original i is then paired with clone i, and when the clone's PrepareForCopying refuses,
        /// both are dropped. CopyingObjects fires with the final clones, which are returned.
        /// Example: [a, b not copyable, c] gives clones [a', c'] and originals [a, c]; if c'
        /// refuses, [a'] and [a] remain.
        /// </summary>
        private BaseObjectCollList CloneObjects(BaseObjectCollList originalObjects)
        {
            BaseObjectCollList list = new BaseObjectCollList();
            BaseObjectCollList list2 = new BaseObjectCollList();
            Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = originalObjects.GetEnumerator();
            while (enumerator.MoveNext())
            {
                BaseObject current = (BaseObject) enumerator.Current;
                if (current.IsMutableBy(Brivelin.CyCore.Modifications.Copy))
                {
                    BaseObject obj3 = current.Clone() as BaseObject;
                    if (obj3 != null)
                    {
                        obj3.Tag = current;
                        list.Add(obj3);
                    }
                }
                else
                {
                    list2.Add(current);
                }
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
            enumerator = list2.GetEnumerator();
            while (enumerator.MoveNext())
            {
                IBaseObject item = enumerator.Current;
                originalObjects.Remove(item);
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
            list2.Clear();
            BaseObjectCollList list3 = new BaseObjectCollList();
            int count = originalObjects.Count;
            for (int i = 0; i < count; i++)
            {
                BaseObject baseObject = originalObjects[i] as BaseObject;
                BaseObject baseObject2 = list[i] as BaseObject;
                if (!baseObject2.PrepareForCopying(false, originalObjects, list))
                {
                    int vr4 = list2.Add(baseObject);
                    int vr5 = list3.Add(baseObject2);
                }
            }
            enumerator = list2.GetEnumerator();
            while (enumerator.MoveNext())
            {
                IBaseObject obj5 = enumerator.Current;
                originalObjects.Remove(obj5);
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
            enumerator = list3.GetEnumerator();
            while (enumerator.MoveNext())
            {
                IBaseObject obj6 = enumerator.Current;
                list.Remove(obj6);
            }
            if (enumerator is System.IDisposable)
            {
                (enumerator as System.IDisposable).Dispose();
            }
            // CopyingObjects fires only after cloning and pairing are complete, with the clones
            // that are kept.
            CopyObjectsEventArgs eventArgs = new CopyObjectsEventArgs(list);
            this.FireObjectsCopyingEvent(eventArgs);
            return list;
        }

        /// <summary>
        /// Adds an object to the given foil, or, with a null foil, adds a BFoil to docGroup; an
        /// object that is neither throws. A NotSupportedException from the add is logged and
        /// swallowed. The finally selects the new object when its foil, or docGroup, is selected,
        /// even after a logged failure; with other objects already selected that SelectObject call
        /// toggles.
        /// </summary>
        private void InsertBaseObject(BaseObject baseObject, BFoil foil)
        {
            if (baseObject != null)
            {
                if (foil != null)
                {
                    try
                    {
                        foil.AddBaseObject(baseObject);
                        return;
                    }
                    catch (System.NotSupportedException exception)
                    {
                        Brivelin.PrilaZo.Logging.Log(null, ResourceHelper.GetString("Brivelin.CygnutilException"), exception.Message, LoggingType.Error);
                        return;
                    }
                    finally
                    {
                        if (foil.IsSelected)
                        {
                            baseObject.Document.SelectObject(baseObject, false);
                        }
                    }
                }
                BFoil foil2 = baseObject as BFoil;
                if (foil2 == null)
                {
                    throw new BaseInvalidOperationException("BaseObject has no Foil and is not a BFoil - Unable to determine Foil of BaseObject");
                }
                try
                {
                    this.docGroup.AddBaseObject(foil2);
                }
                catch (System.NotSupportedException exception2)
                {
                    Brivelin.PrilaZo.Logging.Log(null, ResourceHelper.GetString("Brivelin.CygnutilException"), exception2.Message, LoggingType.Error);
                }
                finally
                {
                    if (this.docGroup.IsSelected)
                    {
                        foil2.Document.SelectObject(baseObject, false);
                    }
                }
            }
        }

        /// <summary>
        /// Takes an object off its foil. A top-level foil, which has no foil of its own, is removed
        /// from docGroup, and when selectable the view managers are first told through
        /// VisibilityFoilRemoved. An object with neither is only logged as a warning. A null object
        /// throws.
        /// </summary>
        private void RemoveBaseObject(BaseObject baseObject)
        {
            if (baseObject == null)
            {
                throw new BaseArgumentNullException("baseObject");
            }
            if (baseObject.Foil != null)
            {
                baseObject.Foil.RemoveBaseObject(baseObject);
            }
            else
            {
                BFoil foil = baseObject as BFoil;
                if (foil == null)
                {
                    Brivelin.PrilaZo.Logging.Log(this, "Both baseObject and its Foil are NULL.", LoggingType.Warning);
                }
                else
                {
                    if (foil.IsSelectable)
                    {
                        Brivelin.CyCore.Collections.IViewManEnumerator enumerator = this.viewManContainer.GetEnumerator();
                        while (enumerator.MoveNext())
                        {
                            enumerator.Current.VisibilityFoilRemoved(foil);
                        }
                        if (enumerator is System.IDisposable)
                        {
                            (enumerator as System.IDisposable).Dispose();
                        }
                    }
                    this.docGroup.RemoveBaseObject(foil);
                }
            }
        }

        /// <summary>
        /// Handler type for DocumentBaseObjectModified, raised with the document as sender.
        /// </summary>
        public delegate void DocumentBaseObjectEventHandler(Document sender, BaseObjectEventArgs eventArgs);

        public delegate void DocumentBaseObjectModifiedEventHandler(Document sender, BaseObjectCollList objects, BaseObjectEventArgs eventArgs);

        /// <summary>
        /// Handler type for InsertingObjects and InsertedObjects.
        /// </summary>
        public delegate void InsertObjectsEventHandler(Document sender, InsertObjectsEventArgs eventArgs);

        /// <summary>
        /// Handler type for RemovingObjects and RemovedObjects.
        /// </summary>
        public delegate void RemoveObjectsEventHandler(Document sender, RemoveObjectsEventArgs eventArgs);

        /// <summary>
        /// Undo behaviour of edit methods: None records nothing; CreateItem records into the open
        /// undo entry, and in list removes and grouping also opens and closes an entry.
        /// </summary>
        public enum UndoMode
        {
            None,
            CreateItem,
            // names of another version 010 uses
            WithoutUndo = None,
            // names of another version 024 uses
            On = CreateItem,
            OpenEntry = CreateItem,
            // names of another version 024 uses
            _NoMode = None,
            Off = None
        }
    }
}
