/*
 * Handles the main MDI window's toolbar, startup, layout, closing and undo-popup events, and wraps
 * the document commands of the document manager. Most toolbar handlers bracket their work with
 * BeginUpdate/EndUpdate on MainToolbarsManager, and the click and plug-in handlers also suspend
 * the AfterToolCloseup event. A click is routed by the key of the toolbar that hosts the tool,
 * mirrored onto a companion toolbar, and followed by a tab-group header refresh. HandleLoaded runs
 * the startup sequence with mLoading set, so MDIParent_Layout waits until it ends; the first
 * layout after that closes the splash screen and reports plug-in problems. BeginTabMode shares
 * mTabbedViewFormProps between its two branches: entering tab mode saves each child's form
 * properties, and leaving restores and then clears them.
 */
using System;
using System.IO;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyGUI;
using Brivelin.CyDocMan;
using Brivelin.CyDocMan.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Licensing;
using Brivelin.CyGUI.Base;
using UltraWinToolbars = Infragistics.Win.UltraWinToolbars;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.CyApp
{
    public partial class MDIParent : Form, IMDIParent
    {
        #region EcapsulatedWindowsFormsDesignerCode

        /// <summary>
        /// Mirrors a plug-in tool activation onto the category and platform toolbars through
        /// ExecuteItemClick, then toggles the tab groups for the tool as a left-button action.
        /// Failures are logged, not thrown, and the finally block closes the update bracket.
        /// </summary>
        public void MainToolbarsManager_ActivatePluginTools(object toolObj)
        {
            // lockState records that the update bracket was entered. It stays false when toolObj
            // is not a ToolBase, so that early return leaves AfterToolCloseup and the update state
            // untouched.
            bool lockState = false;
            try
            {
                UltraWinToolbars.ToolBase tool = toolObj as UltraWinToolbars.ToolBase;
                if (tool == null)
                {
                    return;
                }

                lockState = true;

                // BeginUpdate is called only when no update is already running; finally calls
                // EndUpdate whenever IsUpdating is true.
                if (MainToolbarsManager.IsUpdating == false)
                    MainToolbarsManager.BeginUpdate();

                // AfterToolCloseup stays off while the tools are changed and is switched back on
                // in finally, so these changes raise no closeup events here.
                MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.AfterToolCloseup, false);

                // A category-toolbar activation is mirrored onto mCategoryToolsToolbar, and the tool's small image
                // and caption are copied to mCategoryChooser.
                UltraWinToolbars.UltraToolbar owningToolbar = mCategoriesToolbar;
                if (owningToolbar != null)
                {
                    // The case is picked by the key of the mCategoriesToolbar field itself, not by
                    // the toolbar the tool sits on, so the mirror runs on every call while that
                    // field's key is "uToolbarCategory".
                    switch (owningToolbar.Key)
                    {
                        case "uToolbarCategory":
                            ExecuteItemClick(tool, owningToolbar, false);
                            ExecuteItemClick(tool, mCategoryToolsToolbar, false);

                            //copy all the elements that we're interested in
                            mCategoryChooser.SharedProps.AppearancesSmall.Appearance.Image = tool.SharedProps.AppearancesSmall.Appearance.Image;
                            mCategoryChooser.SharedProps.Caption = tool.SharedProps.Caption;

                            ShowTabGroupHeaders();
                            break;
                        default:
                            break;
                    }
                }

                // A platform-toolbar activation is mirrored onto mModificationToolbar. The key tests are exact
                // string matches on the toolbar keys.
                owningToolbar = mCategoryToolsToolbar;
                if (owningToolbar != null)
                {
                    // As with the block above, the field's own key decides, so both blocks can run
                    // in a single call.
                    switch (owningToolbar.Key)
                    {
                        case "uToolbarPlatform":
                            ExecuteItemClick(tool, owningToolbar, false);
                            ExecuteItemClick(tool, mModificationToolbar, false);
                            ShowTabGroupHeaders();
                            break;
                        default:
                            break;
                    }
                }

                // Runs after both switches, whether or not either one matched.
                TabGroupsShowHideToggle(tool, MouseButtons.Left);
            }
            catch (Exception ex)
            {
                // The localized toolbar error message and the exception text are logged; the
                // caller sees no error.
                Logging.Log(this, Util.LocalSVRM(Util.TOOLBAR_ERROR_MESSAGE_ID), ex.Message, LoggingType.Error);
            }
            finally
            {
                if (lockState == true)
                {
                    MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.AfterToolCloseup, true);
                    if (MainToolbarsManager.IsUpdating == true)
                        MainToolbarsManager.EndUpdate();
                }
            }
        }

        /// <summary>
        /// Handles a tool click. It updates the tab-info toggle state, finds the toolbar hosting
        /// the tool (climbing out of nested menus when needed), dispatches on that toolbar's key,
        /// then toggles tab groups. The work is bracketed by BeginUpdate/EndUpdate with
        /// AfterToolCloseup suspended.
        /// </summary>
        private void OnToolbarClick(object sender, UltraWinToolbars.ToolClickEventArgs e)
        {
            // keep track of where the tool is hosted in case it was accessed as a sub-item
            if (e.Tool == null)
                return;
            // Clicks on the CATEGORY_ID tool return here, before the update bracket; that key is
            // acted on in OnBeforeToolbarListDropdown.
            if (e.Tool.Key == Util.LocalSVRM(Util.CATEGORY_ID))
            {
                return;
            }
            try
            {
                if (MainToolbarsManager.IsUpdating == false)
                    MainToolbarsManager.BeginUpdate();

                MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.AfterToolCloseup, false);

                // The tab-info tool acts like a radio button. Every state button on mCategoryToolsToolbar is
                // unchecked, the headers are refreshed, then only the clicked tool is checked.
                if (e.Tool.Key == Util.LocalSVRM(Util.TAB_INFO_ID))
                {
                    // MultiTabInfoOff runs before the buttons are reset, so the radio-style
                    // sequence starts from tab info turned off.
                    MultiTabInfoOff();

                    foreach (UltraWinToolbars.ToolBase tool in ((UltraWinToolbars.ToolsCollectionBase)mCategoryToolsToolbar.Tools))
                    {
                        UltraWinToolbars.StateButtonTool button_tool5 = tool as UltraWinToolbars.StateButtonTool;
                        if (button_tool5 != null)
                            button_tool5.Checked = false;
                    }

                    ShowTabGroupHeaders();

                    UltraWinToolbars.StateButtonTool state_button_tool = e.Tool as UltraWinToolbars.StateButtonTool;
                    if (state_button_tool != null)
                        state_button_tool.Checked = true;
                }
                else if (e.Tool.Key != Util.LocalSVRM(Util.HIDE_DEFAULT_TAB_INFO_ID)
                    && e.Tool.Key != Util.LocalSVRM(Util.SHOW_DEFAULT_TAB_INFO_ID))
                {
                    // turn the hide tab info button to off
                    UltraWinToolbars.StateButtonTool hide_tabinfo_tool
                        = mAppViewControlToolbar.Tools[Util.LocalSVRM(Util.TAB_INFO_ID)] as UltraWinToolbars.StateButtonTool;
                    if (hide_tabinfo_tool != null)
                    {
                        if (hide_tabinfo_tool.Checked == true)
                            hide_tabinfo_tool.Checked = false;
                    }
                }

                UltraWinToolbars.ToolBase tool1 = e.Tool as UltraWinToolbars.ToolBase;
                // OwningToolbar is null for a tool hosted inside a menu, which is handled by the
                // menu walk below.
                UltraWinToolbars.UltraToolbar ultra_tool_bar = tool1.OwningToolbar;
                if (ultra_tool_bar == null)
                {
                    if (tool1.OwnerIsMenu == true)
                    {
                        UltraWinToolbars.ToolBase owning_menu = tool1;

                        // The empty-bodied loop climbs OwningMenu until it reaches a menu that is
                        // not itself inside a menu, or runs out. For example, a tool in a submenu
                        // of a toolbar popup goes from the tool to the submenu (owner is a menu,
                        // keep going) to the popup (owner is not a menu, stop), and the popup's
                        // OwningToolbar is used.
                        while (((owning_menu = owning_menu.OwningMenu) != null)
                            && (owning_menu.OwnerIsMenu == true));

                        // If the chain ends in null, ultra_tool_bar stays null, so no case runs,
                        // but the tab-group toggle below still runs.
                        if (owning_menu != null)
                            ultra_tool_bar = owning_menu.OwningToolbar;
                    }
                }

                if (ultra_tool_bar != null)
                {
                    // Keys are matched exactly; a toolbar with any other key gets no item handling
                    // here.
                    switch (ultra_tool_bar.Key)
                    {
                        case "uToolbarPlatform":
                            ExecuteItemClick(tool1, ultra_tool_bar, false);
                            ExecuteItemClick(tool1, mModificationToolbar, false);
                            ShowTabGroupHeaders();
                            break;

                        case "uToolbarPlugins":
                            // Plug-in tools pass true as the last ExecuteItemClick argument,
                            // unlike every other call in this method.
                            ExecuteItemClick(tool1, ultra_tool_bar, true);

                            // execute plugin click
                            foreach (Object obj in mTemporaryHowButtons)
                            {
                                ButtonDescriptor bd = obj as ButtonDescriptor;
                                if (bd != null)
                                {
                                    if (bd.ButtonGuid.ToString() == tool1.Key)
                                    {
                                        if (bd.ClickHandler != null)
                                            bd.ClickHandler(bd.ButtonGuid, null);
                                        return;
                                    }
                                }
                            }
                            break;

                        case "uToolbarCategory":
                            ExecuteItemClick(tool1, ultra_tool_bar, false);
                            ExecuteItemClick(tool1, mCategoryToolsToolbar, false);

                            //copy all the elements that we're interested in
                            mCategoryChooser.SharedProps.AppearancesSmall.Appearance.Image = tool1.SharedProps.AppearancesSmall.Appearance.Image;
                            mCategoryChooser.SharedProps.Caption = tool1.SharedProps.Caption;

                            ShowTabGroupHeaders();
                            break;

                        case "uToolbarFoil":
                            ExecuteItemClick(tool1, ultra_tool_bar, false);
                            ExecuteItemClick(tool1, mCategoryToolsToolbar, false);

                            ShowTabGroupHeaders();

                            // A foil tool clicked from the cf menu also calls FireToolClick; the
                            // same tool reached any other way does not.
                            if (tool1.OwnerIsMenu)
                            {
                                if (tool1.Owner == cf)
                                    FireToolClick();
                            }
                            break;
                    }
                }

                TabGroupsShowHideToggle(e.Tool, MouseButtons.Left);
            }
            catch (Exception err)
            {
                Logging.Log(this, Util.LocalSVRM(Util.TOOLBAR_ERROR_MESSAGE_ID),
                    err.Message, LoggingType.Error);
            }
            finally
            {
                // No lock flag is needed here because both early returns come before the try.
                // Every path into finally has passed the BeginUpdate check.
                MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.AfterToolCloseup, true);
                if (MainToolbarsManager.IsUpdating == true)
                    MainToolbarsManager.EndUpdate();
            }
        }

        private void OnToolbarClosup(object sender, ToolEventArgs e) { }

        /// <summary>
        /// Runs before a toolbar list drops down. Whenever a tool is active, it cancels the
        /// built-in dropdown. For the category chooser it runs the right-click handler of the
        /// checked category; for any other tool it toggles tab groups as a right-button action.
        /// </summary>
        private void OnBeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
        {
            UltraToolbarsManager toolbarsManager = sender as UltraToolbarsManager;
            if (toolbarsManager != null && toolbarsManager.ActiveTool != null)
            {
                // There is no catch here: an exception propagates to the caller after finally ends
                // the update.
                try
                {
                    if (MainToolbarsManager.IsUpdating == false)
                        MainToolbarsManager.BeginUpdate();

                    // Cancel is set before either branch, so the standard list stays closed even
                    // when the category search finds nothing.
                    e.Cancel = true;

                    if (toolbarsManager.ActiveTool.Key == Util.LocalSVRM(Util.CATEGORY_ID))
                    {
                        UltraWinToolbars.PopupMenuTool popup_menu = toolbarsManager.ActiveTool as PopupMenuTool;
                        if (popup_menu != null)
                        {
                            foreach (UltraWinToolbars.ToolBase tool in ((UltraWinToolbars.ToolsCollectionBase)popup_menu.Tools))
                            {
                                UltraWinToolbars.StateButtonTool category_tool = tool as UltraWinToolbars.StateButtonTool;
                                if (category_tool != null)
                                {
                                    // Only checked state buttons are examined. A key that is not a
                                    // GUID is logged and skipped, and a checked tool with no
                                    // CategoryToolsData entry is passed over. The first category
                                    // with data ends the search: it invokes the handler and
                                    // returns, or it breaks with nothing invoked when the handler
                                    // is null.
                                    if (category_tool.Checked == true)
                                    {
                                        Guid categoryGuid;
                                        try
                                        {
                                            categoryGuid = new Guid(category_tool.Key);
                                        }
                                        catch (Exception ex)
                                        {
                                            Logging.Log(this, "Invalid category tool key", ex.Message, LoggingType.Error);
                                            continue;
                                        }

                                        CategoryToolsData toolsData = mCategoriesById[categoryGuid] as CategoryToolsData;
                                        if (toolsData != null)
                                        {
                                            if (toolsData.CategoryToolRightClickHandler == null)
                                                break;

                                            // The handler gets the active child cast to IView
                                            // (null when it is not one), Guid.Empty, the category
                                            // data and a null ToolsData.
                                            InvokeCategoryToolHandler(toolsData.CategoryToolRightClickHandler,
                                                ActiveMdiChild as IView, Guid.Empty, toolsData, (ToolsData)null);
                                            return;
                                        }
                                    }
                                }
                            }
                        }
                    }
                    else
                        TabGroupsShowHideToggle(toolbarsManager.ActiveTool, MouseButtons.Right);
                }
                finally
                {
                    if (MainToolbarsManager.IsUpdating == true)
                        MainToolbarsManager.EndUpdate();
                }
            }
        }

        /// <summary>
        /// Applies a viewpoint picked from mViewPointsCombo to the active 3D view. Only the
        /// CAMERA_VIEW_ID tool is handled, and only when the active child is a View3D whose ViewMap
        /// is a ViewMap3D.
        /// </summary>
        private void OnToolbarListValueChanged(object sender, ToolEventArgs e)
        {
            UltraToolbarsManager toolbarsManager = sender as UltraToolbarsManager;
            if (toolbarsManager != null)
            {
                if (toolbarsManager.ActiveTool != null)
                {
                    string activeKey = toolbarsManager.ActiveTool.Key;
                    if (activeKey == Util.CAMERA_VIEW_ID)
                    {
                        View3D curForm = ActiveMdiChild as View3D;
                        if (curForm != null)
                        {
                            ViewMap3D viewMap = curForm.ViewMap as ViewMap3D;
                            if (viewMap != null)
                            {
                                Infragistics.Win.ValueList listBox = mViewPointsCombo.ValueList as Infragistics.Win.ValueList;
                                // Both bounds are checked, so a -1 (no selection) or an index past
                                // the item count does not read outside ValueListItems.
                                if (listBox.SelectedIndex >= 0)
                                {
                                    if (listBox.SelectedIndex < listBox.ValueListItems.Count)
                                    {
                                        BViewPoint viewPoint = listBox.ValueListItems[listBox.SelectedIndex].DataValue as BViewPoint;
                                        if (viewPoint != (BViewPoint)null)
                                            viewMap.SetViewpoint(viewPoint);
                                        // The selection is cleared and the text reset to the
                                        // tooltip, even when the item held no BViewPoint, so the
                                        // combo shows its prompt again instead of the last choice.
                                        mViewPointsCombo.SelectedItem = null;
                                        mViewPointsCombo.Text = mViewPointsCombo.SharedProps.ToolTipText;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Each document command below calls one DocManager method and logs any exception under its
        /// own message id instead of letting it reach the toolbar handler.
        /// </summary>
        private void NewDocument()
        {
            try
            {
                Application.DocManager.NewDocument();
                // The document viewer toolbox item is activated only when NewDocument returns
                // without throwing.
                ActivateToolboxItem(mDrawManager.documentViewer);
            }
            catch (Exception ex)
            {
                Logging.Log(this, Util.NEW_DOCUMENT_ERROR_MESSAGE_ID, ex.Message, LoggingType.Error);
            }
        }

        private void OpenDocument()
        {
            try
            {
                bool result = Application.DocManager.OpenDocument(this);
            }
            catch (Exception ex)
            {
                Logging.Log(this, Util.OPEN_DOCUMENT_ERROR_MESSAGE_ID, ex.Message, LoggingType.Error);
            }
        }

        private void SaveDocument(bool bSaveAsNew)
        {
            try
            {
                Application.DocManager.SaveDocument(this, bSaveAsNew);
            }
            catch (Exception e)
            {
                Logging.Log(this, Util.SAVE_ERROR_MESSAGE_ID, e.Message, LoggingType.Error);
            }
        }

        private void OnSaveAllDocuments()
        {
            try
            {
                bool result = Application.DocManager.SaveAllDocuments(this);
            }
            catch (Exception e)
            {
                Logging.Log(this, Util.SAVE_ALL_ERROR_MESSAGE_ID, e.Message, LoggingType.Error);
            }
        }

        private void OnCloseDocument()
        {
            try
            {
                Application.DocManager.CloseDocument(this);
            }
            catch (Exception e)
            {
                Logging.Log(this, Util.CLOSE_ERROR_MESSAGE_ID, e.Message, LoggingType.Error);
            }
        }

        /// <summary>
        /// The new-view commands differ only in the DocManager call and the message id logged on
        /// failure.
        /// </summary>
        private void OnNew2d()
        {
            try
            {
                Application.DocManager.New2DView();
            }
            catch (Exception ex)
            {
                Logging.Log(this, Util.NEW_2D_ERROR_MESSAGE_ID, ex.Message, LoggingType.Error);
            }
        }

        private void OnNew3d()
        {
            try
            {
                Application.DocManager.New3DView();
            }
            catch (Exception ex)
            {
                Logging.Log(this, Util.NEW_3D_ERROR_MESSAGE_ID, ex.Message, LoggingType.Error);
            }
        }

        private void OnNew3dFullscreen()
        {
            try
            {
                Application.DocManager.New3DFullscreenView();
            }
            catch (Exception ex)
            {
                Logging.Log(this, Util.NEW_3D_FULLSCREEN_ERROR_MESSAGE_ID, ex.Message, LoggingType.Error);
            }
        }

        private void OnMultiTabInfoOff()
        {
            MultiTabInfoOff();
        }

        /// <summary>
        /// Switches the MDI children between tabbed and normal windows. With bSet true it saves the
        /// form properties and enables mTabbedMdiManager. With bSet false it disables the manager,
        /// restores the saved properties and clears the snapshot. In both directions each 3D view
        /// then rebinds its world view. Errors are shown in a message box, not logged.
        /// </summary>
        private void BeginTabMode(bool bSet)
        {
            try
            {
                if (bSet == true)
                {
                    // Entering tab mode saves each child's form properties in mTabbedViewFormProps, keyed by
                    // ViewGuid, before mTabbedMdiManager is enabled.
                    foreach (Form form in this.MdiChildren)
                    {
                        MDIChild mdiChild = form as MDIChild;
                        if (mdiChild != null)
                            mTabbedViewFormProps.Add(mdiChild.ViewGuid, mdiChild.FormProps.FormProps);
                    }
                    mTabbedMdiManager.Enabled = bSet;
                    foreach (Form form in this.MdiChildren)
                    {
                        View3D view = form as View3D;
                        if (view != null)
                        {
                            ViewMap3D viewMap = view.ViewMap as ViewMap3D;
                            if (viewMap != null)
                            {
                                // Each 3D world view is detached and reattached after mTabbedMdiManager changes,
                                // so it is bound to the window that now hosts it.
                                viewMap.DetachWorldViewFromHandle();
                                viewMap.AttachWorldViewToWindow();
                            }
                        }
                    }
                }
                else
                {
                    try
                    {
                        // The manager is turned off before the properties are restored, so the
                        // saved values are applied to the children as normal MDI windows.
                        mTabbedMdiManager.Enabled = bSet;

                        foreach (Form form in this.MdiChildren)
                        {
                            MDIChild mdiChild = form as MDIChild;
                            if (mdiChild != null)
                            {
                                ICyPersistFormProps formProps = mdiChild.FormProps;
                                object obj = mTabbedViewFormProps[mdiChild.ViewGuid];
                                // obj is null for a child missing from the snapshot, such as one
                                // opened after tab mode was entered; that child keeps its current
                                // properties.
                                if (obj != null)
                                {
                                    formProps.FormProps = (CyFormProps)obj;
                                }
                            }
                            View3D view = form as View3D;
                            if (view != null)
                            {
                                ViewMap3D viewMap = view.ViewMap as ViewMap3D;
                                if (viewMap != null)
                                {
                                    viewMap.DetachWorldViewFromHandle();
                                    viewMap.AttachWorldViewToWindow();
                                }
                            }
                        }
                    }
                    finally
                    {
                        // mTabbedViewFormProps is always emptied, even if the restore fails, so the next entry into
                        // tab mode starts from a fresh snapshot.
                        mTabbedViewFormProps.Clear();
                    }
                }
            }
            catch (Exception err)
            {
                // Any failure in either branch, including a failed restore, ends here as a message
                // box showing the exception text.
                DialogResult result = MessageBox.Show(err.Message);
            }
        }

        /// <summary>
        /// Runs the startup sequence in a fixed order. Configuration and core tools come first,
        /// then tabbed MDI and plug-ins, category registration, toolbar visibility, skins and HTML
        /// toolbar. Global defaults and file types follow, then catalog and MRU, initial category
        /// checks and toolbar style. Files named on the command line are opened last, followed by
        /// one UI refresh.
        /// </summary>
        private void HandleLoaded(System.Object Sender, System.EventArgs e)
        {
            // mLoading stays true for the whole load and is reset in finally. While it is set,
            // MDIParent_Layout does nothing.
            mLoading = true;

            SystemConfig.Initialize(this);
            Application.InitializeCoreTools();
            InitializeTabbedMdi();

            //plugin code
            Application.InitializePlugIns();

            ToolbarHelper.SpecialToolMoved();

            RegisterCategoryTools();

            ToolbarHelper.RegisterFoilCategoryTools(MainToolbarsManager.Tools);

            // Each main toolbar is hidden if none of its tools is visible once plug-ins and
            // category tools have been registered.
            HandlePlugInToolbarPersistenceAndVisibility(mMenuToolbar);
            HandlePlugInToolbarPersistenceAndVisibility(mViewControlToolbar);
            HandlePlugInToolbarPersistenceAndVisibility(mAppViewControlToolbar);
            HandlePlugInToolbarPersistenceAndVisibility(mView3DToolbar);
            HandlePlugInToolbarPersistenceAndVisibility(mCategoriesToolbar);
            HandlePlugInToolbarPersistenceAndVisibility(mModificationToolbar);
            HandlePlugInToolbarPersistenceAndVisibility(mPlugInMenusToolbar);

            UpdateSkinColors();

            MainToolsShowHide();

            InitializeHTMLToolbar();

            Application.ReadGlobalDefaults();

            IOManager.UpdateSupportedFileTypes();
            // The catalog lists the files of the types known now (its filter is the registry's list).
            InitializeCatalogDirectories();

            InitializeApplicationMRU();

            // The first state button in mCategoryChooser and in cf starts checked. An empty tool list or a first
            // tool that is not a state button is skipped.
            if (mCategoryChooser != null && mCategoryChooser.Tools != null)
            {
                if (mCategoryChooser.Tools.Count > 0)
                {
                    UltraWinToolbars.StateButtonTool first_tool = mCategoryChooser.Tools[0] as UltraWinToolbars.StateButtonTool;
                    if (first_tool != null)
                        first_tool.Checked = true;
                }
            }
            if (cf != null && cf.Tools != null)
            {
                if (cf.Tools.Count > 0)
                {
                    UltraWinToolbars.StateButtonTool first_tool = cf.Tools[0] as UltraWinToolbars.StateButtonTool;
                    if (first_tool != null)
                        first_tool.Checked = true;
                }
            }

            ShowMGLToolbars();

            // The Office2013 style is applied after every toolbar has been built and its
            // visibility decided.
            MainToolbarsManager.Style = UltraWinToolbars.ToolbarStyle.Office2013;

            try
            {
                string[] parameters = System.Environment.GetCommandLineArgs();
                ArrayList filesToOpen = new ArrayList();

                // For example, with arguments of the program path, "/s", "-log" and the path of an
                // existing file, only the file path passes. A path to a file that does not exist
                // is dropped without any message.
                foreach (string parameter in parameters)
                {
                    // only add files that don't start with a / or - or aren't the application
                    // name (the first command line arg is the application name and we don't
                    // want to try to open the application)

                    if ((parameter.Length > 0) && (parameter[0] != '-') && (parameter[0] != '/') &&
                        parameter != System.Windows.Forms.Application.ExecutablePath &&
                        System.IO.File.Exists(parameter))
                        filesToOpen.Add(parameter);
                }

                foreach (Object path in filesToOpen)
                {
                    // Each file is opened in its own try, so a failed open is logged and the
                    // remaining files are still tried.
                    try
                    {
                        Application.DocManager.OpenDocument((string)path);
                    }
                    catch (Exception ex)
                    {
                        Logging.Log(this, Util.SET_NEW_DOCUMENT_ERROR_MESSAGE_ID,
                            ex.Message, LoggingType.Error);
                    }
                }

                // update the UI after we open the documents
                UpdateUI();
            }
            catch (Exception ex)
            {
                // This outer catch covers failures outside the per-file opens, such as reading the
                // arguments or running UpdateUI.
                Logging.Log(this, Util.OPEN_DOCUMENT_FAILED_ERROR_MESSAGE_ID,
                    ex.Message, LoggingType.Error);
            }
            finally
            {
                // set the flag false
                mLoading = false;
            }
        }

        /// <summary>
        /// Hides a toolbar when none of its tools has visible shared properties; it never makes a
        /// hidden toolbar visible. A toolbar with no tools is hidden too, since the flag starts
        /// false.
        /// </summary>
        private void HandlePlugInToolbarPersistenceAndVisibility(UltraWinToolbars.UltraToolbar uToolbarViewItem)
        {
            try
            {
                bool OneSharedPropsVisible = false;
                foreach (UltraWinToolbars.ToolBase toolBase in uToolbarViewItem.Tools)
                {
                    if (toolBase.SharedProps.Visible == true)
                    {
                        OneSharedPropsVisible = true;
                        break;
                    }
                }

                if (OneSharedPropsVisible == false)
                    uToolbarViewItem.Visible = false;
            }
            catch (Exception ex)
            {
                // Only the stack trace is logged, with no message id.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Keeps the scrub-time toggle in step with GetActiveTabTool: checked when that returns a
        /// tool, unchecked otherwise. Checked is written only when it differs, and a missing or
        /// non-state-button tool makes this a no-op.
        /// </summary>
        private void UpdateScrubToolChecked()
        {
            UltraWinToolbars.StateButtonTool toolScrub =
                mViewControlToolbar.Tools[Util.LocalSVRM(Util.SCRUB_TIME_ID)] as UltraWinToolbars.StateButtonTool;
            if (toolScrub == null)
                return;

            if (GetActiveTabTool(toolScrub) != null)
            {
                if (toolScrub.Checked == false)
                    toolScrub.Checked = true;
            }
            else if (toolScrub.Checked == true)
                toolScrub.Checked = false;
        }

        /// <summary>
        /// Adjusts view-dependent tools for the active child. A 3D view turns its view toggles on,
        /// disables tab info and enables the camera control menu; a 2D view does the reverse. Any
        /// other child, or none, leaves those tools as they are. The scrub toggle and
        /// Application.OnMdiChildActivate are updated in every case, the latter with null when the
        /// child is not an IView.
        /// </summary>
        private void UpdateToolsVisibility(object sender, System.EventArgs e)
        {
            View3D view3D = ActiveMdiChild as View3D;
            UltraWinToolbars.ToolsCollection tools = mAppViewControlToolbar.Tools;
            UltraWinToolbars.ToolBase tabInfoTool = tools[Util.LocalSVRM(Util.TAB_INFO_ID)];

            if (view3D != null)
            {
                ViewMap3D viewMap = view3D.ViewMap as ViewMap3D;
                // viewMap is null here when the view's map is not a ViewMap3D, and it is passed on
                // as is.
                SetCurrentViewToggles(true, viewMap);

                tabInfoTool.SharedProps.Enabled = false;

                UltraWinToolbars.PopupMenuTool uToolbarViewMenu = mMenuToolbar.Tools[Util.LocalSVRM(Util.VIEW_ID)] as UltraWinToolbars.PopupMenuTool;
                if (uToolbarViewMenu != null)
                {
                    UltraWinToolbars.PopupMenuTool camera_menu =
                        uToolbarViewMenu.Tools[Util.LocalSVRM(Util.CAMERACTRL_POPUP_ID)] as UltraWinToolbars.PopupMenuTool;
                    if (camera_menu != null)
                    {
                        camera_menu.SharedProps.Enabled = true;
                    }
                }
            }
            else
            {
                View2D view_2D = ActiveMdiChild as View2D;
                if (view_2D != null)
                {
                    SetCurrentViewToggles(false, null);
                    tabInfoTool.SharedProps.Enabled = true;

                    UltraWinToolbars.PopupMenuTool uToolbarViewMenu = mMenuToolbar.Tools[Util.LocalSVRM(Util.VIEW_ID)] as UltraWinToolbars.PopupMenuTool;
                    if (uToolbarViewMenu != null)
                    {
                        UltraWinToolbars.PopupMenuTool camera_menu =
                            uToolbarViewMenu.Tools[Util.LocalSVRM(Util.CAMERACTRL_POPUP_ID)] as UltraWinToolbars.PopupMenuTool;
                        if (camera_menu != null)
                        {
                            camera_menu.SharedProps.Enabled = false;
                        }
                    }
                }
            }

            UpdateScrubToolChecked();
            Application.OnMdiChildActivate(ActiveMdiChild as IView);
        }

        /// <summary>
        /// Shows or hides category tools by view type. A 3D child shows the screen grab and hides
        /// undo, undo menu, zoom in, zoom out and CNC enable; any other child, or none, reverses
        /// all six. Tab group headers are refreshed in both cases.
        /// </summary>
        private void HandleToolbarsManagerUpdate()
        {
            // Exceptions are swallowed without logging, and finally still ends the update.
            try
            {
                if (MainToolbarsManager.IsUpdating == false)
                    MainToolbarsManager.BeginUpdate();

                if (ActiveMdiChild is View3D)
                {
                    ShowTabGroupHeaders();
                    CategoryVisibleTool(Util.LocalSVRM(Util.SCREENGRAB_TOOL_ID), true);
                    CategoryVisibleTool(Util.LocalSVRM(Util.UNDO_ID), false);
                    CategoryVisibleTool(Util.LocalSVRM(Util.UNDO_MENU_ID), false);
                    CategoryVisibleTool(Util.LocalSVRM(Util.ZOOM_IN_BUTTON_ID), false);
                    CategoryVisibleTool(Util.LocalSVRM(Util.ZOOM_OUT_BUTTON_ID), false);
                    CategoryVisibleTool(Util.LocalSVRM(Util.CNC_ENABLE_ID), false);
                }
                else
                {
                    ShowTabGroupHeaders();
                    CategoryVisibleTool(Util.LocalSVRM(Util.SCREENGRAB_TOOL_ID), false);
                    CategoryVisibleTool(Util.LocalSVRM(Util.UNDO_ID), true);
                    CategoryVisibleTool(Util.LocalSVRM(Util.UNDO_MENU_ID), true);
                    CategoryVisibleTool(Util.LocalSVRM(Util.ZOOM_IN_BUTTON_ID), true);
                    CategoryVisibleTool(Util.LocalSVRM(Util.ZOOM_OUT_BUTTON_ID), true);
                    CategoryVisibleTool(Util.LocalSVRM(Util.CNC_ENABLE_ID), true);
                }
            }
            catch
            {
            }
            finally
            {
                if (MainToolbarsManager.IsUpdating == true)
                    MainToolbarsManager.EndUpdate();
            }
        }

        private void MDIParent_Layout(object sender, System.Windows.Forms.LayoutEventArgs e)
        {
            // While HandleLoaded is still running, layout events are ignored entirely.
            if (mLoading == true)
                return;
            // mFirstLayoutDone makes the splash close and the plugin load and expiry reports run only on the
            // first layout after loading finishes.
            if (mFirstLayoutDone == false)
            {
                mFirstLayoutDone = true;
                // The splash form gets this window as owner before the main window is activated
                // and the splash is closed.
                if (SplashScreen.SplashForm != null)
                    SplashScreen.SplashForm.Owner = this;

                Activate();
                SplashScreen.CloseForm();

                // Plug-in load errors are reported before expired plug-ins.
                Application.ReportPlugInsLoadErrors();

                // ********************check for plugins that are expired*******************
                LicenseExpiredDialog.ReportPlugInsExpired();
            }
        }

        /// <summary>
        /// Closing passes two vetoes. Plug-ins are asked first with their own CancelEventArgs; if
        /// Cancel is true afterwards, the close stops and Application.OnMdiParentClosing is not
        /// called. Otherwise that method may cancel through e, and only a close still uncancelled
        /// saves the command-line files.
        /// </summary>
        private void OnClosingMDIParent(object sender, System.ComponentModel.CancelEventArgs e)
        {
            CancelEventArgs cancelEventArgs = new CancelEventArgs(false);
            Application.NotifyPlugInsApplicationClosing(cancelEventArgs);

            if (cancelEventArgs.Cancel == true)
            {
                e.Cancel = cancelEventArgs.Cancel;
                return;
            }

            Application.OnMdiParentClosing(e);

            if (e.Cancel == true)
                return;

            SaveCommandLineFiles();
        }

        private void OnChildWindowActivate(object sender, System.EventArgs e) { }

        /// <summary>
        /// On activation the undo list preselects its first row and shows the single-undo text; an
        /// empty list gets an empty text.
        /// </summary>
        private void OnTabGroupActivate(object sender, System.EventArgs e)
        {
            mListBox1.ClearSelected();
            if (mListBox1.Items.Count > 0)
            {
                mListBox1.SetSelected(0, true);
                mTextBox1.Text = ResourceHelper.GetString(Util.listBoxSoftKeyUndoID);
            }
            else
                mTextBox1.Text = "";
        }

        private void OnTabGroupDeactivate(object sender, System.EventArgs e) { mListBox1.ClearSelected(); }

        private void OnMouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // Only left clicks undo; other buttons leave the popup open and the history untouched.
            if (e.Button != MouseButtons.Left)
                return;

            // Left click runs Undo SelectedIndices.Count times on the active foil's document.
            // For example, with 3 rows selected it runs Undo 3 times. The popup is closed
            // afterwards.
            int iSelectedItems = mListBox1.SelectedIndices.Count;
            for (int iLoop = 0; iLoop < iSelectedItems; iLoop++)
                Brivelin.CyCore.Application.ActiveFoil.Document.DocUndoManager.Undo();

            // The cast is direct, so the UNDO_BUTTON_ID tool must be a PopupControlContainerTool.
            PopupControlContainerTool t = (PopupControlContainerTool)MainToolbarsManager.Tools[Util.LocalSVRM(Util.UNDO_BUTTON_ID)];
            t.ClosePopup();
        }

        /// <summary>
        /// Selects a run of rows from the top down to the row under the cursor. Each row is
        /// selected before its rectangle is tested, so the hovered row is included. If the cursor
        /// is below every row, all rows end up selected.
        /// </summary>
        private void OnMouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            mListBox1.ClearSelected();
            int iLoop = 0;
            while (iLoop < mListBox1.Items.Count)
            {
                mListBox1.SetSelected(iLoop, true);
                if (mListBox1.GetItemRectangle(iLoop).Contains(e.X, e.Y))
                    break;
                iLoop++;
            }
            // For example, hovering row index 2 selects rows 0, 1 and 2, so the count is 3 and the
            // template is formatted with 3. A single row shows the single-undo text. An empty list
            // gives a count of 0, which goes through the template.
            if (mListBox1.SelectedItems.Count == 1)
                mTextBox1.Text = ResourceHelper.GetString(Util.listBoxSoftKeyUndoID);
            else
                mTextBox1.Text = String.Format(
                    ResourceHelper.GetString(Util.UNDO_COUNT_TEXT_TEMPLATE_ID),
                    mListBox1.SelectedItems.Count,
                    ResourceHelper.GetString(Util.UNDO_MANY_ITEM_TEXT_ID));
        }

        #endregion

        #region Properties

        /// <summary>
        /// Determines whether the state of any views is transient
        /// </summary>
        internal bool IsTransient
        {
            // Returns true at the first IView child whose ViewMap is transient. Children that are
            // not IView are skipped, and a window with no children gives false.
            get
            {
                foreach (Form mdiChild in this.MdiChildren)
                {
                    IView view = mdiChild as IView;
                    if (view != null)
                    {
                        if (view.ViewMap.IsTransient == true)
                            return true;
                    }
                }
                return false;
            }
        }

        #endregion
    }
}
