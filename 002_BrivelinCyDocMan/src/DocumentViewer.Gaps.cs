/*
 * Provides the DocumentViewer tree's node colouring, node lookups, foil visibility switching,
 * check-state spreading and event handlers. Lookups start at a top-level document node
 * (FindDocument) and descend through FindNode, matching node tags by reference. Foil visibility
 * goes through SelectTheme to the view manager's ViewVisibilities, either for a given ViewMan or
 * for the active view's. SetCurrentNode raises distributeCheckToTest around node activation, and
 * Node_Checked drops check events while m_addingDocument or m_loopGuard is set.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.CyCore;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Model;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.CyDocMan
{
	/// <summary>
	/// The members the DocumentViewer parts call and no file holds: node colours, lookups,
	/// check states, and the tree's event handlers that InitializeComponent hooks up.
	/// </summary>
	public partial class DocumentViewer
	{
		// Node colours: shown (clShown), hidden (clHidden), a disabled foil shell, the active view's node.
		private static readonly Color clShown = SystemColors.ControlText;
		private static readonly Color clHidden = SystemColors.GrayText;
		/// <summary>
		/// Same colour as clHidden, so a comparison against clDisabled also matches a node coloured
		/// clHidden.
		/// </summary>
		private static readonly Color clDisabled = SystemColors.GrayText;
		private static readonly Color ViewActiveColor = Color.Blue;

		/// <summary>
		/// Searches only the direct children and compares tags by reference; a null parent or no
		/// match gives null.
		/// </summary>
		private static UltraTreeNode GetMatchingNode(UltraTreeNode parent, object tag)
		{
			if (parent == null) return null;
			foreach (UltraTreeNode child in parent.Nodes)
				if (child.Tag == tag) return child;
			return null;
		}

		// Marks node as the active one among its siblings.
		private static void SelectCassette(object sender, UltraTreeNode node)
		{
			if (node == null) return;
			// Root nodes have no parent, so their siblings are the control's own Nodes; with
			// neither, only node itself is recoloured.
			TreeNodesCollection siblings = node.Parent != null ? node.Parent.Nodes : node.Control?.Nodes;
			// Only a sibling now in ViewActiveColor is reset to clShown, so nodes shown hidden or
			// disabled keep their colour.
			if (siblings != null)
				foreach (UltraTreeNode n in siblings)
					if (n.Override.NodeAppearance.ForeColor == ViewActiveColor) n.Override.NodeAppearance.ForeColor = clShown;
			node.Override.NodeAppearance.ForeColor = ViewActiveColor;
		}

		private static bool IsThemeSelected(ViewMan viewMan, BFoil foil)
		{
			return IsVisible(viewMan, foil);
		}

		private static void SelectTheme(BFoil foil, ViewMan viewMan, bool on)
		{
			// A missing foil or view manager makes no change.
			if (foil == null || viewMan == null) return;
			if (on) viewMan.ViewVisibilities.SetFoilVisible(foil);
			else viewMan.ViewVisibilities.SetFoilInvisible(foil);
		}

		private void OnNodeCheckStateChanged(BFoil foil, ViewMan viewMan, bool objInSet)
		{
			SelectTheme(foil, viewMan, objInSet);
		}

		private void OnNodeCheckStateChanged_BFoil(BFoil foil, bool objInSet)
		{
			// With no active view, view map or view manager, the foil's visibility is left as it
			// is.
			ViewMan viewMan = Application.ActiveView?.ViewMap?.ViewMan;
			if (viewMan != null) SelectTheme(foil, viewMan, objInSet);
		}

		private void SetFoilContainingGRFsState(BFoil foil, ViewMan viewMan, bool on)
		{
			SelectTheme(foil, viewMan, on);
		}

		private void SetFoilContainingGRFsState(BFoil foil, bool on)
		{
			OnNodeCheckStateChanged_BFoil(foil, on);
		}

		private void SetAllFoilNodes(BStory story, bool on)
		{
			// A null story, a document without a node, or a story not found under it leaves every
			// check unchanged.
			UltraTreeNode docNode = story == null ? null : FindDocument(story.Document);
			UltraTreeNode storyNode = docNode == null ? null : FindNode(docNode, story);
			if (storyNode == null) return;
			// Only the story node's direct children are set, not deeper descendants.
			foreach (UltraTreeNode n in storyNode.Nodes)
				n.CheckedState = on ? CheckState.Checked : CheckState.Unchecked;
		}

		/// <summary>
		/// Depth-first, the root before its children, first match wins; root must not be null,
		/// since its Tag is read at once.
		/// </summary>
		private static UltraTreeNode FindNode(UltraTreeNode root, object tag)
		{
			if (root.Tag == tag) return root;
			foreach (UltraTreeNode n in root.Nodes)
			{
				UltraTreeNode found = FindNode(n, tag);
				if (found != null) return found;
			}
			return null;
		}

		private void selectStory(BStory story, bool treeSelect)
		{
			if (story != null && story.CurrentFoil != null) selectFoil(story.CurrentFoil, treeSelect);
		}

		private void selectDocumentNode(object sender, UltraTreeNode node)
		{
			Document doc = node?.Tag as Document;
			if (doc == null) return;
			SelectActiveFoil(sender, node);
		}

		private void SelectActiveFoil(object sender, UltraTreeNode docNode)
		{
			BFoil foil = Application.ActiveViewMap?.ActiveFoil;
			// The active foil is looked up only inside this document's subtree, so a foil of
			// another document marks nothing.
			UltraTreeNode node = docNode == null || foil == null ? null : FindNode(docNode, foil);
			if (node != null) SelectCassette(sender, node);
		}

		private void SelectActiveBObject(object sender, UltraTreeNode docNode)
		{
			Document doc = docNode?.Tag as Document;
			BEnvironment env = doc == null ? null : AECManager.GetEnvironment(doc);
			// Only the environment's current building is marked; with no environment or no current
			// building nothing changes.
			UltraTreeNode node = env == null || env.CurrentBuilding == null ? null : FindNode(docNode, env.CurrentBuilding);
			if (node != null) SelectCassette(sender, node);
		}

		private void SelectCurrentBuilding(BBuilding building)
		{
			BEnvironment env = building?.Parent as BEnvironment;
			if (env == null) return;
			// The building becomes current first, so the story selection below runs with it
			// already current.
			env.CurrentBuilding = building;
			if (building.CurrentStory != null) selectStory(building.CurrentStory, true);
		}

		private UltraTreeNode GetOpenedViewNode(Document doc)
		{
			return FindDocument(doc);
		}

		// The document's own node (AddDocument fills it, RemoveDocument takes it from the tree).
		private UltraTreeNode GetViewRootNode(Document doc)
		{
			return FindDocument(doc);
		}

		private UltraTreeNode GetMatchingViewListNode(UltraTreeNode docNode, Document doc)
		{
			return GetViewRootNode(docNode, doc);
		}

		private void RefreshDocumentNodes(Document closed)
		{
			// Every node is cleared and one node is added per document in DocList except closed,
			// so the closing document gets no node.
			ultraTree1.Nodes.Clear();
			foreach (Document doc in Application.DocList)
				if (doc != closed) AddDocumentNode(doc);
		}

		private void OnChangedViews_Document()
		{
			Document doc = Application.ActiveDocument;
			if (doc != null) SelectActiveFoil(null, FindDocument(doc));
		}

		private void UpdateViewNames(Document doc)
		{
			UltraTreeNode root = GetViewRootNode(FindDocument(doc), doc);
			if (root == null) return;
			foreach (UltraTreeNode n in root.Nodes)
				if (n.Tag is IView) n.Text = (n.Tag as IView).ViewName;
		}

		private void UpdateViewerState()
		{
			// The viewer is disabled while no document is open and enabled again once one is.
			Enabled = Application.DocList.Count > 0;
		}

		private void SetToolbarOptionsChecked(ToolBase tool, Brivelin.CyCore.Settings.eToolBarSetting setting)
		{
			StateButtonTool button = tool as StateButtonTool;
			// Checked only when the visible bit is in setting, whatever other bits it holds.
			if (button != null) button.Checked = (setting & Brivelin.CyCore.Settings.eToolBarSetting.visible) != 0;
		}

		private void SetPopupMenus()
		{
			hierarchyTBManager.SetContextMenuUltra(ultraTree1,
				ultraTree1.Nodes.Count > 0 ? "popup_Document" : "popup_Application");
		}

		private void SetNodeStatus(UltraTreeNode node)
		{
			if (node == null) return;
			// Environment, building and story nodes get the application menu; every other tag,
			// including documents, foils and views, gets the document menu.
			hierarchyTBManager.SetContextMenuUltra(ultraTree1,
				node.Tag is BEnvironment || node.Tag is BBuilding || node.Tag is BStory ? "popup_Application" : "popup_Document");
		}

		private void SetCurrentNode(ViewMan viewMan, UltraTreeNode docNode)
		{
			if (docNode == null) return;
			// the visibility changes that activating the node makes must not set it again
			// (RaiseViewVisibilityChanged skips them while distributeCheckToTest is set)
			bool distributing = distributeCheckToTest;
			distributeCheckToTest = true;
			try
			{
				ActivateNode(viewMan, docNode);
				SelectCassette(null, docNode);
			}
			finally
			{
				// Restored in finally, so an exception from ActivateNode does not leave the flag
				// raised.
				distributeCheckToTest = distributing;
			}
		}

		private void DistributeCheckingState(ViewMan viewMan, UltraTreeNode node)
		{
			if (node == null || viewMan == null) return;
			foreach (UltraTreeNode n in node.Nodes)
			{
				// Nodes whose tag is not a BaseObject keep their check, but their children are
				// still visited below.
				if (n.Tag is BaseObject)
					n.CheckedState = IsVisible(viewMan, n.Tag as BaseObject) ? CheckState.Checked : CheckState.Unchecked;
				DistributeCheckingState(viewMan, n);
			}
		}

		private void CheckViewNode(ViewMan viewMan, UltraTreeNode node, bool on)
		{
			if (node != null) OnNodeCheckStateChanged_BView(viewMan, node, on);
		}

		private void ShowScopeNode(UltraTreeNode node, bool show)
		{
			if (node == null) return;
			foreach (UltraTreeNode n in node.Nodes) n.Visible = show;
		}

		private void ActivateView(UltraTreeNode node)
		{
			IView view = node?.Tag as IView;
			if (view != null) Application.ActivateView(view);
		}

		private void RemoveViewNode(UltraTreeNode node)
		{
			IView view = node?.Tag as IView;
			// A document's last view is never removed: with one view (Count 1 < 2) the node and
			// view stay.
			if (view == null || view.Document.Views.Count < 2) return;
			view.Document.Views.Remove(view);
			node.Remove();
		}

		private void DoStationNewView(BBuilding building)
		{
			if (building?.CurrentStory?.CurrentFoil != null) selectFoil(building.CurrentStory.CurrentFoil, false);
		}

		private void Node_Checked(object sender, NodeEventArgs e)
		{
			// Checks made while a document's nodes are filled or foil checks are rebuilt are not
			// passed on as the user's.
			if (m_addingDocument || m_loopGuard) return;
			RaiseBeforeCheck(sender, e);
		}

		private void Tree_DoubleClick(object sender, EventArgs e)
		{
			ActivateView(ultraTree1.ActiveNode);
		}

		private void Tree_AfterExpand(object sender, NodeEventArgs e) { }

		private void Tree_AfterCollapse(object sender, NodeEventArgs e) { }

		private void SwitchToolbarSetting()
		{
			// XOR flips only the visible bit: a setting holding visible loses it and the tool is
			// unchecked, and the next call sets it back.
			drawFloorHorizontallyCheckBoxValue ^= Brivelin.CyCore.Settings.eToolBarSetting.visible;
			SetToolbarOptionsChecked(hierarchyTBManager.Toolbars["DocViewToolbarSetting"].Tools["OpeningTest"],
				drawFloorHorizontallyCheckBoxValue);
		}

		// A click that only opens a pop-up menu runs no command.
		private bool RaisePopuptoolClickEvents(ToolBase tool)
		{
			// True for a pop-up menu tool, whose click only opens its menu.
			return tool is PopupMenuTool;
		}

		private void NewDocument(UltraTreeNode node)
		{
			(Application.DocManager as DocumentManager)?.NewDocument();
		}

		// A new view of the node's document, on its active foil.
		private void CreateTestFromCurrentView(UltraTreeNode node)
		{
			IView view = Application.ActiveView;
			// Document and view manager come from the active view, the foil from the active view
			// map; with no active view nothing is created.
			if (view != null) Application.CreateView(view.Document, view.ViewMap.ViewMan, Application.ActiveViewMap?.ActiveFoil, false);
		}

		private void SwitchTestFile(UltraTreeNode node)
		{
			Document doc = node?.Tag as Document;
			// The document's first view is activated; a document with no views, or a node not
			// tagged with a document, is ignored.
			if (doc != null && doc.Views.Count > 0) Application.ActivateView(doc.Views[0]);
		}

		private void InsertBuilding(UltraTreeNode node)
		{
			addBuilding(node);
		}

		private void DocumentViewer_Load(object sender, EventArgs e)
		{
			// On load the tree decides the menu: document menu when it holds nodes, application
			// menu when empty.
			SetPopupMenus();
		}
	}
}
