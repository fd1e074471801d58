/*
 * Hosts dialog pages beside an UltraTree navigation tree and switches the visible page when a tree
 * node is selected. A user click raises BeforeSelect, HandleBeforePageSelected passes it to
 * DoSelectPage, and DoSelectPage runs the deactivate/activate event sequence, which any handler
 * can cancel. pageNodeTable links tree nodes to page nodes; InternalAddChild and
 * InternalRemoveChild keep it, the tree and the tab-out subscriptions in step. While
 * isHandlingSelectionChange is set, selection changes made by code pass through without starting a
 * second page switch. In AutoNavigate mode, selecting a parent node jumps to a leaf, other
 * branches collapse, and node images show whether each node is a leaf, expanded or collapsed.
 */
#region Using directives

using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinTree;


using Brivelin.CyGUI.Base.Design;

#endregion // Using directives

namespace Brivelin.CyGUI.Base {
	/// <summary>
	/// Provides a tree GUI with which the user can navigate the properties on a brivelin object.
	/// </summary>
	[DesignerSerializer(typeof(CyTreeGUISerializer), typeof(CodeDomSerializer))]
	[DesignTimeVisible(true)]
	[DefaultEvent("PageDeactivating")]
	[Designer(typeof(CyDialogTreeDesigner))]
	public class CyDialogTree : CyDialogPageContainer {

		#region Private data

		private const int
			rightColumnPadding = 4,		// extra padding between the end of the table and the left border of the right column
			maxTreeWidth = 256;			// maximum width of the tree portion of the control
		private UltraTree
			tree;						// the control's internal UltraWinTree.
		private Panel
			pageArea;					// holds the currently displayed page
		private System.ComponentModel.IContainer
			components;
		private Splitter
			splitter;					// the splitter between the tree and the table
		private bool
			autoNavigate = false;		// whether auto navigation is currently on or off
		private CyPageHeader
			pageHeader;					// The title area above the page
		/// <summary>
		/// HandleBeforePageSelected lets any selection through unchecked while this is true, so
		/// code that moves the tree selection after a switch does not re-enter DoSelectPage.
		/// </summary>
		private bool
			isHandlingSelectionChange;	// set while the tree selection is changed from code

		#endregion // Private data

		#region Construction

		public CyDialogTree(): base() {
			InitializeComponent();
		}

		#endregion // Construction

		#region Code to manage nav icon node images

		/// <summary>
		/// UpdateNodeImages assigns these: blank for leaves (white when selected), yellow for
		/// expanded parents and red for collapsed parents; they are loaded once for all instances.
		/// </summary>
		private static readonly Image cNavNodeImageBlank = ResourceHelper.LoadBitmap("CyGUI.Base.Tree.blank.bmp");
		private static readonly Image cNavNodeImageWhite = ResourceHelper.LoadBitmap("CyGUI.Base.Tree.NodeWhite.bmp");
		private static readonly Image cNavNodeImageRed = ResourceHelper.LoadBitmap("CyGUI.Base.Tree.NodeRed.bmp");
		private static readonly Image cNavNodeImageYellow = ResourceHelper.LoadBitmap("CyGUI.Base.Tree.NodeYellow.bmp");


		#endregion // Code to manage nav icon node images

		#region Protected methods

		protected override void Dispose( bool disposing ) {
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#endregion // Protected methods

		#region Properties

		[Browsable(false)]
		public override CyPageNode SelectedPageNode {
			get {
				// Only the first selected tree node counts; the result is null when nothing is
				// selected or the node has no entry in pageNodeTable.
				UltraTreeNode treeNode = tree.SelectedNodes.Count > 0 ? tree.SelectedNodes[0] : null;
				if (treeNode == null) return null;
				return (CyPageNode)pageNodeTable[treeNode];
			}

			set {
				CyPageNode newPageNode = value;
				// DoSelectPage returns false only when the switch completed; in that case the tree
				// selection is forced onto the new node under the guard flag, and a null value
				// simply leaves nothing selected.
				if (!DoSelectPage( newPageNode ) ) {
					isHandlingSelectionChange = true;
					tree.SelectedNodes.Clear();
					if (value != null) value.CTreeNode.Selected = true;
					isHandlingSelectionChange = false;
				}
			}
		}

		/// <summary>
		/// Sets the tree-wide default image; UpdateNodeImages sets per-node images separately.
		/// </summary>
		[Category("Behavior")]
		[DefaultValue(null)]
		[Description("The default image for all nodes.")]
		public Image Image {
			get {
				return (Image)tree.Override.NodeAppearance.Image;
			}
			set {
				tree.Override.NodeAppearance.Image = value;
			}
		} // Image

		[Category("Behavior")]
		[Description("The indentation of child nodes in pixels")]
		public int Indent {
			get {
				return tree.Indent;
			}
			set {
				tree.Indent = value;
			}
		} // Indent

		[Category("Behavior")]
		[DefaultValue(null)]
		[Description("The default image for selected nodes.")]
		public Image SelectedImage {
			get {
				return (Image)tree.Override.SelectedNodeAppearance.Image;
			}
			set {
				tree.Override.SelectedNodeAppearance.Image = value;
			}
		} // SelectedImage

		[Category("Behavior")]
		[Description("Indicates whether lines are displayed between sibling nodes and between parent and child nodes")]
		public bool ShowLines {
			get {
				return tree.ShowLines;
			}
			set {
				tree.ShowLines = value;
			}
		} // ShowLines

		[Category("Behavior")]
		[Description("Indicates whether lines are displayed between root nodes")]
		public bool ShowRootLines {
			get {
				return tree.ShowRootLines;
			}
			set {
				tree.ShowRootLines = value;
			}
		} // ShowRootLines

		internal UltraTree Tree {
			get {
				return tree;
			}
		} // Tree

		[Category("Behavior")]
		[DefaultValue(false)]
		[Description("Ensure that only leaf nodes can be selected.")]
		public bool AutoNavigate {
			get { return autoNavigate; }
			set {
				// The field is assigned first because UpdateNodeImages reads AutoNavigate to
				// choose between clearing and assigning images.
				autoNavigate = value;
				if (!value) {
					ImageList = null;
					// UpdateNodeImages() returns early when AutoNavigate is off, so the walk over
					// roots and all descendants is repeated here to clear every node's images.
					foreach( UltraTreeNode childNode in tree.Nodes ) {
						UpdateNodeImages( childNode );
						UpdateNodeImagesForSiblings( childNode );
					}
				} else {
					// Turning the mode on collapses every branch outside the selected node's
					// ancestor chain; turning it off later does not restore the lines hidden
					// below.
					if (SelectedPageNode != null) CollapseSibling(SelectedPageNode.CTreeNode);
					UpdateNodeImages();
					ShowLines = false;
					ShowRootLines = false;
				}
			}
		} // AutoNavigate

		[Category("Appearance")]
		[DefaultValue(true)]
		public bool PageHeaderVisible {
			get {
				return pageHeader.Visible;
			}
			set {
				pageHeader.Visible = value;
			}
		} // PageHeaderVisible

		[Category("Appearance")]
		public int SplitterLeft {
			get {
				return splitter.Left;
			}
			set {
				// The tree width and splitter position move together, then the page area and every
				// page are laid out again to the right of the splitter.
				tree.Width = value;
				splitter.Left = value;
				ArrangePageArea();
			}
		} // SplitterLeft

		[Category("Appearance")]
		public Color SplitterColor {
			get { return splitter.BackColor; }
			set { splitter.BackColor = value; }
		} // SplitterColor

		#endregion // Properties

		#region Public methods

		/// <summary>
		/// Returns true when the requested switch did not happen as asked, either because a handler
		/// cancelled it or because AutoNavigate redirected it to a leaf, and false once it
		/// completed. Each step uses one shared args object, so any handler can set Cancel.
		/// </summary>
		protected bool DoSelectPage(CyPageNode newPageNode) {
			CyPageNode previousPageNode = SelectedPageNode;
			CyPageSelectionEventArgs pageChangingArgs = new CyPageSelectionEventArgs(previousPageNode, newPageNode);
			
			// Despite its name, this is true only when both nodes exist and use the same
			// DialogPage object; that page is then neither hidden nor shown again, only told about
			// its new node.
			bool eitherIsNullOrSameSharedPage = false;
			if (previousPageNode != null && newPageNode != null) 
				eitherIsNullOrSameSharedPage = (previousPageNode.DialogPage == newPageNode.DialogPage);

			if (AutoNavigate) {
				if (newPageNode != null){
					// A parent node is replaced by its first leaf. SelectTreeNode does not set the
					// guard flag, so the tree's BeforeSelect runs a full switch to that leaf;
					// returning true cancels the selection of the parent.
					if (newPageNode.CTreeNode.Nodes.Count > 0) {
						newPageNode = GetLeafPageNode( newPageNode.CTreeNode ); 
						SelectTreeNode(newPageNode.CTreeNode);
						return true;
					}
				}
			}

			FirePageDeactivating( pageChangingArgs );
			if (previousPageNode != null) {
				previousPageNode.DialogPage.OnPageDeactivating( this, pageChangingArgs );
			}

			// A cancel here leaves everything unchanged and the old page still showing.
			if (pageChangingArgs.Cancel) return true;

			if(newPageNode != null)
			{
				// Runs whenever the page reports PreInitialized, using the parent dialog's init
				// arguments, so ParentPageDialog must be set by then.
				if(newPageNode.DialogPage is ISupportPreInitialize)
				{
					ISupportPreInitialize si = (ISupportPreInitialize)newPageNode.DialogPage;
					if(si.PreInitialized)
					{
						si.PostInitialize();
						newPageNode.DialogPage.OnInitDialog(this.ParentPageDialog.initDialogEventArgs);
					}
				}
			}

			FirePageActivating( pageChangingArgs );
			if (newPageNode != null) {
				newPageNode.DialogPage.OnPageActivating( this, pageChangingArgs );
			}

			// A cancel here comes after the deactivating handlers have already run, but nothing
			// has been hidden or selected yet.
			if (pageChangingArgs.Cancel) return true;

			this.isHandlingSelectionChange = true;
			if (newPageNode != null && newPageNode.CTreeNode != null) {
				if (!newPageNode.CTreeNode.Selected) {
					tree.SelectedNodes.Clear();
					newPageNode.CTreeNode.Selected = true;
				}
			}
			this.isHandlingSelectionChange = false;

			if (previousPageNode != null) {
				// The old page is hidden before the deactivated events and before the new page is
				// shown.
				if (!eitherIsNullOrSameSharedPage)
					previousPageNode.DialogPage.Hide();
			}

			FirePageDeactivated( pageChangingArgs );
			if (previousPageNode != null) {
				previousPageNode.DialogPage.OnPageDeactivated( this, pageChangingArgs );
			}

			if (newPageNode != null) {
				if (!eitherIsNullOrSameSharedPage) 
					ShowPageNode( newPageNode );
			}

			if (newPageNode != null) {
				// A shared page gets the new node even when it was not swapped, so one page
				// instance can show different nodes' data.
				if (newPageNode.IsShared &&
					newPageNode.DialogPage is CySharedDialogPage) {
					CySharedDialogPage sp = (CySharedDialogPage)newPageNode.DialogPage;
					sp.OnPageInstanceChanged( newPageNode );
				}
				newPageNode.DialogPage.OnPageActivated( this, pageChangingArgs );

				this.pageHeader.Text = newPageNode.Text;
			}
			else {
				this.pageHeader.Text = string.Empty;
			}
			FirePageActivated( pageChangingArgs );
			return false;
		}

		/// <summary>
		/// Places the page below the header: top = pageArea.Y + header.Bottom + 1, height = control
		/// height − header.Bottom − 1. For example, header.Bottom 30 and Height 400 give a page 31
		/// pixels below the page area's top and 369 high, as wide as the page area.
		/// </summary>
		protected void ResizePage(CyDialogPage page) {
			Point locn = this.pageArea.Location;
			locn.Y += pageHeader.Bottom + 1;
			
			Size sz = new Size( 0, 0 );
			sz.Width = this.pageArea.Width;
			sz.Height = this.Height - pageHeader.Bottom - 1;
			
			page.Location = locn;
			page.Size = sz;
		} // ResizePage

		/// <summary>
		/// Forms designer pair: the color is serialized only when it differs from DarkGray, and
		/// Reset returns it to DarkGray.
		/// </summary>
		public bool ShouldSerializeSplitterColor() {
			return splitter.BackColor != Color.DarkGray;
		} // ShouldSerializeSplitterColor

		public void ResetSplitterColor() {
			splitter.BackColor = Color.DarkGray;
		} // ResetSplitterColor

		/// <summary>
		/// Lists rootPage's descendants depth-first in pre-order, without rootPage itself; children
		/// A(A1, A2) and B give A, A1, A2, B. Tab-out navigation follows this order.
		/// </summary>
		protected virtual CyPageNode[] GetOrderedPageNodes() {
			ArrayList orderedPageNodes = new ArrayList();
			foreach (CyPageNode pageNode in rootPage.PageNodes) {
				GetOrderedPageNodesLocal( pageNode, orderedPageNodes );
			}
			CyPageNode[] result = new CyPageNode[orderedPageNodes.Count];
			orderedPageNodes.CopyTo( result );
			return result;
		}

		public CyPageNode GetPageNodeAt(Point pnt) {
			UltraTreeNode treeNode = tree.GetNodeFromPoint( pnt );
			if (treeNode == null) {
				return null;
			}
			// Returns null when no node lies under the point or the node is not mapped.
			return pageNodeTable[treeNode] as CyPageNode;
		} // GetPageNodeAt

		/// <summary>
		/// Subscribed for every page in InternalAddChild. When tabbing leaves a page, this selects
		/// the neighbouring page in pre-order through SelectedPageNode, so the full event sequence
		/// runs. It then focuses that page and hands it a boundary control; e.Success is false at
		/// either end of the order or when no such control is found.
		/// </summary>
		void HandlePageTabbedOut(object source, CyPageTabOutEventArgs e) {
			CyPageNode nextPageNode = GetNextPageNode( (CyPageNode)source, e.Forward );
			if (nextPageNode != null) {
				this.SelectedPageNode = nextPageNode;
				nextPageNode.DialogPage.Select();

				Control returnControl = GetBoundaryControl( nextPageNode.DialogPage, e.Forward );
				if (returnControl != null) {
					nextPageNode.DialogPage.ActiveControl = returnControl;
					e.Success = true;
				}
				else {
					e.Success = false;
				}
			}
			else {
				e.Success = false;
			}
		} // HandlePageTabbedOut

		#endregion // Public methods

		#region Private methods

		/// <summary>
		/// No guard flag is set, so the tree's BeforeSelect runs a full page switch for this node.
		/// </summary>
		internal void SelectTreeNode(UltraTreeNode node) {
			tree.SelectedNodes.Clear();
			node.Selected = true;
		} // SelectTreeNode

		internal void UpdateNodeImages() {
			if (!AutoNavigate) return;

			foreach( UltraTreeNode childNode in tree.Nodes ) {
				UpdateNodeImages( childNode );
				UpdateNodeImagesForSiblings( childNode );
			}
		} // UpdateNodeImages

		/// <summary>
		/// Recurses through all descendants of parent, depth-first, but leaves parent itself to the
		/// caller.
		/// </summary>
		internal void UpdateNodeImagesForSiblings(UltraTreeNode parent) {
			foreach( UltraTreeNode childNode in parent.Nodes ) {
				UpdateNodeImages( childNode );
				UpdateNodeImagesForSiblings( childNode );
			}
		} // UpdateNodeImagesForSiblings

		/// <summary>
		/// AutoNavigate off clears both images. A leaf gets blank, or white when selected. A parent
		/// gets yellow when expanded and red when collapsed, in both states.
		/// </summary>
		internal void UpdateNodeImages(UltraTreeNode node) {
			if (!AutoNavigate) {
				node.Override.NodeAppearance.Image = null;
				node.Override.SelectedNodeAppearance.Image = null;
			} else {
				if (node.Nodes.Count == 0) {
					node.Override.NodeAppearance.Image = cNavNodeImageBlank;
					node.Override.SelectedNodeAppearance.Image = cNavNodeImageWhite;
				} else  {
					if (node.Expanded) {
						node.Override.NodeAppearance.Image = cNavNodeImageYellow;
						node.Override.SelectedNodeAppearance.Image = cNavNodeImageYellow;
					} else {
						node.Override.NodeAppearance.Image = cNavNodeImageRed;
						node.Override.SelectedNodeAppearance.Image = cNavNodeImageRed;
					}
				}
			}
		} // UpdateNodeImages

		/// <summary>
		/// Walks up from the node, collapsing each sibling that has children at every level up to
		/// the roots, so only the node's own ancestor chain stays expanded. Selecting B2 under B
		/// collapses B's other parent children and every other root that has children.
		/// </summary>
		internal void CollapseSibling(UltraTreeNode node) {
			TreeNodesCollection parentCollection;
			if (node.Parent == null) {
				parentCollection = tree.Nodes;
			}
			else {
				parentCollection = node.Parent.Nodes;
			}

			foreach (UltraTreeNode sibling in parentCollection) {
				if (sibling != node) {
					if (sibling.Nodes.Count > 0) {
						sibling.CollapseAll();
					}
				}
			}

			if (node.Parent != null) {
				CollapseSibling( node.Parent );
			}
		} // CollapseSibling

		private void GetOrderedPageNodesLocal(CyPageNode currentPageNode, ArrayList orderedPageNodes) {
			orderedPageNodes.Add( currentPageNode );
			foreach (CyPageNode childPageNode in currentPageNode.PageNodes) {
				GetOrderedPageNodesLocal( childPageNode, orderedPageNodes );
			}
		} // GetOrderedPageNodesLocal

		/// <summary>
		/// Rebuilds the ordered list on each call and scans it linearly. It returns null when the
		/// node is first (backward), last (forward) or not in the list.
		/// </summary>
		private CyPageNode GetNextPageNode(CyPageNode currentPageNode, bool forward) {
			CyPageNode[] orderedPageNodes = GetOrderedPageNodes();

			CyPageNode thisPageNode = null;
			for(int i=0; i < orderedPageNodes.Length; i++) {

				CyPageNode previousPageNode = thisPageNode;
				thisPageNode = orderedPageNodes[i];
				CyPageNode nextPageNode;
				if (i < (orderedPageNodes.Length - 1)) {
					nextPageNode = orderedPageNodes[i + 1];
				}
				else {
					nextPageNode = null;
				}

				if (thisPageNode == currentPageNode) {

					if (!forward) return previousPageNode;
					else return nextPageNode;
				}

			}

			return null;
		} // GetNextPageNode

		/// <summary>
		/// The loop returns on its first iteration, so only the first child is followed at each
		/// level; a node without children returns its own page node.
		/// </summary>
		internal CyPageNode GetLeafPageNode (UltraTreeNode node) {
			foreach( UltraTreeNode childNode in node.Nodes ) { 
				if (childNode.Nodes.Count == 0) {
					return (CyPageNode)pageNodeTable[childNode];
				}
				
				return GetLeafPageNode ( childNode );
			}
			return (CyPageNode)pageNodeTable[node]; //this node has no children
		} // GetLeafPageNode

		#endregion // Private methods

		#region Internal methods

		internal override void InternalAddChild(CyPageNode thisNode, CyPageNode pageNode) {
			// An Index of -1 means append at the end of the parent's collection.
			int childIndex = pageNode.Index;

			TreeNodesCollection backingNodes;
			if (thisNode == rootPage) {
				if (tree == null) return; // shouldn't need this
				backingNodes = tree.Nodes;
			}
			else {
				if (thisNode.CTreeNode == null) return; // shouldn't need this
				backingNodes = thisNode.CTreeNode.Nodes;
			}

			if (childIndex == -1) {
				childIndex = backingNodes.Count;
			}

			// Each node gets a fresh GUID key, so keys stay distinct even when texts repeat.
			UltraTreeNode childNode = new UltraTreeNode( Guid.NewGuid().ToString(), pageNode.Text );
			if (pageNode.DialogPage != null) {
				childNode.Override.NodeStyle = (pageNode.DialogPage.IsCheckable ? NodeStyle.CheckBox : NodeStyle.Standard);
				childNode.CheckedState = (pageNode.DialogPage.IsChecked ? CheckState.Checked : CheckState.Unchecked);
			}
			// Insertion, the back-reference and the pageNodeTable entry must all be made before
			// any selection lookups. For shared pages, DialogPage must be non-null before the
			// tab-out subscription below.
			backingNodes.Insert( childIndex, childNode );
			pageNode.CTreeNode = childNode;
			pageNodeTable[pageNode.CTreeNode] = pageNode;
			if (pageNode.IsShared) {
				pageNode.CDialogPage = GetSharedDialogPage( pageNode.SharedPageType );
			}
			pageNode.DialogPage.PageTabOut += new CyPageTabOutHandler(HandlePageTabbedOut);
		} // InternalAddChild

		/// <summary>
		/// Removes the node from the collection that directly holds it; otherwise it searches every
		/// child collection depth-first.
		/// </summary>
		private void RemoveFromBackingNodesLocal(UltraTreeNode node, TreeNodesCollection backingNodes) {
			if (backingNodes.Contains( node )) {
				backingNodes.Remove( node );
				return;
			}

			foreach (UltraTreeNode childNode in backingNodes) {
				if (childNode.HasNodes) {
					RemoveFromBackingNodesLocal( node, childNode.Nodes );
				}
			}
		} // RemoveFromBackingNodesLocal

		internal override void InternalRemoveChild(CyPageNode pageNode) {
			// Unmaps first, then removes the node starting from its tree's root collection.
			// Unsubscribing with a new delegate works because C# delegates compare equal by target
			// and method.
			pageNodeTable.Remove( pageNode.CTreeNode );
			if (pageNode.CTreeNode.Control != null)
				RemoveFromBackingNodesLocal( pageNode.CTreeNode, pageNode.CTreeNode.Control.Nodes );
			pageNode.CTreeNode = null;
			pageNode.DialogPage.PageTabOut -= new CyPageTabOutHandler(HandlePageTabbedOut);
		} // InternalRemoveChild

		internal override void AdjustLayout() {
			// Expanding every node first gives all nodes real bounds. The width then becomes
			// min(extent + padding, 256): an extent of 150 gives 154, and 300 gives 256.
			tree.ExpandAll();

			Rectangle treeBounds = GetTreeRange();

			tree.Width = (treeBounds.Width < maxTreeWidth) ? treeBounds.Width : maxTreeWidth;
		}

		internal override void ResizeLayout() {
			// The total is the largest page extent plus the tree and splitter widths across, and
			// plus the header height down.
			Size maxSize = GetMaxPageExtent();

			maxSize.Width += tree.Width;
			maxSize.Width += splitter.Width;
			maxSize.Height += pageHeader.Height;

			this.Size = maxSize;
		} // ResizeLayout

		private void ArrangePageArea() {
			// The page area fills everything right of the splitter with a 1-pixel gap; with
			// splitter.Right 200 and Width 600 it gets Left 201 and Width 399. Pages are children
			// of this control, so each one is resized here.
			pageArea.Left = splitter.Right + 1;
			pageArea.Width = this.Width - splitter.Right - 1;

			foreach (Control control in this.Controls) {
				if (control is CyDialogPage) {
					ResizePage( (CyDialogPage)control );
				}
			}
		} // ArrangePageArea

		private Rectangle GetTreeRange() {
			int extentX = 0;
			int extentY = 0;

			foreach (UltraTreeNode childNode in tree.Nodes) {
				GetTreeRangeLocal( childNode, ref extentX, ref extentY );
			}

			// The padding goes only on the width; AdjustLayout reads only the width.
			return new Rectangle( 0, 0, extentX + rightColumnPadding, extentY );
		} // GetTreeRange

		private void GetTreeRangeLocal(UltraTreeNode currentNode, ref int extentX, ref int extentY) {
			if (extentY < currentNode.Bounds.Bottom) extentY = currentNode.Bounds.Bottom;
			if (extentX < currentNode.Bounds.Right) extentX = currentNode.Bounds.Right;

			foreach (UltraTreeNode childNode in currentNode.Nodes) {
				GetTreeRangeLocal( childNode, ref extentX, ref extentY );
			}
		} // GetTreeRangeLocal

		#endregion // Internal methods

		#region Event handlers

		private void HandleBeforePageSelected(object source, BeforeSelectEventArgs e) {
			// 1. Find out what the new page would be
			if (isHandlingSelectionChange) {
				e.Cancel = false;
				return;
			}
			if (e.NewSelections.Count == 0) return;
			CyPageNode newPageNode = (CyPageNode)pageNodeTable[e.NewSelections[0]];

			// 2. let's look at whether the current page allows navigation
			e.Cancel = DoSelectPage( newPageNode );

			if (!e.Cancel) {
				if (AutoNavigate) {
					CollapseSibling( e.NewSelections[0] );
				}
			}
		} // HandleBeforePageSelected

		private void HandleNodeExpanded(object source, NodeEventArgs e)
		{
			// Keeps the page node's expanded flag in step with the tree. In AutoNavigate mode only
			// the unselected image changes, to yellow.
			CyPageNode thisPageNode = pageNodeTable[e.TreeNode] as CyPageNode;

			if (thisPageNode != null) 
				thisPageNode.CExpanded = true;
			

			if (AutoNavigate) {
				if (e.TreeNode.Nodes.Count > 0) {
					e.TreeNode.Override.NodeAppearance.Image = cNavNodeImageYellow;
				}
			}
		} // HandleNodeExpanded

		private void HandleNodeCollapsed(object source, NodeEventArgs e) {
			// Unlike HandleNodeExpanded, an unmapped node returns here before the image update.
			CyPageNode node = pageNodeTable[e.TreeNode] as CyPageNode ;
			if(node == null) return;
			
			node.CExpanded = false;


			if (AutoNavigate) {
				if (e.TreeNode.Nodes.Count > 0) {
					e.TreeNode.Override.NodeAppearance.Image = cNavNodeImageRed;
				}
			}
		} // HandleNodeCollapsed

		private void HandleSplitterMoved(object source, SplitterEventArgs e) {
			// Dragging the splitter lays out the pages again and asks the parent dialog, if any,
			// to resize.
			ArrangePageArea();

			if (ParentPageDialog != null) {
				this.ParentPageDialog.AdjustDialogSize();
			}
		}

		protected override void OnControlAdded(ControlEventArgs e) {
			base.OnControlAdded (e);
			// Every page added as a child gets its container back-reference and is sized to the
			// page area at once.
			if (e.Control is CyDialogPage) {
				CyDialogPage newPage = (CyDialogPage)e.Control;
				newPage.PageContainer = this;
				ResizePage( newPage );
			}
		}

		protected override void OnResize(EventArgs e) {
			base.OnResize (e);
			ArrangePageArea();
		}

		// Event Handler of any check state change of a check box 
		private void OnCheckChanged(object sender, NodeEventArgs e)
		{
			// Finds the page through PageNodes.SearchNode, not pageNodeTable. The container event
			// fires first, then the page's IsChecked is synced from the tree and the page is
			// notified.
			CyPageNode selection = SelectedPageNode;
			CyPageNode thisPageNode = PageNodes.SearchNode(e.TreeNode);
			CyPageSelectionEventArgs args = new CyPageSelectionEventArgs(selection, thisPageNode);

			FirePageCheckedChanged( args );
			if (thisPageNode != null) {
				thisPageNode.DialogPage.IsChecked = (e.TreeNode.CheckedState == CheckState.Checked);
				thisPageNode.DialogPage.OnPageCheckedChanged( this, args );
			}

		}
		#endregion // Event handlers

		#region Component designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {  
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CyDialogTree));
			
			this.pageArea = new System.Windows.Forms.Panel();
			this.pageHeader = new CyPageHeader();
			this.splitter = new System.Windows.Forms.Splitter();
			this.tree = new UltraTree();
			this.pageArea.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.tree)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();

			//
			// pageArea
			//
			this.pageArea.Controls.Add( this.pageHeader );
			resources.ApplyResources( this.pageArea, "pageArea0" );
			this.pageArea.Name = "pageArea0";
			//
			// pageHeader
			//
			resources.ApplyResources( this.pageHeader, "wzPageHeader" );
			this.pageHeader.ForeColor = System.Drawing.Color.FromArgb(0, 0, 100);
			this.pageHeader.Name = "wzPageHeader";
			//
			// splitter
			//
			this.splitter.BackColor = Color.FromKnownColor(KnownColor.AppWorkspace);
			resources.ApplyResources( this.splitter, "wxSplitter" );
			this.splitter.Name = "wxSplitter";
			this.splitter.TabStop = false;
			splitter.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(HandleSplitterMoved);
			//
			// tree
			//
			resources.ApplyResources( this.tree, "wuTree" );
			this.tree.HideSelection = false;
			this.tree.Name = "wuTree";

			this.tree.BeforeSelect += new Infragistics.Win.UltraWinTree.BeforeNodeSelectEventHandler(this.HandleBeforePageSelected);
			this.tree.AfterCollapse += new Infragistics.Win.UltraWinTree.AfterNodeChangedEventHandler(this.HandleNodeCollapsed);
			this.tree.AfterExpand += new Infragistics.Win.UltraWinTree.AfterNodeChangedEventHandler(this.HandleNodeExpanded);
			this.tree.AfterCheck += new Infragistics.Win.UltraWinTree.AfterNodeChangedEventHandler(this.OnCheckChanged);
			//
			// CyDialogTree
			//
			this.Name = "label11";
			resources.ApplyResources(this, "$this");

			this.Controls.Add(pageArea);
			this.Controls.Add(splitter);
			this.Controls.Add(tree);

			this.pageArea.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.tree)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
		}
		
		#endregion // Component designer generated code
	}
}
