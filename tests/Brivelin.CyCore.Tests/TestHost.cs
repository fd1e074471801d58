/*
 * Stands in for the main window the core calls through IMDIParent: it hosts 2D views as MDI
 * children, keeps toolbar settings in a dictionary, counts tools added to toolbars and answers the
 * other toolbar, menu, toolbox and undo list calls with no-ops or null. CreateView builds a new
 * view the way the program does, registering its view manager, view window and view foil with the
 * document and activating it; RecreateView rebuilds a view for a stored foil without showing it.
 * TestView is the child window, whose view map comes from the 2D view manager it was made with.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Printing;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Views;

namespace Brivelin.CyCore.Tests
{
    /// <summary>
    /// The main window's part the core calls: an MDI form whose 2D views are made as the program makes them (a 2D
    /// view with its BView2D and View2DProperties), so the view a tool starts in is the active MDI child; toolbar
    /// and menu calls are taken and not shown.
    /// </summary>
    public class TestHost : Form, IMDIParent
    {
        /// <summary>
        /// The MDI container flag lets TestView windows be its children; the window stays out of
        /// the taskbar.
        /// </summary>
        public TestHost()
        {
            IsMdiContainer = true;
            ClientSize = new Size(1000, 800);
            ShowInTaskbar = false;
        }

        public string StatusText { get; set; }
        public string StatusCoord { get; set; }
        /// <summary>
        /// Get-only and never set, so these always return null and false.
        /// </summary>
        public PrintDocument PrintDocument { get; }
        public bool IsApplicationClosing { get; }
        public UltraToolbarsManager MDIToolBarManager { get; set; }
        /// <summary>The toolbar setting of each tool (by key) that the main window's setting manager knows.</summary>
        public readonly System.Collections.Generic.Dictionary<string, eToolBarSetting> ToolbarSettings = new System.Collections.Generic.Dictionary<string, eToolBarSetting>();
        public void UpdateUI() { }
        public void UpdateDocumentUI() { }
        public void UpdateTitleBar() { }
        public void AddToolboxItem(ToolboxItemData itemData) { }
        public void ActivateToolboxItem(Control control) { }
        public void RemoveToolboxItem(Control control) { }
        public void CategoryAddTools(CategoryToolsData categoryToolData) { }
        public void CategoryAddTool(Guid categoryID, Guid parentToolID, ImageList toolImages, ToolsData toolData) { }
        public void CategoryEnableTool(Guid guid, bool enable) { }
        public void CategoryVisibleTool(Guid guid, bool visible) { }
        public void CategoryVisibleTool(string toolKey, bool visible) { }
        public object CategoryGetToolObject(Guid guid) { return null; }
        public void MainToolbarsManager_ActivatePluginTools(object toolObj) { }
        public void AddTemporaryHowButton(ButtonDescriptor buttonDescriptor) { }
        public void RemoveTemporaryHowButton(Guid guid) { }
        public void UpdateModificationHowButtons(bool updateToolbarsManager) { }
        public void SetSelectionMode(bool updateToolbarsManager) { }
        public void AddPlugInMenuEntry(PlugInMenuEntry menuEntry) { }
        public void ModificationToolbarAddTool(string categoryName, int categoryImageIndex, ImageList categoryImages, ToolsData tool) { }
        public void ModificationToolbarSelectCategory(string categoryName) { }
        /// <summary>
        /// Only adding to a toolbar is counted, in ToolCount; menubar additions are not.
        /// </summary>
        public void ToolbarAddTool(ApplicationToolbars toolBar, Image toolImage, ToolsData toolDescriptor, int position) { ToolCount++; }
        public void MenuebarAddTool(ApplicationMenubarEntry menubar, Image toolImage, ToolsData toolDescriptor, int position) { }
        public void ToolbarRemoveTool(ApplicationToolbars toolBar, Guid toolGuid) { }
        public void ToolbarEnableTool(ApplicationToolbars toolBar, Guid toolGuid, bool enable) { }
        /// <summary>
        /// Answers from ToolbarSettings, so a test decides a tool's setting by putting its key
        /// there; an unknown key returns false and sets setting to its default.
        /// </summary>
        public bool FindToolInToolbarSettingMan(ToolBase tb, ref eToolBarSetting setting) { return ToolbarSettings.TryGetValue(tb.Key, out setting); }
        public void ShowCatalogPage() { }
        public void PlugInMenubarAddMenu(Guid menuID, string menuText, Image menuImage) { }
        public void PlugInMenubarRemoveMenu(Guid menuID) { }
        public void PlugInMenubarAddMenuEntries(Guid menuID, ImageList entryImages, MenuEntryList menuEntryList) { }
        public void PlugInMenubarRemoveEntry(Guid menuID, Guid menuEntryID) { }
        public void PlugInMenubarEnableEntry(Guid menuID, Guid menuEntryID, bool enable) { }
        public void AddCustomView(CyBaseChild childView) { }
        public void RemoveCustomView(CyBaseChild childView) { }
        public void ActivateToolboxItemDocViewer() { }
        public void AddToUndoListBox(string undoText) { }
        public void AddToRedoListBox(string redoText) { }
        public void RemoveFromUndoListBox(int index) { }
        public void RemoveFromRedoListBox(int index) { }
        public void ClearUndoListBox() { }
        public void ClearRedoListBox() { }
        public void EnableUndoButton(bool enabled) { }
        public void EnableRedoButton(bool enabled) { }

        /// <summary>
        /// Grows by one for each ToolbarAddTool call and is never reset here.
        /// </summary>
        public int ToolCount;

        public IView CreateView(Document document, ViewMan viewMan, BFoil activeFoil, bool fullscreen)
        {
            ViewMan2D viewMan2D = viewMan as ViewMan2D;
            // Only 2D view managers with a document and an active foil get a view; any other call
            // returns null and creates nothing.
            if (document == null || viewMan2D == null || activeFoil == null)
                return null;
            TestView child = new TestView(document, viewMan2D, Guid.NewGuid()) { MdiParent = this };
            // The view's properties are a list holding one View2DProperties, named after the
            // window and given the manager's scale; the section flag comes from whether the
            // manager is a ViewManSection.
            BasePropertiesCollList props = new BasePropertiesCollList(null, 0);
            View2DProperties properties2d = new View2DProperties(viewMan is ViewManSection);
            properties2d.ObjectName = child.ViewName;
            properties2d.Scale = viewMan2D.Scale;
            props.Add(properties2d);
            // The view foil's working plane is built from the active foil's working plane.
            BView2D view = new BView2D(child, document, child.ViewName, new WorkingPlane(activeFoil.WorkingPlane), props);
            // The view map's foils are set before InsertAllObjects runs and before the manager,
            // window and foil are registered with the document.
            child.ViewMap.ActiveFoil = activeFoil;
            child.ViewMap.ViewFoil = view;
            viewMan.InsertAllObjects();
            document.AddViewMan(viewMan);
            document.Views.Add(child);
            document.AddFoil(view, true);
            // Showing and activating makes this the active MDI child, the view a tool starts in.
            child.Show();
            child.Activate();
            return child;
        }

        /// <summary>
        /// Rebuilds a view for stored data: it keeps the stored GUID, applies stored form
        /// properties when present, and looks up the active foil by GUID, leaving it null when the
        /// object found is not a BFoil.
        /// </summary>
        public IView RecreateView(Document document, ViewMan viewMan, Guid viewGuid, CyFormProps formProps, Guid activeFoilGuid, BView viewFoil)
        {
            ViewMan2D viewMan2D = viewMan as ViewMan2D;
            if (document == null || viewMan2D == null || viewFoil == null)
                return null;
            TestView child = new TestView(document, viewMan2D, viewGuid) { MdiParent = this };
            if (formProps != null)
                child.FormProps.FormProps = formProps;
            BFoil actFoil = document.FindBaseObjectByGuid(activeFoilGuid) as BFoil;
            child.ViewMap.ActiveFoil = actFoil;
            child.ViewMap.ViewFoil = viewFoil;
            // Unlike CreateView, nothing is shown, activated or registered beyond adding the
            // window to the document's views.
            document.Views.Add(child);
            return child;
        }

        public void CloseView(IView view)
        {
            // Closing is handed to the application's MDI-child-closed handler; the window itself
            // is not closed here.
            Application.OnMdiChildClosed(view);
        }
    }

    /// <summary>A 2D view window.</summary>
    public class TestView : Form, IView
    {
        private readonly Guid viewGuid;
        private readonly Document document;
        private readonly IViewMap viewMap;
        private readonly CyPersistFormProps formProps;

        public TestView(Document document, ViewMan2D viewMan, Guid viewGuid)
        {
            this.document = document;
            this.viewGuid = viewGuid;
            ClientSize = new Size(800, 600);
            ViewName = "View";
            formProps = new CyPersistFormProps(this, CyPersistFormProps.PersistType.AllProps, null, Rectangle.Empty);
            // The view map is created last, after size, name and form properties are set, by the
            // 2D view manager passed in.
            viewMap = viewMan.CreateViewMap(this);
        }

        public Guid ViewGuid { get { return viewGuid; } }
        public bool IsGraphicView { get { return true; } }
        public Document Document { get { return document; } }
        public BFoil ActiveFoil { get { return viewMap.ActiveFoil; } }
        public IViewMap ViewMap { get { return viewMap; } }
        public string ViewName { get; set; }
        public ICyPersistFormProps FormProps { get { return formProps; } }
        /// <summary>
        /// No timer and no hook: FormTimer is always null and setting ViewMapHook is ignored.
        /// </summary>
        public Timer FormTimer { get { return null; } }
        public ViewMapHookDelegate ViewMapHook { set { } }
    }
}
