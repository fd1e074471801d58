using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinTree;

namespace Brivelin.CyDocMan
{
	/// <summary>
	/// The tree, toolbars manager and dock areas of DocumentViewer.cs under the names
	/// InitializeComponent (DocumentViewer.Designer.cs) and the other parts set and read.
	/// </summary>
	public partial class DocumentViewer
	{
		private UltraTree Tree { get { return ultraTree1; } set { ultraTree1 = value; } }
		private UltraTree ultraTree { get { return ultraTree1; } }
		private UltraTree m_tree { get { return ultraTree1; } }
		private UltraToolbarsManager UltraToolbarsManager { get { return hierarchyTBManager; } set { hierarchyTBManager = value; } }
		private UltraToolbarsManager ultraToolbarsManager { get { return hierarchyTBManager; } }
		private UltraToolbarsDockArea ToolbarDock { get { return hierarchyToolbarsDockAreaTop; } set { hierarchyToolbarsDockAreaTop = value; } }
		private UltraToolbarsDockArea leftDockingArea { get { return hierarchyToolbarsDockAreaLeft; } set { hierarchyToolbarsDockAreaLeft = value; } }
		private UltraToolbarsDockArea rightDockingArea { get { return hierarchyToolbarsDockAreaRight; } set { hierarchyToolbarsDockAreaRight = value; } }
		private UltraToolbarsDockArea lowerDockingArea { get { return hierarchyToolbarsDockAreaBottom; } set { hierarchyToolbarsDockAreaBottom = value; } }
		// Set while AddDocument fills a document's nodes, so their check events are not taken as
		// the user's (m_addingDocument); when set, AddDocument leaves the document's nodes empty (m_omitAddDocument).
		private bool m_addingDocument;
		private bool m_omitAddDocument;
		// Raised while the foil checks are rebuilt from the active view, so the check handlers
		// fired by the rebuild leave it alone (m_loopGuard); when set, the rebuild is left out
		// (m_omitUpdate, set by no file of this version).
		private bool m_loopGuard;
		private bool m_omitUpdate;
		// The new-view tools' setting (2D and 3D merged, OnLayoutChanged); building and layer nodes
		// show while it is visible.
		private Brivelin.CyCore.Settings.eToolBarSetting m_newViewSetting = Brivelin.CyCore.Settings.eToolBarSetting.visible;
	}
}
