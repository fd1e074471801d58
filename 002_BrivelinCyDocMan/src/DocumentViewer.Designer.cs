using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinToolbars;

namespace Brivelin.CyDocMan
{
	/// <summary>
	/// Summary description for DocumentViewer.
	/// </summary>
	public partial class DocumentViewer : UserControl, ISupportInitialize
	{
		/// <summary>
		/// The tree and the toolbars manager get their settings between BeginInit and EndInit, so
		/// the settings are applied together.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = (new System.ComponentModel.Container());
			System.ComponentModel.ComponentResourceManager resources = (new System.ComponentModel.ComponentResourceManager(typeof(DocumentViewer)));
			Infragistics.Win.UltraWinTree.Override _Override1 = (new Infragistics.Win.UltraWinTree.Override());
			Infragistics.Win.UltraWinToolbars.OptionSet optionSet1 = (new Infragistics.Win.UltraWinToolbars.OptionSet(A.KA.L(993)));
			Infragistics.Win.UltraWinToolbars.UltraToolbar CheckInTopMenuToolBar = (new Infragistics.Win.UltraWinToolbars.UltraToolbar(A.KA.L(510)));
			Infragistics.Win.UltraWinToolbars.ButtonTool SubmitCheckInButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(1)));
			Infragistics.Win.UltraWinToolbars.UltraToolbar CheckOutTopMenuToolBar = (new Infragistics.Win.UltraWinToolbars.UltraToolbar(A.KA.L(243)));
			Infragistics.Win.UltraWinToolbars.ButtonTool SubmitCheckOutButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(29)));
			Infragistics.Win.UltraWinToolbars.ButtonTool CancelCheckOutButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(111)));
			Infragistics.Win.UltraWinToolbars.UltraToolbar ApproveTopMenuBar = (new Infragistics.Win.UltraWinToolbars.UltraToolbar(A.KA.L(297)));
			Infragistics.Win.UltraWinToolbars.ButtonTool CommitApprovalsButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(159)));
			Infragistics.Win.UltraWinToolbars.ButtonTool RejectApprovalsButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(186)));
			Infragistics.Win.UltraWinToolbars.ButtonTool CancelApprovalButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(134)));
			Infragistics.Win.UltraWinToolbars.UltraToolbar TopMenuToolBar = (new Infragistics.Win.UltraWinToolbars.UltraToolbar(A.KA.L(228)));
			Infragistics.Win.UltraWinToolbars.ButtonTool SubmitButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(56)));
			Infragistics.Win.UltraWinToolbars.ButtonTool SaveChangesButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(16)));
			Infragistics.Win.UltraWinToolbars.ButtonTool CancelChangesButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(77)));
			Infragistics.Win.UltraWinToolbars.ButtonTool ToggleEditModeButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(98)));
			Infragistics.Win.UltraWinToolbars.ButtonTool DiscardChangesButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(1006)));
			Infragistics.Win.UltraWinToolbars.ButtonTool RefreshTreeButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(1013)));
			Infragistics.Win.UltraWinToolbars.ButtonTool QuickStampButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(1022)));
			Infragistics.Win.UltraWinToolbars.UltraToolbar InspectionToolbar = (new Infragistics.Win.UltraWinToolbars.UltraToolbar(A.KA.L(355)));
			Infragistics.Win.UltraWinToolbars.ButtonTool PassButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(213)));
			Infragistics.Win.UltraWinToolbars.ButtonTool RefreshTreeOldButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(1)));
			Infragistics.Win.Appearance appearance35 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance36 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.ButtonTool SubmitCheckInPopUpButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(111)));
			Infragistics.Win.Appearance appearance37 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance38 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance39 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.ButtonTool ToolButton10 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(77)));
			Infragistics.Win.Appearance appearance40 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance41 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.ButtonTool ToolButton7 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(159)));
			Infragistics.Win.Appearance appearance42 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance43 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.ButtonTool ToolButton11 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(186)));
			Infragistics.Win.Appearance appearance44 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance45 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.ButtonTool ToolButton12 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(134)));
			Infragistics.Win.Appearance appearance46 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance47 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.ButtonTool ToolButton6 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(1006)));
			Infragistics.Win.Appearance appearance48 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance49 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.ButtonTool ToolButton14 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(1022)));
			Infragistics.Win.Appearance appearance50 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance51 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.ButtonTool RefreshTreePopUpButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(1013)));
			Infragistics.Win.Appearance appearance52 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance53 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.ButtonTool ToggleEditModeButton1 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(98)));
			Infragistics.Win.Appearance appearance54 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance55 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.PopupMenuTool checkInPopMenuTool = (new Infragistics.Win.UltraWinToolbars.PopupMenuTool(A.KA.L(314)));
			Infragistics.Win.UltraWinToolbars.ButtonTool SubmitCheckInPopButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(56)));
			Infragistics.Win.UltraWinToolbars.ButtonTool ToggleEditModePopButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(98)));
			Infragistics.Win.UltraWinToolbars.ButtonTool SaveChangesPopButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(16)));
			Infragistics.Win.UltraWinToolbars.ButtonTool CancelChangesPopButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(77)));
			Infragistics.Win.UltraWinToolbars.ButtonTool CancelCheckOutPopButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(159)));
			Infragistics.Win.UltraWinToolbars.ButtonTool RejectApprovalPopButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(186)));
			Infragistics.Win.UltraWinToolbars.ButtonTool CancelApprovalPopButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(134)));
			Infragistics.Win.UltraWinToolbars.ButtonTool ToggleEditModePopButton1 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(16)));
			Infragistics.Win.Appearance appearance56 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance57 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.PopupMenuTool CheckInPopMenuTool = (new Infragistics.Win.UltraWinToolbars.PopupMenuTool(A.KA.L(366)));
			Infragistics.Win.UltraWinToolbars.ButtonTool SubmitCheckInPopButton1 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(56)));
			Infragistics.Win.UltraWinToolbars.ButtonTool ToggleEditModePopButton2 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(98)));
			Infragistics.Win.UltraWinToolbars.ButtonTool SaveChangesPopButton1 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(16)));
			Infragistics.Win.UltraWinToolbars.ButtonTool CancelChangesPopButton1 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(77)));
			Infragistics.Win.UltraWinToolbars.ButtonTool PassInspectionButton1 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(213)));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool InspectionToolbar1 = (new Infragistics.Win.UltraWinToolbars.PopupMenuTool(A.KA.L(258)));
			Infragistics.Win.UltraWinToolbars.ButtonTool FailInspectionButton1 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(56)));
			Infragistics.Win.UltraWinToolbars.ButtonTool SubmitCheckOutPopButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(16)));
			Infragistics.Win.UltraWinToolbars.ButtonTool ToggleEditModePopButton3 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(77)));
			Infragistics.Win.UltraWinToolbars.ButtonTool CancelCheckOutPopButton1 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(29)));
			Infragistics.Win.UltraWinToolbars.ButtonTool CancelCheckOutPopButton2 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(111)));
			Infragistics.Win.UltraWinToolbars.ButtonTool RemoveCheckOutOfAnotherUserButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(56)));
			Infragistics.Win.Appearance appearance58 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance59 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.ButtonTool PassInspectionRootButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(213)));
			Infragistics.Win.Appearance appearance60 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance61 = (new Infragistics.Win.Appearance());
			Infragistics.Win.UltraWinToolbars.PopupMenuTool InspectionPopMenuTool = (new Infragistics.Win.UltraWinToolbars.PopupMenuTool(A.KA.L(401)));
			Infragistics.Win.UltraWinToolbars.ButtonTool PassInspectionButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(56)));
			Infragistics.Win.UltraWinToolbars.ButtonTool FailInspectionButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(98)));
			Infragistics.Win.UltraWinToolbars.ButtonTool ToggleEditModePopButton4 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(16)));
			Infragistics.Win.UltraWinToolbars.ButtonTool SaveChangesPopButton2 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(77)));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool TreeManual = (new Infragistics.Win.UltraWinToolbars.PopupMenuTool(A.KA.L(1035)));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool TreeManualRightClickTool = (new Infragistics.Win.UltraWinToolbars.PopupMenuTool(A.KA.L(444)));
			Infragistics.Win.UltraWinToolbars.ButtonTool SaveChangesPopButton3 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(56)));
			Infragistics.Win.UltraWinToolbars.ButtonTool ToggleEditModePopButton5 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(98)));
			Infragistics.Win.UltraWinToolbars.ButtonTool CancelChangesPopButton2 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(16)));
			Infragistics.Win.UltraWinToolbars.ButtonTool RefreshTreePopButton1 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(77)));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool stampsPopMenuTool = (new Infragistics.Win.UltraWinToolbars.PopupMenuTool(A.KA.L(477)));
			Infragistics.Win.UltraWinToolbars.ButtonTool ApplyStampsButton = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(56)));
			Infragistics.Win.UltraWinToolbars.ButtonTool ToggleEditModePopButton6 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(16)));
			Infragistics.Win.UltraWinToolbars.ButtonTool CancelChangesPopButton3 = (new Infragistics.Win.UltraWinToolbars.ButtonTool(A.KA.L(29)));
			Infragistics.Win.Appearance appearance62 = (new Infragistics.Win.Appearance());
			Infragistics.Win.Appearance appearance63 = (new Infragistics.Win.Appearance());
			this.Tree = new Infragistics.Win.UltraWinTree.UltraTree();
			this.ToolbarDock = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.UltraToolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.rightDockingArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.leftDockingArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.lowerDockingArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			((System.ComponentModel.ISupportInitialize)(this.Tree)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.UltraToolbarsManager)).BeginInit();
			this.SuspendLayout();
			// 
			// Tree
			// 
			resources.ApplyResources(this.Tree, A.KA.L(1070));
			this.Tree.Name = A.KA.L(1070);
			_Override1.NodeDoubleClickAction = Infragistics.Win.UltraWinTree.NodeDoubleClickAction.ToggleExpansion;
			this.Tree.Override = _Override1;
            this.Tree.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.RaiseAfterSelect);
			this.Tree.AfterLabelEdit += new Infragistics.Win.UltraWinTree.AfterNodeChangedEventHandler(this.RaiseAfterLabelEdit);
			this.Tree.MouseDown += new System.Windows.Forms.MouseEventHandler(this.RaiseMouseDown);
			this.Tree.AfterCollapse += new Infragistics.Win.UltraWinTree.AfterNodeChangedEventHandler(this.Tree_AfterCollapse);
			this.Tree.AfterExpand += new Infragistics.Win.UltraWinTree.AfterNodeChangedEventHandler(this.Tree_AfterExpand);
			this.Tree.DoubleClick += new System.EventHandler(this.Tree_DoubleClick);
			this.Tree.AfterCheck += new AfterNodeChangedEventHandler(Node_Checked);
			// 
			// ToolbarDock
			// 
			this.ToolbarDock.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.ToolbarDock.BackColor = System.Drawing.Color.FromArgb(((int)158), ((int)190), ((int)245));
			this.ToolbarDock.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this.ToolbarDock.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this.ToolbarDock, A.KA.L(1087));
			this.ToolbarDock.Name = A.KA.L(1087);
			this.ToolbarDock.ToolbarsManager = this.UltraToolbarsManager;
			// 
			// UltraToolbarsManager
			// 
			this.UltraToolbarsManager.DesignerFlags = 1;
			this.UltraToolbarsManager.DockWithinContainer = this;
			this.UltraToolbarsManager.ImageSizeLarge = new System.Drawing.Size(24, 24);
			this.UltraToolbarsManager.LockToolbars = true;
			this.UltraToolbarsManager.MdiMergeable = false;
			optionSet1.AllowAllUp = false;
			this.UltraToolbarsManager.OptionSets.Add(optionSet1);
			this.UltraToolbarsManager.ShowFullMenusDelay = 0;
			this.UltraToolbarsManager.ShowShortcutsInToolTips = true;
			this.UltraToolbarsManager.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.Office2003;
			// 
			// CheckInTopMenuToolBar
			// 
			CheckInTopMenuToolBar.DockedColumn = 0;
			CheckInTopMenuToolBar.DockedRow = 0;
			CheckInTopMenuToolBar.IsStockToolbar = false;
			CheckInTopMenuToolBar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            SubmitCheckInButton});
			CheckInTopMenuToolBar.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			CheckInTopMenuToolBar.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.False;
			CheckInTopMenuToolBar.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.False;
			CheckInTopMenuToolBar.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.False;
			CheckInTopMenuToolBar.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.False;
			CheckInTopMenuToolBar.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			CheckInTopMenuToolBar.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			resources.ApplyResources(CheckInTopMenuToolBar, A.KA.L(1142));
			CheckInTopMenuToolBar.Visible = false;
			// 
			// CheckOutTopMenuToolBar
			// 
			CheckOutTopMenuToolBar.DockedColumn = 0;
			CheckOutTopMenuToolBar.DockedRow = 0;
			CheckOutTopMenuToolBar.IsStockToolbar = false;
			CheckOutTopMenuToolBar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            SubmitCheckOutButton,
            CancelCheckOutButton});
			CheckOutTopMenuToolBar.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			CheckOutTopMenuToolBar.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.False;
			CheckOutTopMenuToolBar.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.False;
			CheckOutTopMenuToolBar.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.False;
			CheckOutTopMenuToolBar.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.False;
			CheckOutTopMenuToolBar.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			CheckOutTopMenuToolBar.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			resources.ApplyResources(CheckOutTopMenuToolBar, A.KA.L(1169));
			// 
			// ApproveTopMenuBar
			// 
			ApproveTopMenuBar.DockedColumn = 1;
			ApproveTopMenuBar.DockedRow = 0;
			ApproveTopMenuBar.IsStockToolbar = false;
			ApproveTopMenuBar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            CommitApprovalsButton,
            RejectApprovalsButton,
            CancelApprovalButton});
			ApproveTopMenuBar.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			ApproveTopMenuBar.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.False;
			ApproveTopMenuBar.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.False;
			ApproveTopMenuBar.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.False;
			ApproveTopMenuBar.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.False;
			ApproveTopMenuBar.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			ApproveTopMenuBar.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			resources.ApplyResources(ApproveTopMenuBar, A.KA.L(1196));
			ApproveTopMenuBar.Visible = false;
			// 
			// TopMenuToolBar
			// 
			TopMenuToolBar.DockedColumn = 1;
			TopMenuToolBar.DockedRow = 0;
			TopMenuToolBar.IsStockToolbar = false;
			TopMenuToolBar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            SubmitButton,
            SaveChangesButton,
            CancelChangesButton,
            ToggleEditModeButton,
            DiscardChangesButton,
            RefreshTreeButton,
            QuickStampButton});
			TopMenuToolBar.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			TopMenuToolBar.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.False;
			TopMenuToolBar.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.False;
			TopMenuToolBar.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.False;
			TopMenuToolBar.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.False;
			TopMenuToolBar.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			TopMenuToolBar.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			resources.ApplyResources(TopMenuToolBar, A.KA.L(1223));
			TopMenuToolBar.Visible = false;
			// 
			// InspectionToolbar
			// 
			InspectionToolbar.DockedColumn = 0;
			InspectionToolbar.DockedRow = 0;
			InspectionToolbar.IsStockToolbar = false;
			InspectionToolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            PassButton});
			InspectionToolbar.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			InspectionToolbar.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.False;
			InspectionToolbar.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.False;
			InspectionToolbar.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.False;
			InspectionToolbar.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.False;
			InspectionToolbar.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			InspectionToolbar.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			resources.ApplyResources(InspectionToolbar, A.KA.L(1250));
			InspectionToolbar.Visible = false;
			// 
			// UltraToolbarsManager
			// 
			this.UltraToolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            CheckInTopMenuToolBar,
            CheckOutTopMenuToolBar,
            ApproveTopMenuBar,
            TopMenuToolBar,
            InspectionToolbar});
			// 
			// RefreshTreeOldButton
			// 
			appearance35.Image = resources.GetObject(A.KA.L(1277));
			resources.ApplyResources(appearance35.FontData, A.KA.L(1312));
			resources.ApplyResources(appearance35, A.KA.L(1353));
			appearance35.ForceApplyResources = A.KA.L(1376);
			RefreshTreeOldButton.SharedPropsInternal.AppearancesLarge.Appearance = appearance35;
			appearance36.Image = resources.GetObject(A.KA.L(1395));
			resources.ApplyResources(appearance36.FontData, A.KA.L(1430));
			resources.ApplyResources(appearance36, A.KA.L(1471));
			appearance36.ForceApplyResources = A.KA.L(1376);
			RefreshTreeOldButton.SharedPropsInternal.AppearancesSmall.Appearance = appearance36;
			resources.ApplyResources(RefreshTreeOldButton.SharedPropsInternal, A.KA.L(1494));
			RefreshTreeOldButton.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F5;
			RefreshTreeOldButton.ForceApplyResources = A.KA.L(1559);
			// 
			// SubmitCheckInPopUpButton
			// 
			appearance37.Image = resources.GetObject(A.KA.L(1598));
			resources.ApplyResources(appearance37.FontData, A.KA.L(1633));
			resources.ApplyResources(appearance37, A.KA.L(1674));
			appearance37.ForceApplyResources = A.KA.L(1376);
			SubmitCheckInPopUpButton.SharedPropsInternal.AppearancesLarge.Appearance = appearance37;
			appearance38.Image = resources.GetObject(A.KA.L(1697));
			resources.ApplyResources(appearance38.FontData, A.KA.L(1732));
			resources.ApplyResources(appearance38, A.KA.L(1773));
			appearance38.ForceApplyResources = A.KA.L(1376);
			SubmitCheckInPopUpButton.SharedPropsInternal.AppearancesSmall.Appearance = appearance38;
			appearance39.BackColorAlpha = Infragistics.Win.Alpha.Opaque;
			resources.ApplyResources(appearance39.FontData, A.KA.L(1796));
			resources.ApplyResources(appearance39, A.KA.L(1837));
			appearance39.ForceApplyResources = A.KA.L(1376);
			SubmitCheckInPopUpButton.SharedPropsInternal.AppearancesSmall.AppearanceOnToolbar = appearance39;
			resources.ApplyResources(SubmitCheckInPopUpButton.SharedPropsInternal, A.KA.L(1860));
			SubmitCheckInPopUpButton.ForceApplyResources = A.KA.L(1559);
			// 
			// ToolButton10
			// 
			appearance40.Image = resources.GetObject(A.KA.L(1925));
			resources.ApplyResources(appearance40.FontData, A.KA.L(1960));
			resources.ApplyResources(appearance40, A.KA.L(2001));
			appearance40.ForceApplyResources = A.KA.L(1376);
			ToolButton10.SharedPropsInternal.AppearancesLarge.Appearance = appearance40;
			appearance41.Image = resources.GetObject(A.KA.L(2024));
			resources.ApplyResources(appearance41.FontData, A.KA.L(2059));
			resources.ApplyResources(appearance41, A.KA.L(2100));
			appearance41.ForceApplyResources = A.KA.L(1376);
			ToolButton10.SharedPropsInternal.AppearancesSmall.Appearance = appearance41;
			resources.ApplyResources(ToolButton10.SharedPropsInternal, A.KA.L(2123));
			ToolButton10.SharedPropsInternal.Visible = false;
			ToolButton10.ForceApplyResources = A.KA.L(1559);
			// 
			// ToolButton7
			// 
			appearance42.Image = resources.GetObject(A.KA.L(2188));
			resources.ApplyResources(appearance42.FontData, A.KA.L(2223));
			resources.ApplyResources(appearance42, A.KA.L(2264));
			appearance42.ForceApplyResources = A.KA.L(1376);
			ToolButton7.SharedPropsInternal.AppearancesLarge.Appearance = appearance42;
			appearance43.Image = resources.GetObject(A.KA.L(2287));
			resources.ApplyResources(appearance43.FontData, A.KA.L(2322));
			resources.ApplyResources(appearance43, A.KA.L(2363));
			appearance43.ForceApplyResources = A.KA.L(1376);
			ToolButton7.SharedPropsInternal.AppearancesSmall.Appearance = appearance43;
			resources.ApplyResources(ToolButton7.SharedPropsInternal, A.KA.L(2386));
			ToolButton7.SharedPropsInternal.Visible = false;
			ToolButton7.ForceApplyResources = A.KA.L(1559);
			// 
			// ToolButton11
			// 
			appearance44.Image = resources.GetObject(A.KA.L(2451));
			resources.ApplyResources(appearance44.FontData, A.KA.L(2488));
			resources.ApplyResources(appearance44, A.KA.L(2531));
			appearance44.ForceApplyResources = A.KA.L(1376);
			ToolButton11.SharedPropsInternal.AppearancesLarge.Appearance = appearance44;
			appearance45.Image = resources.GetObject(A.KA.L(2556));
			resources.ApplyResources(appearance45.FontData, A.KA.L(2593));
			resources.ApplyResources(appearance45, A.KA.L(2636));
			appearance45.ForceApplyResources = A.KA.L(1376);
			ToolButton11.SharedPropsInternal.AppearancesSmall.Appearance = appearance45;
			resources.ApplyResources(ToolButton11.SharedPropsInternal, A.KA.L(2661));
			ToolButton11.SharedPropsInternal.Visible = false;
			ToolButton11.ForceApplyResources = A.KA.L(1559);
			// 
			// ToolButton12
			// 
			appearance46.Image = resources.GetObject(A.KA.L(2726));
			resources.ApplyResources(appearance46.FontData, A.KA.L(2763));
			resources.ApplyResources(appearance46, A.KA.L(2806));
			appearance46.ForceApplyResources = A.KA.L(1376);
			ToolButton12.SharedPropsInternal.AppearancesLarge.Appearance = appearance46;
			appearance47.Image = resources.GetObject(A.KA.L(2831));
			resources.ApplyResources(appearance47.FontData, A.KA.L(2868));
			resources.ApplyResources(appearance47, A.KA.L(2911));
			appearance47.ForceApplyResources = A.KA.L(1376);
			ToolButton12.SharedPropsInternal.AppearancesSmall.Appearance = appearance47;
			resources.ApplyResources(ToolButton12.SharedPropsInternal, A.KA.L(2936));
			ToolButton12.SharedPropsInternal.Visible = false;
			ToolButton12.ForceApplyResources = A.KA.L(1559);
			// 
			// ToolButton6
			// 
			appearance48.Image = resources.GetObject(A.KA.L(3001));
			resources.ApplyResources(appearance48.FontData, A.KA.L(3038));
			resources.ApplyResources(appearance48, A.KA.L(3081));
			appearance48.ForceApplyResources = A.KA.L(1376);
			ToolButton6.SharedPropsInternal.AppearancesLarge.Appearance = appearance48;
			appearance49.Image = resources.GetObject(A.KA.L(3106));
			resources.ApplyResources(appearance49.FontData, A.KA.L(3143));
			resources.ApplyResources(appearance49, A.KA.L(3186));
			appearance49.ForceApplyResources = A.KA.L(1376);
			ToolButton6.SharedPropsInternal.AppearancesSmall.Appearance = appearance49;
			resources.ApplyResources(ToolButton6.SharedPropsInternal, A.KA.L(3211));
			ToolButton6.SharedPropsInternal.Visible = false;
			ToolButton6.ForceApplyResources = A.KA.L(1559);
			// 
			// ToolButton14
			// 
			appearance50.Image = resources.GetObject(A.KA.L(3276));
			resources.ApplyResources(appearance50.FontData, A.KA.L(3313));
			resources.ApplyResources(appearance50, A.KA.L(3356));
			appearance50.ForceApplyResources = A.KA.L(1376);
			ToolButton14.SharedPropsInternal.AppearancesLarge.Appearance = appearance50;
			appearance51.Image = resources.GetObject(A.KA.L(3381));
			resources.ApplyResources(appearance51.FontData, A.KA.L(3418));
			resources.ApplyResources(appearance51, A.KA.L(3461));
			appearance51.ForceApplyResources = A.KA.L(1376);
			ToolButton14.SharedPropsInternal.AppearancesSmall.Appearance = appearance51;
			resources.ApplyResources(ToolButton14.SharedPropsInternal, A.KA.L(3486));
			ToolButton14.SharedPropsInternal.Visible = false;
			ToolButton14.ForceApplyResources = A.KA.L(1559);
			// 
			// RefreshTreePopUpButton
			// 
			appearance52.Image = resources.GetObject(A.KA.L(3551));
			resources.ApplyResources(appearance52.FontData, A.KA.L(3588));
			resources.ApplyResources(appearance52, A.KA.L(3631));
			appearance52.ForceApplyResources = A.KA.L(1376);
			RefreshTreePopUpButton.SharedPropsInternal.AppearancesLarge.Appearance = appearance52;
			appearance53.Image = resources.GetObject(A.KA.L(3656));
			resources.ApplyResources(appearance53.FontData, A.KA.L(3693));
			resources.ApplyResources(appearance53, A.KA.L(3736));
			appearance53.ForceApplyResources = A.KA.L(1376);
			RefreshTreePopUpButton.SharedPropsInternal.AppearancesSmall.Appearance = appearance53;
			resources.ApplyResources(RefreshTreePopUpButton.SharedPropsInternal, A.KA.L(3761));
			RefreshTreePopUpButton.SharedPropsInternal.Visible = false;
			RefreshTreePopUpButton.ForceApplyResources = A.KA.L(1559);
			// 
			// ToggleEditModeButton1
			// 
			appearance54.Image = resources.GetObject(A.KA.L(3826));
			resources.ApplyResources(appearance54.FontData, A.KA.L(3863));
			resources.ApplyResources(appearance54, A.KA.L(3906));
			appearance54.ForceApplyResources = A.KA.L(1376);
			ToggleEditModeButton1.SharedPropsInternal.AppearancesLarge.Appearance = appearance54;
			appearance55.Image = resources.GetObject(A.KA.L(3931));
			resources.ApplyResources(appearance55.FontData, A.KA.L(3968));
			resources.ApplyResources(appearance55, A.KA.L(4011));
			appearance55.ForceApplyResources = A.KA.L(1376);
			ToggleEditModeButton1.SharedPropsInternal.AppearancesSmall.Appearance = appearance55;
			resources.ApplyResources(ToggleEditModeButton1.SharedPropsInternal, A.KA.L(4036));
			ToggleEditModeButton1.SharedPropsInternal.Visible = false;
			ToggleEditModeButton1.ForceApplyResources = A.KA.L(1559);
			// 
			// checkInPopMenuTool
			// 
			CancelCheckOutPopButton.InstanceProps.IsFirstInGroup = true;
			checkInPopMenuTool.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            SubmitCheckInPopButton,
            ToggleEditModePopButton,
            SaveChangesPopButton,
            CancelChangesPopButton,
            CancelCheckOutPopButton,
            RejectApprovalPopButton,
            CancelApprovalPopButton});
			resources.ApplyResources(checkInPopMenuTool.SharedPropsInternal, A.KA.L(4101));
			checkInPopMenuTool.ForceApplyResources = A.KA.L(1559);
			// 
			// ToggleEditModePopButton1
			// 
			appearance56.Image = resources.GetObject(A.KA.L(4170));
			resources.ApplyResources(appearance56.FontData, A.KA.L(4207));
			resources.ApplyResources(appearance56, A.KA.L(4250));
			appearance56.ForceApplyResources = A.KA.L(1376);
			ToggleEditModePopButton1.SharedPropsInternal.AppearancesLarge.Appearance = appearance56;
			appearance57.Image = resources.GetObject(A.KA.L(4275));
			resources.ApplyResources(appearance57.FontData, A.KA.L(4312));
			resources.ApplyResources(appearance57, A.KA.L(4355));
			appearance57.ForceApplyResources = A.KA.L(1376);
			ToggleEditModePopButton1.SharedPropsInternal.AppearancesSmall.Appearance = appearance57;
			resources.ApplyResources(ToggleEditModePopButton1.SharedPropsInternal, A.KA.L(4380));
			ToggleEditModePopButton1.ForceApplyResources = A.KA.L(1559);
			// 
			// CheckInPopMenuTool
			// 
			PassInspectionButton1.InstanceProps.IsFirstInGroup = true;
			CheckInPopMenuTool.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            SubmitCheckInPopButton1,
            ToggleEditModePopButton2,
            SaveChangesPopButton1,
            CancelChangesPopButton1,
            PassInspectionButton1});
			resources.ApplyResources(CheckInPopMenuTool.SharedPropsInternal, A.KA.L(4445));
			CheckInPopMenuTool.ForceApplyResources = A.KA.L(1559);
			// 
			// InspectionToolbar1
			// 
			CancelCheckOutPopButton2.InstanceProps.IsFirstInGroup = true;
			InspectionToolbar1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            FailInspectionButton1,
            SubmitCheckOutPopButton,
            ToggleEditModePopButton3,
            CancelCheckOutPopButton1,
            CancelCheckOutPopButton2});
			resources.ApplyResources(InspectionToolbar1.SharedPropsInternal, A.KA.L(4514));
			InspectionToolbar1.ForceApplyResources = A.KA.L(1559);
			// 
			// RemoveCheckOutOfAnotherUserButton
			// 
			appearance58.Image = resources.GetObject(A.KA.L(4583));
			resources.ApplyResources(appearance58.FontData, A.KA.L(4620));
			resources.ApplyResources(appearance58, A.KA.L(4663));
			appearance58.ForceApplyResources = A.KA.L(1376);
			RemoveCheckOutOfAnotherUserButton.SharedPropsInternal.AppearancesLarge.Appearance = appearance58;
			appearance59.Image = resources.GetObject(A.KA.L(4688));
			resources.ApplyResources(appearance59.FontData, A.KA.L(4725));
			resources.ApplyResources(appearance59, A.KA.L(4768));
			appearance59.ForceApplyResources = A.KA.L(1376);
			RemoveCheckOutOfAnotherUserButton.SharedPropsInternal.AppearancesSmall.Appearance = appearance59;
			resources.ApplyResources(RemoveCheckOutOfAnotherUserButton.SharedPropsInternal, A.KA.L(4793));
			RemoveCheckOutOfAnotherUserButton.SharedPropsInternal.Visible = false;
			RemoveCheckOutOfAnotherUserButton.ForceApplyResources = A.KA.L(1559);
			// 
			// PassInspectionRootButton
			// 
			appearance60.Image = resources.GetObject(A.KA.L(4858));
			resources.ApplyResources(appearance60.FontData, A.KA.L(4895));
			resources.ApplyResources(appearance60, A.KA.L(4938));
			appearance60.ForceApplyResources = A.KA.L(1376);
			PassInspectionRootButton.SharedPropsInternal.AppearancesLarge.Appearance = appearance60;
			appearance61.Image = resources.GetObject(A.KA.L(4963));
			resources.ApplyResources(appearance61.FontData, A.KA.L(5000));
			resources.ApplyResources(appearance61, A.KA.L(5043));
			appearance61.ForceApplyResources = A.KA.L(1376);
			PassInspectionRootButton.SharedPropsInternal.AppearancesSmall.Appearance = appearance61;
			resources.ApplyResources(PassInspectionRootButton.SharedPropsInternal, A.KA.L(5068));
			PassInspectionRootButton.SharedPropsInternal.Visible = false;
			PassInspectionRootButton.ForceApplyResources = A.KA.L(1559);
			// 
			// InspectionPopMenuTool
			// 
			InspectionPopMenuTool.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            PassInspectionButton,
            FailInspectionButton,
            ToggleEditModePopButton4,
            SaveChangesPopButton2});
			resources.ApplyResources(InspectionPopMenuTool.SharedPropsInternal, A.KA.L(5133));
			InspectionPopMenuTool.ForceApplyResources = A.KA.L(1559);
			// 
			// TreeManual
			// 
			resources.ApplyResources(TreeManual.SharedPropsInternal, A.KA.L(5202));
			TreeManual.ForceApplyResources = A.KA.L(1559);
			// 
			// TreeManualRightClickTool
			// 
			resources.ApplyResources(TreeManualRightClickTool.SharedPropsInternal, A.KA.L(5271));
			TreeManualRightClickTool.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            SaveChangesPopButton3,
            ToggleEditModePopButton5,
            CancelChangesPopButton2,
            RefreshTreePopButton1});
			TreeManualRightClickTool.ForceApplyResources = A.KA.L(1559);
			// 
			// stampsPopMenuTool
			// 
			resources.ApplyResources(stampsPopMenuTool.SharedPropsInternal, A.KA.L(5340));
			stampsPopMenuTool.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ApplyStampsButton,
            ToggleEditModePopButton6});
			stampsPopMenuTool.ForceApplyResources = A.KA.L(1559);
			// 
			// CancelChangesPopButton3
			// 
			appearance62.Image = resources.GetObject(A.KA.L(5409));
			resources.ApplyResources(appearance62.FontData, A.KA.L(5446));
			resources.ApplyResources(appearance62, A.KA.L(5489));
			appearance62.ForceApplyResources = A.KA.L(1376);
			CancelChangesPopButton3.SharedPropsInternal.AppearancesLarge.Appearance = appearance62;
			appearance63.Image = resources.GetObject(A.KA.L(5514));
			resources.ApplyResources(appearance63.FontData, A.KA.L(5551));
			resources.ApplyResources(appearance63, A.KA.L(5594));
			appearance63.ForceApplyResources = A.KA.L(1376);
			CancelChangesPopButton3.SharedPropsInternal.AppearancesSmall.Appearance = appearance63;
			resources.ApplyResources(CancelChangesPopButton3.SharedPropsInternal, A.KA.L(5619));
			CancelChangesPopButton3.ForceApplyResources = A.KA.L(1559);
			// 
			// UltraToolbarsManager
			// 
			this.UltraToolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            RefreshTreeOldButton,
            SubmitCheckInPopUpButton,
            ToolButton10,
            ToolButton7,
            ToolButton11,
            ToolButton12,
            ToolButton6,
            ToolButton14,
            RefreshTreePopUpButton,
            ToggleEditModeButton1,
            checkInPopMenuTool,
            ToggleEditModePopButton1,
            CheckInPopMenuTool,
            InspectionToolbar1,
            RemoveCheckOutOfAnotherUserButton,
            PassInspectionRootButton,
            InspectionPopMenuTool,
            TreeManual,
            TreeManualRightClickTool,
            stampsPopMenuTool,
            CancelChangesPopButton3});
			this.UltraToolbarsManager.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
			this.UltraToolbarsManager.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.UltraToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.RaiseToolClick);
			// 
			// rightDockingArea
			// 
			this.rightDockingArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.rightDockingArea.BackColor = System.Drawing.Color.FromArgb(((int)158), ((int)190), ((int)245));
			this.rightDockingArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this.rightDockingArea.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this.rightDockingArea, A.KA.L(5684));
			this.rightDockingArea.Name = A.KA.L(5684);
			this.rightDockingArea.ToolbarsManager = this.UltraToolbarsManager;
			// 
			// leftDockingArea
			// 
			this.leftDockingArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.leftDockingArea.BackColor = System.Drawing.Color.FromArgb(((int)158), ((int)190), ((int)245));
			this.leftDockingArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this.leftDockingArea.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.leftDockingArea, A.KA.L(5741));
			this.leftDockingArea.Name = A.KA.L(5741);
			this.leftDockingArea.ToolbarsManager = this.UltraToolbarsManager;
			// 
			// lowerDockingArea
			// 
			this.lowerDockingArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.lowerDockingArea.BackColor = System.Drawing.Color.FromArgb(((int)158), ((int)190), ((int)245));
			this.lowerDockingArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this.lowerDockingArea.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this.lowerDockingArea, A.KA.L(5794));
			this.lowerDockingArea.Name = A.KA.L(5794);
			this.lowerDockingArea.ToolbarsManager = this.UltraToolbarsManager;
			// 
			// DocumentViewer
			// 
			this.AllowDrop = true;
			this.Controls.Add(this.Tree);
			this.Controls.Add(this.ToolbarDock);
			this.Controls.Add(this.rightDockingArea);
			this.Controls.Add(this.leftDockingArea);
			this.Controls.Add(this.lowerDockingArea);
			this.Name = A.KA.L(5853);
			resources.ApplyResources(this, A.KA.L(5882));
			this.Load += new System.EventHandler(this.DocumentViewer_Load);
			((System.ComponentModel.ISupportInitialize)(this.Tree)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.UltraToolbarsManager)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
