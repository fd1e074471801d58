/// CyDialogPageContainer.cs
///
/// A base class for the dialog-page-container / page-page-node system.

using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Resources;

using Brivelin.PrilaZo;


namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Carries one page request to its handlers. The constructor fixes the request type and page,
	/// and the index, parent node and tag start at -1, null and null. A handler may fill them in
	/// later through their setters.
	/// </summary>
	public class CyDialogRequestEventArgs : EventArgs
	{
		private DialogRequestType		requestType;
		private int						pageIndex;
		private CyDialogPage			dialogPage;
		private CyPageNode				parentNode;
		private object					tag;

		public CyDialogRequestEventArgs(DialogRequestType requestType, CyDialogPage dialogPage)
		{
			this.requestType = requestType;
			// -1 means no index has been set yet.
			pageIndex = -1;
			this.dialogPage = dialogPage;
			parentNode = null;
			tag = null;
		}

		public DialogRequestType RequestType
		{ get { return requestType; } }

		public int PageIndex
		{ get { return pageIndex; }
		  set { pageIndex = value; } }

		public CyDialogPage DialogPage
		{ get { return dialogPage; } }

		public CyPageNode ParentNode
		{ get { return parentNode; }
		  set { parentNode = value; } }

		public object Tag
		{ get { return tag; }
		  set { tag = value; } }

	}


	//  CyDialogPageContainer
	public class CyDialogPageContainer : UserControl, ISupportInitialize
	{
		//	-----------------------------------------------
		// Public and protected types.

		public delegate void PageActivatedEventHandler(CyDialogPageContainer sender, CyPageSelectionEventArgs psea);
		public delegate void PageActivatingEventHandler(CyDialogPageContainer sender, CyPageSelectionEventArgs psea);
		public delegate void PageCheckedChangedEventHandler(CyDialogPageContainer sender, CyPageSelectionEventArgs psea);
		public delegate void PageDeactivatedEventHandler(CyDialogPageContainer sender, CyPageSelectionEventArgs psea);
		public delegate void PageDeactivatingEventHandler(CyDialogPageContainer sender, CyPageSelectionEventArgs psea);

		//	-----------------------------------------------
		// Private and internal data.

		protected Hashtable pageNodeTable;
		/// <summary>
		/// Maps a page Type to a boxed sharedPageData. Reading an entry unboxes a copy, so any
		/// change to refCount must be stored back into the table.
		/// </summary>
		protected Hashtable sharedPagesTable;

		//	Events.
		PageActivatingEventHandler		pageActivatingHandlers;
		PageActivatedEventHandler		pageActivatedHandlers;
		PageDeactivatingEventHandler	pageDeactivatingHandlers;
		PageDeactivatedEventHandler		pageDeactivatedHandlers;
		PageCheckedChangedEventHandler	pageCheckedChangedHandlers;

		//	Internal storage.

		internal bool				preInitialized;
		internal bool				postInitialized;
		/// <summary>
		/// Holds no page of its own. Its PageNodes are the top-level nodes that PageNodes exposes,
		/// and the recursive walks start from it.
		/// </summary>
		internal CyPageNode			rootPage;

		/// <summary>
		/// Is true only between BeginInit and EndInit.
		/// </summary>
		private		bool						initializing;
		private		ArrayList					postInitList;
		private		CyPageDialog				parentPageDialog;

		//	-----------------------------------------------
		#region Constructors
		// Constructors.

		public CyDialogPageContainer()
		{
			pageNodeTable		= new Hashtable(10);	// CyPageNode
			sharedPagesTable	= new Hashtable(10);	// Type, CySharedDialogPage.
			rootPage			= new CyPageNode(this);
			postInitList		= new ArrayList();
		}

		#endregion

		//	-----------------------------------------------
		#region Public Properties
		// Public Properties.

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			Browsable(false)]
		public CyPageNodeCollection PageNodes
		{
			get {
				return rootPage.PageNodes;
			}
		}

		/// <summary>
		/// Hidden from designer serialization, so the designer writes out no child controls. Pages
		/// reach Controls at run time through ShowPageNode.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
			Browsable(false)]
		public new Control.ControlCollection Controls
		{
			get {
				return base.Controls;
			}
		}

		[Browsable(false)]
		public virtual CyPageNode SelectedPageNode
		{
			get {
				// The base container has no selection, so it returns null and ignores the setter.
				// Derived containers can override both.
				return null;
			}
			set {
			}
		}

		public CyPageDialog ParentPageDialog
		{
			get { return parentPageDialog; }
			set { parentPageDialog = value; }
		}


		//	------------------------
		// Properties for descendants.

		[Browsable(false)]
		public virtual ImageList ImageList
		{
			get {
				return null;
			}
			set {
			}
		}

		internal bool	Initializing
		{
			get { return initializing; }
		}


		#endregion

		//	-----------------------------------------------
		// Methods.

		//	------------------------
		// ISupportInitialize methods.

		public void BeginInit()
		{
			initializing = true;
		}

		/// <summary>
		/// Clears the flag before building the page system, so any code reached from the hooks sees
		/// Initializing as false.
		/// </summary>
		public void EndInit()
		{
			initializing = false;
			InitPageSystem();
		}


		//	------------------------
		// Internal Methods.

		private void InitPageSystem()
		{
			// Only the top-level nodes are passed here, each under rootPage. Deeper nodes are left
			// to the overridable InitPageSystem(parent, node).
			foreach(CyPageNode pageNode in rootPage.PageNodes) {
				InitPageSystem(rootPage, pageNode);
			}
		}
		/// <summary>
		/// Initialize a Page-Node tree.
		/// </summary>
		/// <param name="node"></param>
		internal virtual void InitPageSystem(CyPageNode parent, CyPageNode node)
		{
			// The base adds only the node itself. Overrides can do more for each node.
			AddNewPage(parent, node);
		}



		internal virtual void UpdatePageDetails(CyPageNode node)
		{
		}

		/// <summary>
		/// Page bookkeeping and layout steps of the derived containers (list, tree); the base has
		/// nothing to do.
		/// </summary>
		internal virtual void RegisterPage(CyPageNode parentNode, CyPageNode pageNode) { }
		internal virtual void UnregisterPage(CyPageNode pageNode) { }
		internal virtual void InternalAddChild(CyPageNode thisNode, CyPageNode pageNode) { }
		internal virtual void InternalRemoveChild(CyPageNode pageNode) { }
		internal virtual void ShowFirstPage() { }

		/// <summary>
		/// Shows a node that joins the page tree: a tree node or list item is made under its
		/// parent when the parent is the root or is shown itself; otherwise the node is shown
		/// later, together with its parent.
		/// </summary>
		internal void AddNewPage(CyPageNode parentNode, CyPageNode pageNode)
		{
			// The two checks are independent. With rootPage as parent, both InternalAddChild and
			// RegisterPage run. A parent with a CTreeNode but no CListNode gets only the tree
			// hook. A parent with neither gets no call, and in the base both hooks do nothing.
			if (parentNode == rootPage || parentNode.CTreeNode != null) {
				CreateTreeNodeImpl(parentNode, pageNode);
			}
			if (parentNode == rootPage || parentNode.CListNode != null) {
				CreateListNodeImpl(parentNode, pageNode);
			}
		}

		internal void RemovePage(CyPageNode pageNode)
		{
			ReleaseChildNode(pageNode);
		}

		internal void CreateTreeNodeImpl(CyPageNode parentNode, CyPageNode pageNode)
		{
			InternalAddChild(parentNode, pageNode);
		}

		internal void CreateListNodeImpl(CyPageNode parentNode, CyPageNode pageNode)
		{
			RegisterPage(parentNode, pageNode);
		}

		/// <summary>
		/// Takes the node's tree node or list item away; its children follow through the node.
		/// </summary>
		internal void ReleaseChildNode(CyPageNode pageNode)
		{
			// Each hook runs only for the representation the node has now, so a node that was
			// never shown in a list gets no UnregisterPage call.
			if (pageNode.CTreeNode != null) {
				InternalRemoveChild(pageNode);
			}
			if (pageNode.CListNode != null) {
				UnregisterPage(pageNode);
			}
		}
		internal virtual void CalculateDialogExtent() { }
		internal virtual void AdjustLayout() { }
		internal virtual void ResizeLayout() { }

		/// <summary>
		/// Walks the tab order from the page's ActiveControl. With front true it goes backward, and
		/// with front false it goes forward. It keeps the last non-null control found, and
		/// GetNextControl returning null ends the loop. It returns ActiveControl when that control
		/// has no neighbour in the chosen direction, and null when the page has no active control.
		/// </summary>
		protected Control GetBoundaryControl(CyDialogPage page, bool front)
		{
			Control tmp = page.ActiveControl;

			for(Control kid=tmp; kid != null; kid = page.GetNextControl(kid, front == false)) {
				tmp = kid;
			}
			return tmp;
		}

		//	------------------------
		// Internal methods.

		protected void ShowPageNode(CyPageNode pageNode)
		{
			if (pageNode != null) {
				// A page is added to Controls only once. Later calls just show it again.
				if (Controls.Contains(pageNode.DialogPage) == false) {
					// Adding a control can start the container's layout. The size captured here is
					// put back right after, so the page keeps the extent it had before it was
					// added.
					Size tmpSize = new Size(pageNode.DialogPage.Size.Width, pageNode.DialogPage.Size.Height);
					Controls.Add(pageNode.DialogPage);
					pageNode.DialogPage.Width	= tmpSize.Width;
					pageNode.DialogPage.Height	= tmpSize.Height;
				}
				pageNode.DialogPage.Show();
				// Pages share the same area, so bringing this one to the front puts it above the
				// other pages already added.
				pageNode.DialogPage.BringToFront();
			}
		}

		internal virtual void SelectPageNode()
		{
			// The base gives no selection logic. A derived container must override this before
			// anything calls it.
			throw new BaseNotImplementedException("CyDialogPageContainer.SelectPageNode");
		}
		internal virtual void Update()
		{
			// As with SelectPageNode, calling this on a container that doesn't override it throws.
			throw new BaseNotImplementedException("CyDialogPageContainer.Update");
		}

		protected Size GetMaxPageExtent()
		{
			// Starts at 0x0, so an empty tree gives an empty Size.
			Size	maxPageExtent = new Size();

			foreach(CyPageNode pageNode in rootPage.PageNodes) {
				GetMaxPageExtent(
					pageNode,
					ref maxPageExtent
				);
			}
			return maxPageExtent;
		}

		/// <summary>
		/// Depth-first over the node and all its descendants. Width and height are taken as
		/// separate maxima. For example, pages of 300x200 and 250x260 give 300x260, a size neither
		/// page has.
		/// </summary>
		private void GetMaxPageExtent(CyPageNode parent, ref Size maxPageExtent)
		{
			// A node with no DialogPage adds nothing itself, but its children are still visited.
			if (parent.DialogPage != null) {
				int		dx, dy;

				int		pageNodeHeight;
				int		pageNodeWidth;

				ISupportPreInitialize preInitControl	= parent.DialogPage as ISupportPreInitialize;

				// A page that was pre-initialized is measured by its PreInitSize. Other pages use
				// their current Bounds.
				if (preInitControl != null &&
					preInitControl.PreInitialized) {
					dx				= preInitControl.PreInitSize.Width;
					dy				= preInitControl.PreInitSize.Height;
				} else {
					dx				= parent.DialogPage.Bounds.Width;
					dy				= parent.DialogPage.Bounds.Height;
				}

				pageNodeHeight		= dy;
				pageNodeWidth		= dx;

				if (maxPageExtent.Height < pageNodeHeight) {
					maxPageExtent.Height = pageNodeHeight;
				}
				if (maxPageExtent.Width < pageNodeWidth) {
					maxPageExtent.Width = pageNodeWidth;
				}
			}

			foreach(CyPageNode kid in parent.PageNodes) {
				GetMaxPageExtent(
					kid,
					ref maxPageExtent
				);
			}
		}

		#region Page Selection Events

		//	--------------------
		// Page selection events.

		// Fired before the page selection changes.,
		[Category("Page Selection"),
			Description("Fired before a page is activated.")]
		public event PageActivatingEventHandler PageActivating
		{
			add { pageActivatingHandlers			+= value; }
			remove { pageActivatingHandlers			-= value; }
		}

		// Fired after the page selection changes.,
		[Category("Page Selection"),
			Description("Fired after a page is activated.")]
		public event PageActivatedEventHandler PageActivated
		{
			add { pageActivatedHandlers			+= value; }
			remove { pageActivatedHandlers			-= value; }
		}

		// Fired before the page selection changes.
		[Category("Page Selection"),
			Description("Fired before a page is deactivated.")]
		public event PageDeactivatingEventHandler PageDeactivating
		{
			add { pageDeactivatingHandlers			+= value; }
			remove { pageDeactivatingHandlers		-= value; }
		}

		// Fired after the page selection changes.
		[Category("Page Selection"),
			Description("Fired after a page is deactivated.")]
		public event PageDeactivatedEventHandler PageDeactivated
		{
			add { pageDeactivatedHandlers			+= value; }
			remove { pageDeactivatedHandlers		-= value; }
		}
		#endregion

		#region Page Checkbox Events
		//	--------------------
		// Page checkbox-checked events.

		// Fired after the page checkbox's checked state changes.
		[Category("Page Checkbox"),
			Description("Fired after a page's checked state has changed.")]
		public event PageCheckedChangedEventHandler PageCheckedChanged
		{
			add { pageCheckedChangedHandlers		+= value; }
			remove { pageCheckedChangedHandlers		-= value; }
		}

		#endregion


		protected virtual void FirePageActivating(CyPageSelectionEventArgs psea)
		{
			// With no subscribers the handler field is null, and the event is skipped.
			if (pageActivatingHandlers != null) {
				pageActivatingHandlers(this, psea);
			}
		}
		protected virtual void FirePageActivated(CyPageSelectionEventArgs psea)
		{
			// The parent dialog hears of the new page before any PageActivated subscriber runs.
			if (ParentPageDialog != null) {
				ParentPageDialog.SetPageSelectionChanged(
					new CyDialogUpdateEventArgs(psea.NewPageNode)
				);
			}

			if (pageActivatedHandlers != null) {
				pageActivatedHandlers(this, psea);
			}

		}
		protected virtual void FirePageDeactivating(CyPageSelectionEventArgs psea)
		{
			if (pageDeactivatingHandlers != null) {
				pageDeactivatingHandlers(this, psea);
			}
		}
		protected virtual void FirePageDeactivated(CyPageSelectionEventArgs psea)
		{
			if (pageDeactivatedHandlers != null) {
				pageDeactivatedHandlers(this, psea);
			}
		}
		protected virtual void FirePageCheckedChanged(CyPageSelectionEventArgs psea)
		{
			if (pageCheckedChangedHandlers != null) {
				pageCheckedChangedHandlers(this, psea);
			}
		}


		//	-----------------------------------------------
		// Page Sharing

		// Structure to keep track of shared pages.
		private struct sharedPageData
		{
			/// <summary>
			/// Each page Type gets one instance of its shared page, however many nodes use it.
			/// refCount counts the Get calls that have not yet been matched by a Release.
			/// </summary>
			public CySharedDialogPage		sharedDialogPage;
			public int						refCount;

			public sharedPageData(CySharedDialogPage sharedDialogPage)
			{
				this.sharedDialogPage		= sharedDialogPage;
				this.refCount				= 0;
			}
		}

		/// <summary>
		/// Every call raises the count by one, including the call that creates the page. Two calls
		/// give a count of 2 and return the same instance.
		/// </summary>
		internal CySharedDialogPage GetSharedDialogPage(Type sharedPageType)
		{
			sharedPageData	spd;

			if (sharedPagesTable.Contains(sharedPageType) == false) {
				// We haven't got this yet.
				CySharedDialogPage	sdp = 
					(CySharedDialogPage)Activator.CreateInstance(sharedPageType);

				spd = new sharedPageData(sdp);
				sharedPagesTable[sharedPageType] = spd;
			} else {
				spd = (sharedPageData) sharedPagesTable[sharedPageType];
			}

			spd.refCount++;
			// Stores the changed copy back. Without this the new count would be lost, because spd
			// is an unboxed copy.
			sharedPagesTable[sharedPageType] = spd;
			return spd.sharedDialogPage;
		}

		/// <summary>
		/// Undoes one GetSharedDialogPage call. It throws if the type has no entry. For example,
		/// with a count of 2, one release leaves 1 and keeps the page, and a second release brings
		/// it to 0.
		/// </summary>
		internal void ReleaseSharedDialogPage(Type sharedPageType)
		{
			if (sharedPagesTable.Contains(sharedPageType) == false) {
				throw new BaseArgumentException(
					"ReleaseSharedPageObject() " + sharedPageType.FullName +
					"does not currently have a shared page!");
			}

			sharedPageData	spd = (sharedPageData) sharedPagesTable[sharedPageType];

			spd.refCount--;
			// At zero the page leaves Controls and its entry is dropped. The next
			// GetSharedDialogPage for the type then creates a new instance.
			if (spd.refCount == 0) {
				Controls.Remove(spd.sharedDialogPage);
				sharedPagesTable.Remove(sharedPageType);
			} else {
				sharedPagesTable[sharedPageType] = spd;
			}
		}


		internal bool SharedDialogPageIsInUse(Type sharedPageType)
		{
			// A type with no entry counts as not in use.
			if (sharedPagesTable.Contains(sharedPageType) == false) {
				return false;
			} else {
				sharedPageData	spd = (sharedPageData) sharedPagesTable[sharedPageType];

				return spd.refCount > 0;
			}
		}


		
		//	-----------------------------------		
		#region Component Designer generated code

		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(CyDialogPageContainer));
			// 
			// CyDialogPageContainer
			// 
			this.AccessibleDescription = ((string)(resources.GetString("foo1547")));
			this.AccessibleName = ((string)(resources.GetString("foo1602")));
			this.AutoScroll = ((bool)(resources.GetObject("foo1690")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("foo1723")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("foo1768")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("foo1815")));
			this.Enabled = ((bool)(resources.GetObject("foo1891")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("foo1918")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("foo1960")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("foo1987")));
			this.Name = "CyDialogPageContainer";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("foo2119")));
			this.Size = ((System.Drawing.Size)(resources.GetObject("foo1645")));
		}
		#endregion

	}
}
