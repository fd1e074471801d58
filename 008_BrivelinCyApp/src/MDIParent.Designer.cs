using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinTabbedMdi;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCatalog;
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyApp
{
	/// <summary>
	/// The main window's components: the toolbars manager with the menu bar, the toolbars and the
	/// tools the click dispatch (ExecuteToolCommand) compares, the dock manager with the catalog
	/// pane, the tabbed MDI manager, the status bar and the undo and redo lists.
	/// </summary>
	public partial class MDIParent
	{
		#region Toolbar and tool keys

		// The constructor's lookups. The main and 3D toolbars meet ToolbarRemoveTool's and
		// ToolbarEnableTool's lookups through the same table (Str.Res); the rest stand in with
		// each member's own name. The modification toolbar (mModificationToolbar) and its category menu (cf) carry
		// the keys _bypass_this compares (MR.L(9112), MR.L(9137)), so its Str.Res(8111) lookup
		// (GraphicToolList, which no file passes) finds no toolbar.
		private static readonly string cTOOLBARNAME_MAIN = Str.Res(8094);
		private static readonly string cTOOLBARNAME_GRAPHIC = A.MR.L(9112);
		private static readonly string cTOOLBARNAME_3D = Str.Res(8124);
		private const string cTOOLBARNAME_MENU = "cTOOLBARNAME_MENU";
		private const string cTOOLBARNAME_WIZARD = "cTOOLBARNAME_WIZARD";
		private const string cTOOLBARNAME_VIEW_CONTROL = "cTOOLBARNAME_VIEW_CONTROL";
		private const string cTOOLBARNAME_APP_VIEW_CONTROL = "cTOOLBARNAME_APP_VIEW_CONTROL";
		private const string cTOOLBARNAME_PROPERTY = "cTOOLBARNAME_PROPERTY";
		private const string cTOOLBARNAME_RULE_MARKER = "cTOOLBARNAME_RULE_MARKER";
		private const string cTOOLBARNAME_INSIDE_FITTING = "cTOOLBARNAME_INSIDE_FITTING";
		private const string cTOOLBARNAME_SCHEMA_OPERATION = "cTOOLBARNAME_SCHEMA_OPERATION";
		private const string cTOOLBARNAME_DIMENSION = "cTOOLBARNAME_DIMENSION";
		private const string cTOOLBARNAME_PLUGIN_MENUS = "cTOOLBARNAME_PLUGIN_MENUS";
		private const string cTOOLBARNAME_STANDARD = "cTOOLBARNAME_STANDARD";
		private const string cTOOLNAME_SNAP_OBJECT = "cTOOLNAME_SNAP_OBJECT";
		private const string cTOOLNAME_SNAP_POPUP_MENU = "cTOOLNAME_SNAP_POPUP_MENU";
		private const string cTOOLNAME_PROP_COMBOBOX = "cTOOLNAME_PROP_COMBOBOX";
		private const string cTOOLNAME_SCHEMA_OPERATION_POPUP_MENU = "cTOOLNAME_SCHEMA_OPERATION_POPUP_MENU";
		private static readonly string cTOOLNAME_FOIL_MENU = A.MR.L(9137);
		private const string cTOOLNAME_SINGLE_VIEW = "cTOOLNAME_SINGLE_VIEW";

		// The keys UpdateUI keeps usable without a document: the tools ExecuteToolCommand
		// compares, through the same table.
		private static readonly string cidFile_New = A.MR.L(6048);
		private static readonly string cidFile_Open = A.MR.L(6039);
		private static readonly string cidFile_Exit = A.MR.L(6074);
		private static readonly string cidFile_RecentFiles = A.MR.L(6102);
		private static readonly string cidTools_Options = A.MR.L(6119);
		private static readonly string cidHelp_Content = A.MR.L(6142);
		private static readonly string cidHelp_Tips = A.MR.L(6165);
		private static readonly string cidHelp_About = A.MR.L(6201);
		private static readonly string cidView_Toolbars = A.MR.L(6083);
		private static readonly string cidTools_Reports = A.MR.L(9623);
		private static readonly string cidTools1_Catalog = A.MR.L(6239);
		// stand-in: keys no branch compares (each member its own name).
		private const string cidFile_NewFiles = "cidFile_NewFiles";
		private const string cidFile_Open_Mb = "cidFile_Open_Mb";
		private const string cidTools_TraceView = "cidTools_TraceView";
		private const string cidCatalog = "cidCatalog";
		private const string cidGui = "cidGui";

		#endregion Toolbar and tool keys

		#region Fields the other parts name

		// Toolbars
		private UltraToolbar mMenuToolbar;	// menu bar
		private UltraToolbar mViewControlToolbar;	// view control: grid, snap, line width, guides
		private UltraToolbar mAppViewControlToolbar;	// window
		private UltraToolbar mView3DToolbar;	// 3D view
		private UltraToolbar mCategoryToolsToolbar;	// tools of the selected category
		private UltraToolbar mMainToolbar;	// main: new, open, save, print, edit, zoom and the sub-tools
		private UltraToolbar mCategoriesToolbar;	// categories
		private UltraToolbar mModificationToolbar;	// modification tools: their category menu cf, then the tools
		private UltraToolbar mPlugInMenusToolbar;	// plug-in menus
		private StateButtonTool mSingleViewTool;	// single view
		private PopupMenuTool mCategoryChooser;	// category chooser
		private PopupMenuTool cf;	// modification categories
		private ComboBoxTool mViewPointsCombo;	// saved viewpoints

		// State
		private readonly ArrayList mShownSubTools = new ArrayList();		// sub-tools shown for the active tool
		private readonly ArrayList mShownPlugInTools = new ArrayList();		// plug-in main tools shown
		private readonly ArrayList mTemporaryHowButtons = new ArrayList();		// temporary how buttons (ButtonDescriptor)
		private readonly Hashtable mTabbedViewFormProps = new Hashtable();		// view form props while tabbed
		private readonly Hashtable mCategoriesById = new Hashtable();		// categories by id
		private readonly ArrayList mCustomViews = new ArrayList();		// custom views
		private readonly ArrayList mPlugInMenuBars = new ArrayList();		// plug-in menus (MenuBarData)
		// the tools ToolbarAddTool and MenuebarAddTool placed, by key (AddToolToCollection fills it)
		private readonly List<KeyValuePair<string, ToolsData>> _toolsEntriesByToolID = new List<KeyValuePair<string, ToolsData>>();
		private bool mToolTipEnabled;		// view option state (tool 9462)
		private bool mLoading;		// loading
		private bool mFirstLayoutDone;		// first layout done
		private string mParentKey = string.Empty;	// last guide or measure family

		// The names MDIParent.ClickBypass.cs's click handlers use: the modification category menu and its
		// toolbar (_bypass_this: the checked category's tools), the toolbar of the menu entry
		// handlers' popups (_menuEntryHandlers, whose popups are plug-in menus: the plug-in menus
		// toolbar; _bypass_this0 takes every click on that toolbar's own buttons, so it is not mCategoryToolsToolbar,
		// whose plug-in tools reach their handlers), and the plug-in entries they look up (filled
		// by no file).
		private PopupMenuTool m_popupMenuTool { get { return cf; } }
		private UltraToolbar m_ultraToolbarTools { get { return mPlugInMenusToolbar; } }
		private UltraToolbar m_ultraToolbarMenus { get { return mModificationToolbar; } }
		private readonly List<KeyValuePair<ToolBase, List<KeyValuePair<ToolBase, ToolsData>>>> _toolsHandlers = new List<KeyValuePair<ToolBase, List<KeyValuePair<ToolBase, ToolsData>>>>();
		private readonly List<FormExecutionV1> _menuEntryHandlers = new List<FormExecutionV1>();
		private Brivelin.CyCore.Collections.StringObjectDictionary m_contextMenus;
		private Brivelin.CyCore.Collections.StringObjectDictionary m_contextSelectMenus;
		private Brivelin.CyCore.Collections.StringObjectDictionary m_pluginsMenus;
		private Brivelin.CyCore.Collections.StringObjectDictionary m_pluginsToolButtons;
		// The plug-in entries AddPlugInMenuEntry adds under the file, analysis, interval, wizard and help
		// menus (made on the first entry of each).
		private Brivelin.CyCore.Collections.StringObjectDictionary mFilePlugInEntries;
		private Brivelin.CyCore.Collections.StringObjectDictionary mAnalysisPlugInEntries;
		private Brivelin.CyCore.Collections.StringObjectDictionary mIntervalPlugInEntries;
		private Brivelin.CyCore.Collections.StringObjectDictionary mWizardPlugInEntries;
		private Brivelin.CyCore.Collections.StringObjectDictionary mHelpPlugInEntries;	// the plug-ins' help entries

		#endregion Fields the other parts name

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			this.components = new Container();
			this.MainToolbarsManager = new UltraToolbarsManager(this.components);
			this.mDockManager = new UltraDockManager(this.components);
			this.mTabbedMdiManager = new UltraTabbedMdiManager(this.components);
			this.mStatusBar = new UltraStatusBar();
			this.mToolImageList = new ImageList(this.components);
			this.mCatalogImageList = new ImageList(this.components);
			this.mCatalog = new Catalog();
			this.mListBox1 = new ListBox();
			this.mTextBox1 = new TextBox();
			this.mGroupBox1 = new UltraGroupBox();
			this.mListBox2 = new ListBox();
			this.mTextBox2 = new TextBox();
			this.mGroupBox2 = new UltraGroupBox();
			((ISupportInitialize)this.MainToolbarsManager).BeginInit();
			((ISupportInitialize)this.mDockManager).BeginInit();
			((ISupportInitialize)this.mTabbedMdiManager).BeginInit();
			((ISupportInitialize)this.mCatalog).BeginInit();
			this.SuspendLayout();

			// image lists (the pictures are not in the sources: blank placeholders)
			this.mToolImageList.ColorDepth = ColorDepth.Depth32Bit;
			this.mToolImageList.ImageSize = new Size(16, 16);
			this.mCatalogImageList.ColorDepth = ColorDepth.Depth32Bit;
			this.mCatalogImageList.ImageSize = new Size(16, 16);

			// undo and redo lists, shown in the drop-downs of the undo and redo tools
			InitializeUndoRedoList(this.mGroupBox1, this.mListBox1, this.mTextBox1);
			InitializeUndoRedoList(this.mGroupBox2, this.mListBox2, this.mTextBox2);
			// opening a list preselects its first row; leaving it drops the selection
			this.mGroupBox1.VisibleChanged += new EventHandler(this.OnTabGroupActivate);
			this.mListBox1.Leave += new EventHandler(this.OnTabGroupDeactivate);
			this.mListBox1.MouseDown += new MouseEventHandler(this.OnMouseDown);
			this.mListBox1.MouseMove += new MouseEventHandler(this.OnMouseMove);
			this.mGroupBox2.VisibleChanged += new EventHandler(this.WaveWindowList_ValueChanged);
			this.mListBox2.Leave += new EventHandler(this.WaveWindowList_Leave);
			this.mListBox2.MouseUp += new MouseEventHandler(this.WaveWindowList_MouseUp);
			this.mListBox2.MouseMove += new MouseEventHandler(this.WaveWindowList_MouseMove);

			// toolbars manager
			this.MainToolbarsManager.DockWithinContainer = this;
			this.MainToolbarsManager.ImageListSmall = this.mToolImageList;
			this.MainToolbarsManager.ShowFullMenusDelay = 500;

			this.mMenuToolbar = NewToolbar(cTOOLBARNAME_MENU, 0);
			this.mMenuToolbar.IsMainMenuBar = true;
			UltraToolbar standard = NewToolbar(cTOOLBARNAME_STANDARD, 1);
			this.mMainToolbar = NewToolbar(cTOOLBARNAME_MAIN, 5);
			this.mViewControlToolbar = NewToolbar(cTOOLBARNAME_VIEW_CONTROL, 2);
			this.mView3DToolbar = NewToolbar(cTOOLBARNAME_3D, 2);
			this.mAppViewControlToolbar = NewToolbar(cTOOLBARNAME_APP_VIEW_CONTROL, 3);
			this.mCategoriesToolbar = NewToolbar(A.MR.L(9105), 3);
			this.mCategoryToolsToolbar = NewToolbar(A.MR.L(9061), 3);
			this.mModificationToolbar = NewToolbar(cTOOLBARNAME_GRAPHIC, 4);
			this.mPlugInMenusToolbar = NewToolbar(cTOOLBARNAME_PLUGIN_MENUS, 4);

			// File
			PopupMenuTool file = Popup(9215, this.mMenuToolbar);
			Add(file, Button(6048), Button(6039), Button(9242), Button(9262), Button(9251), Button(9275));
			Add(file, Button(9290), Button(11860));	// view as picture: a 2D view's bitmap, a 3D view's render (not on the 3D toolbar, which a 2D view disables)
			// the plug-ins' import entries go into this pop-up (AddPlugInMenuEntry looks it up by the same name)
			PopupMenuTool import = new PopupMenuTool(MyResources.GetString("MDIParent_Import"));
			import.SharedProps.Caption = ResourceHelper.GetString(import.Key);
			this.MainToolbarsManager.Tools.Add(import);
			Add(file, import);
			PopupMenuTool print = Popup(7732, null);
			Add(print, Button(9352), Button(9363));
			Add(file, print);
			ListTool recent = new ListTool(A.MR.L(6102));
			recent.SharedProps.Caption = ResourceHelper.GetString(A.MR.L(6102));
			recent.MaxItemsToDisplay = 10;
			this.MainToolbarsManager.Tools.Add(recent);
			Add(file, recent, Button(6055), Button(6074));

			// Edit
			PopupMenuTool edit = Popup(9327, this.mMenuToolbar);
			Add(edit, Button(6278), Button(6287), Button(9405), Button(9412), Button(9421), Button(9432));
			Button(9432).SharedProps.Shortcut = Shortcut.Del;	// the Delete key (ExecuteToolCommand's branch keeps it from docked panes)
			PopupMenuTool modify = Popup(7643, null);
			Add(modify, Button(6705), Button(6732), Button(6769), Button(6818), Button(6877), Button(6918),
				Button(6969), Button(7010), Button(7061), Button(7102), Button(7421), Button(7436));
			PopupMenuTool order = Popup(7879, null);
			Add(order, Button(7153), Button(7190), Button(7227), Button(7262), Button(7388));
			Add(edit, modify, order, Button(7301), Button(7326), Button(7355));

			// View
			PopupMenuTool viewMenu = Popup(9388, this.mMenuToolbar);
			PopupMenuTool zoom = Popup(9445, null);
			Add(zoom, Button(9496), Button(9513), Button(9526), Button(9541), Button(9556));
			Add(viewMenu, zoom, State(6083, true), State(9462, false), Button(9706), Button(9725), Button(9835),
				Button(10044), Button(12005));

			// Draw aids: measuring, guides, measures, sections, texts
			PopupMenuTool aids = Popup(9479, this.mMenuToolbar);
			PopupMenuTool guides = Popup(10148, null);
			Add(guides, State(10161, true), State(10180, false), State(10353, false), State(10399, false),
				State(10608, false), State(10732, false));
			PopupMenuTool measures = Popup(11037, null);
			Add(measures, State(11060, true), State(11095, false), State(11128, false), State(11165, false),
				State(11202, false));
			PopupMenuTool texts = Popup(8782, null);
			Add(texts, State(11689, true), State(11723, false));
			Add(aids, Button(10057), guides, measures, Button(9744), texts);

			// Extras: settings, visual settings, hatches, user configuration, language
			PopupMenuTool extras = Popup(9604, this.mMenuToolbar);
			PopupMenuTool cultures = new PopupMenuTool(A.MR.L(4660));
			cultures.SharedProps.Caption = ResourceHelper.GetString(A.MR.L(4660));
			this.MainToolbarsManager.Tools.Add(cultures);
			Add(extras, Button(6119), Button(9579), Button(9623), Button(6239), Button(9654), cultures);

			// 3D view: display modes, projection, lights, backgrounds, viewpoints, rendering
			PopupMenuTool display = Popup(5587, null);
			Add(display, State(5610, false), State(5627, false), State(5652, false), State(5685, false),
				State(5702, true));
			PopupMenuTool background = Popup(5779, null);
			Add(background, State(5808, false), State(5827, false), State(5852, true), State(5867, false),
				State(5890, false), State(5917, false));
			// one display mode and one background at a time: each group is an option set under its menu's key
			foreach (int id in new[] { 5610, 5627, 5652, 5685, 5702 }) State(id, false).OptionSetKey = display.Key;
			foreach (int id in new[] { 5808, 5827, 5852, 5867, 5890, 5917 }) State(id, false).OptionSetKey = background.Key;
			this.mViewPointsCombo = new ComboBoxTool(Util.CAMERA_VIEW_ID);
			this.mViewPointsCombo.SharedProps.Caption = ResourceHelper.GetString(Util.CAMERA_VIEW_ID);
			this.mViewPointsCombo.SharedProps.ToolTipText = ResourceHelper.GetString(Util.CAMERA_VIEW_ID);
			this.mViewPointsCombo.ValueList = new ValueList();
			this.MainToolbarsManager.Tools.Add(this.mViewPointsCombo);
			Add(this.mView3DToolbar, display, State(5731, false), State(5750, true), background, this.mViewPointsCombo, Button(11783),
				Button(11883), Button(11812), Button(11829), Button(11920), Button(11951), Button(11980));

			// Window
			PopupMenuTool window = Popup(9804, this.mMenuToolbar);
			Add(window, State(6020, false), Button(9878), Button(9921), Button(9954), Button(10001));
			Add(this.mAppViewControlToolbar, State(6020, false), Button(9921), Button(9954), Button(10001));
			// the tab-info toggle UpdateToolsVisibility enables for 2D views (keyed as it looks it up)
			StateButtonTool tabInfo = new StateButtonTool(Util.LocalSVRM(Util.TAB_INFO_ID));
			tabInfo.SharedProps.Caption = ResourceHelper.GetString(Util.TAB_INFO_ID);
			this.MainToolbarsManager.Tools.Add(tabInfo);
			Add(this.mAppViewControlToolbar, tabInfo);

			// Help
			PopupMenuTool help = Popup(6296, this.mMenuToolbar);
			Add(help, Button(6142), Button(6165), Button(6184), Button(6201));

			// the standard toolbar (new, open, save, print, edit, undo and redo lists, zoom), and the
			// main toolbar with the sub-tools it shows for the active tool (UpdateUI hides them all)
			PopupControlContainerTool undo = new PopupControlContainerTool(Util.LocalSVRM(Util.UNDO_BUTTON_ID));
			undo.SharedProps.Caption = ResourceHelper.GetString(Util.UNDO_BUTTON_ID);
			undo.Control = this.mGroupBox1;
			this.MainToolbarsManager.Tools.Add(undo);
			PopupControlContainerTool redo = new PopupControlContainerTool(A.MR.L(8508));
			redo.SharedProps.Caption = ResourceHelper.GetString(A.MR.L(8508));
			redo.Control = this.mGroupBox2;
			this.MainToolbarsManager.Tools.Add(redo);
			Add(standard, Button(6048), Button(6039), Button(9242), Button(9352), Button(6278), undo, Button(6287), redo,
				Button(9405), Button(9412), Button(9421), Button(9432), Button(9496), Button(9513), Button(9526),
				Button(9541), Button(9556), Button(6201));
			int[] subTools = { 7451, 9773, 10076, 10111, 10201, 10220, 10239, 10258, 10277, 10296, 10315, 10334,
				10372, 10422, 10453, 10484, 10515, 10546, 10577, 10633, 10666, 10699, 10755, 10778, 10801, 10824,
				10847, 10870, 10893, 10916, 10939, 10962, 10987, 11012, 11245, 11288, 11331, 11374, 11415, 11456,
				11497, 11542, 11587, 11638, 11706, 11750 };
			foreach (int id in subTools)
			{
				StateButtonTool subTool = State(id, false);
				this.mMainToolbar.Tools.AddTool(subTool.Key);
				this.mMainToolbar.Tools[subTool.Key].InstanceProps.Visible = DefaultableBoolean.False;
			}

			// view control
			Add(this.mViewControlToolbar, State(5954, false), State(5963, false), State(5972, false), State(5999, false));

			// categories, their chooser, the single-view tool and the foils
			this.mCategoryChooser = new PopupMenuTool(Util.LocalSVRM(Util.CATEGORY_ID));
			this.mCategoryChooser.SharedProps.Caption = ResourceHelper.GetString(Util.CATEGORY_ID);
			this.MainToolbarsManager.Tools.Add(this.mCategoryChooser);
			this.mSingleViewTool = new StateButtonTool(cTOOLNAME_SINGLE_VIEW);
			this.mSingleViewTool.SharedProps.Caption = ResourceHelper.GetString(cTOOLNAME_SINGLE_VIEW);
			this.MainToolbarsManager.Tools.Add(this.mSingleViewTool);
			this.cf = new PopupMenuTool(cTOOLNAME_FOIL_MENU);
			this.cf.SharedProps.Caption = ResourceHelper.GetString(cTOOLNAME_FOIL_MENU);
			this.MainToolbarsManager.Tools.Add(this.cf);
			Add(this.mCategoryToolsToolbar, this.mCategoryChooser);	// mCategoriesToolbar holds only the category tools (their keys are Guids, UpdateUI selects its first)
			Add(this.mModificationToolbar, this.cf);	// first on mModificationToolbar, which _HideLastItemThatInsterted2 keeps shown

			this.MainToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.OnToolbarToolClick);
			this.MainToolbarsManager.BeforeToolbarListDropdown += new BeforeToolbarListDropdownEventHandler(this.OnBeforeToolbarListDropdown);
			this.MainToolbarsManager.ToolValueChanged += new ToolEventHandler(this.OnToolbarListValueChanged);
			this.MainToolbarsManager.AfterToolCloseup += new ToolDropdownEventHandler(this.OnToolbarClosup);

			// dock manager with the catalog pane on the left
			this.mDockManager.DefaultPaneSettings.AllowClose = DefaultableBoolean.False;
			this.mDockManager.HostControl = this;
			this.mDockManager.ImageList = this.mCatalogImageList;	// the toolbox items' images (AddToolboxItem)
			this.mCatalog.Dock = DockStyle.Fill;
			this.mDockableControlPane = new DockableControlPane(this.mCatalog);
			this.mDockableControlPane.Text = ResourceHelper.GetString(A.MR.L(12929));
			DockAreaPane catalogArea = new DockAreaPane(DockedLocation.DockedLeft);
			catalogArea.Size = new Size(260, 600);
			catalogArea.Panes.Add(this.mDockableControlPane);
			this.mDockManager.DockAreas.Add(catalogArea);

			// tabbed MDI (off until its tool is checked)
			this.mTabbedMdiManager.MdiParent = this;
			this.mTabbedMdiManager.Enabled = false;

			// status bar
			this.mStatusBar.Dock = DockStyle.Bottom;
			this.mStatusBar.Size = new Size(1000, 23);
			CreateStatusPanels();

			// the toolbars' dock areas along the edges
			this._MDIParent_Toolbars_Dock_Area_Top = NewDockArea(DockedPosition.Top);
			this._MDIParent_Toolbars_Dock_Area_Bottom = NewDockArea(DockedPosition.Bottom);
			this._MDIParent_Toolbars_Dock_Area_Left = NewDockArea(DockedPosition.Left);
			this._MDIParent_Toolbars_Dock_Area_Right = NewDockArea(DockedPosition.Right);

			// form
			this.AutoScaleMode = AutoScaleMode.Font;
			this.ClientSize = new Size(1200, 850);
			this.IsMdiContainer = true;
			this.KeyPreview = true;
			this.Name = "MDIParent";
			this.StartPosition = FormStartPosition.WindowsDefaultBounds;
			this.Controls.Add(this.mStatusBar);
			this.Controls.Add(this._MDIParent_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._MDIParent_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._MDIParent_Toolbars_Dock_Area_Bottom);
			this.Controls.Add(this._MDIParent_Toolbars_Dock_Area_Top);
			this.Load += new EventHandler(this.HandleLoaded);
			this.Layout += new LayoutEventHandler(this.MDIParent_Layout);
			this.Closing += new CancelEventHandler(this.OnClosingMDIParent);
			this.MdiChildActivate += new EventHandler(this.UpdateToolsVisibility);

			((ISupportInitialize)this.MainToolbarsManager).EndInit();
			((ISupportInitialize)this.mDockManager).EndInit();
			((ISupportInitialize)this.mTabbedMdiManager).EndInit();
			((ISupportInitialize)this.mCatalog).EndInit();
			this.ResumeLayout(false);
		}

		#endregion Windows Form Designer generated code

		#region Helpers of InitializeComponent

		private UltraToolbarsDockArea NewDockArea(DockedPosition position)
		{
			UltraToolbarsDockArea area = new UltraToolbarsDockArea();
			area.DockedPosition = position;
			area.ToolbarsManager = this.MainToolbarsManager;
			return area;
		}

		private UltraToolbar NewToolbar(string key, int row)
		{
			UltraToolbar toolbar = new UltraToolbar(key);
			toolbar.Text = ResourceHelper.GetString(key);
			toolbar.DockedPosition = DockedPosition.Top;
			toolbar.DockedRow = row;
			this.MainToolbarsManager.Toolbars.Add(toolbar);
			return toolbar;
		}

		/// <summary>
		/// A button whose key and caption come through the table ExecuteToolCommand compares with;
		/// a tool already made for another menu or toolbar is shared.
		/// </summary>
		private ToolBase Button(int id)
		{
			string key = A.MR.L(id);
			ToolBase tool = this.MainToolbarsManager.Tools[key];
			if (tool == null)
			{
				tool = new ButtonTool(key);
				tool.SharedProps.Caption = ResourceHelper.GetString(key);
				this.MainToolbarsManager.Tools.Add(tool);
			}
			return tool;
		}

		private StateButtonTool State(int id, bool isChecked)
		{
			string key = A.MR.L(id);
			StateButtonTool tool = this.MainToolbarsManager.Tools[key] as StateButtonTool;
			if (tool == null)
			{
				tool = new StateButtonTool(key);
				tool.SharedProps.Caption = ResourceHelper.GetString(key);
				tool.Checked = isChecked;
				this.MainToolbarsManager.Tools.Add(tool);
			}
			return tool;
		}

		private PopupMenuTool Popup(int id, UltraToolbar toolbar)
		{
			PopupMenuTool menu = new PopupMenuTool(A.MR.L(id));
			menu.SharedProps.Caption = ResourceHelper.GetString(menu.Key);
			this.MainToolbarsManager.Tools.Add(menu);
			if (toolbar != null)
				toolbar.Tools.AddTool(menu.Key);
			return menu;
		}

		private static void Add(PopupMenuTool menu, params ToolBase[] tools)
		{
			foreach (ToolBase tool in tools)
				menu.Tools.AddTool(tool.Key);
		}

		private static void Add(UltraToolbar toolbar, params ToolBase[] tools)
		{
			foreach (ToolBase tool in tools)
				toolbar.Tools.AddTool(tool.Key);
		}

		private static void InitializeUndoRedoList(UltraGroupBox groupBox, ListBox list, TextBox label)
		{
			list.SelectionMode = SelectionMode.MultiSimple;
			list.Dock = DockStyle.Fill;
			label.ReadOnly = true;
			label.Dock = DockStyle.Bottom;
			groupBox.Size = new Size(220, 200);
			groupBox.Controls.Add(list);
			groupBox.Controls.Add(label);
		}

		#endregion Helpers of InitializeComponent
	}
}
