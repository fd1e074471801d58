#region Using directives

using System;
using System.ComponentModel;

#endregion

namespace Brivelin.DalraVel
{
    /// <summary>
    /// Drop CancelEventHandler
    /// </summary>
    /// <param name="e">The e.</param>
    public delegate void ApplicationClosingEventHandler(CancelEventArgs e);

    /// <summary>
    /// Drop MDIParentToolEventHandler
    /// </summary>
    /// <param name="args">The args.</param>
    public delegate void MDIParentToolEventHandler(MDIParentToolEventHandlerArgs args);

    /// <summary>
    /// Tells a handler which kind of tool notification it is receiving. The host decides which
    /// values it raises.
    /// </summary>
    public enum eMDIParentToolEventHandlerTyp
    {
        nothing,
        click,
        clicked,
        checkRoofDetailsVisible,
        toolIsDisnabled,
        // Named by the main program's toolbar events (008).
        TOOLUSED,
        MOUSEDOWN,
        MOUSEMOVE,
        MOUSEUP,
        // names of another version 010 uses
        ToolClick = click,
        // names of another version 024 uses
        IsVerticalToolbarVisibleAfterInitializeComponent,
        ShowTooltip_ForToolButton
    }

    /// <summary>
    /// Interface containing the required functions that are allowed 
    /// to be accessed by plugin assemblies
    /// </summary>
    public interface IPlugIn
    {
        #region Properties

        /// <summary>
        /// Gets the name.
        /// </summary>
        /// <value>The name.</value>
        string Name { get; }

        /// <summary>
        /// Gets the description.
        /// </summary>
        /// <value>The description.</value>
        string Description { get; }

        /// <summary>
        /// Gets the author.
        /// </summary>
        /// <value>The author.</value>
        string Author { get; }

        /// <summary>
        /// Gets the version.
        /// </summary>
        /// <value>The version.</value>
        string Version { get; }

        #endregion

        #region Public methods

        /// <summary>
        /// Initializes the plugin.
        /// </summary>
        /// <param name="plugInHost">The plug in host.</param>
        void Initialize(IPlugInHost plugInHost);

        /// <summary>
        /// Disposes this instance.
        /// </summary>
        void Dispose();

        #endregion
    }

    /// <summary>
    /// Interface containing the functions that plugIn assemblies are allowed to call
    /// </summary>
    public interface IPlugInHost
    {
        #region Events

        /// <summary>
        /// Occurs when application closing.
        /// </summary>
        event ApplicationClosingEventHandler ApplicationClosing;

        /// <summary>
        /// Raised with an MDIParentToolEventHandlerArgs that names the tool, the mouse button and
        /// the notification type. Handlers can return data through resultObject.
        /// </summary>
        event MDIParentToolEventHandler MDIParentTool;

        #endregion

        #region Public methods

        /// <summary>
        /// Categories the add tool data.
        /// </summary>
        /// <param name="categoryToolData">The category tool data.</param>
        void CategoryAddTools(Object categoryToolData);

        /// <summary>
        /// Categories the add tools. 
        /// </summary>
        /// <param name="categoryID">The category ID.</param>
        /// <param name="parentToolID">The parent tool ID.</param>
        /// <param name="toolImages">The tool images.</param>
        /// <param name="toolData">The tool data.</param>
        void CategoryAddTool(Guid categoryID, Guid parentToolID, Object toolImages, Object toolData);

        /// <summary>
        /// Menus the add entry.
        /// </summary>
        /// <param name="plugInMenuEntry">The plug in menu entry.</param>
        void MenuAddEntry(Object plugInMenuEntry);

        /// <summary>
        /// Modifications the toolbar add tool.
        /// </summary>
        /// <param name="categoryName">Name of the category.</param>
        /// <param name="categoryImageIndex">Index of the category image.</param>
        /// <param name="categoryImages">The category images.</param>
        /// <param name="tool">The tool.</param>
        void ModificationToolbarAddTool(string categoryName, int categoryImageIndex, Object categoryImages, Object tool);

        /// <summary>
        /// Adds a menu to the plugin menubar.
        /// </summary>
        /// <param name="menuID">The menu ID.</param>
        /// <param name="menuText">The menu text.</param>
        /// <param name="menuImage">The menu image.</param>
        void PlugInMenubarAddMenu(Guid menuID, string menuText, Object menuImage);

        /// <summary>
        /// Plugs the in menubar remove menu.
        /// </summary>
        /// <param name="menuID">The menu ID.</param>
        void PlugInMenubarRemoveMenu(Guid menuID);

        /// <summary>
        /// Adds the menu entries.
        /// </summary>
        /// <param name="menuID">The menu ID.</param>
        /// <param name="entryImages">The entry images.</param>
        /// <param name="menuEntryList">The menu entry list.</param>
        void PlugInMenubarAddMenuEntries(Guid menuID, Object entryImages, Object menuEntryList);

        /// <summary>
        /// Plugs the in menubar remove entry.
        /// </summary>
        /// <param name="menuID">The menu ID.</param>
        /// <param name="menuEntryID">The menu entry ID.</param>
        void PlugInMenubarRemoveEntry(Guid menuID, Guid menuEntryID);

        /// <summary>
        /// Plugs the in menubar enable entry.
        /// </summary>
        /// <param name="menuID">The menu ID.</param>
        /// <param name="menuEntryID">The menu entry ID.</param>
        /// <param name="enable">if set to <c>true</c> [enable].</param>
        void PlugInMenubarEnableEntry(Guid menuID, Guid menuEntryID, bool enable);

        /// <summary>
        /// Registers the base properties object.
        /// </summary>
        /// <param name="BaseProperties">The base properties.</param>
        void RegisterBasePropertiesObject(Object BaseProperties);

        /// <summary>
        /// Registers the base object type.
        /// </summary>
        /// <param name="category">The category.</param>
        /// <param name="baseObjectType">Type of the base object.</param>
        /// <param name="baseObjectName">Name of the base object.</param>
        void RegisterBaseObjectType(string category, Type baseObjectType, string baseObjectName);

        /// <summary>
        /// Registers a configuration category for the given add-in. The return type is object, so
        /// callers must know the concrete type the host hands back.
        /// </summary>
        Object RegisterConfigCategory(IPlugIn plugIn);

        /// <summary>
        /// Gets the help file path.
        /// </summary>
        /// <param name="fileName">Name of the file.</param>
        /// <returns></returns>
        string GetHelpFilePath(string fileName);

        /// <summary>
        /// Adds the project start categorie.
        /// </summary>
        /// <param name="projectStartCat"></param>
        void AddProjectStartCategorie(Object projectStartCat);

        /// <summary>
        /// Returns stored data for the add-in passed in. The contract does not say how the host
        /// identifies the add-in from that reference.
        /// </summary>
        string GetPluginDataString(IPlugIn currPlugin);

        #endregion
    }
}
