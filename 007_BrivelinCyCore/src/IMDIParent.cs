using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Printing;
using Brivelin.CyCore.Settings;

namespace Brivelin.CyCore
{

   /// <summary>
   /// This interface provideth basic properties and methods of the top-level UI parent-window
   /// of Main-App plus plug-in-usage.
   /// Clients are responsible for destroy and update interface parameters.
   /// Acts as base class for MDI-parent and DialogForms.
   /// </summary>

   public interface IMDIParent
   {

      #region ---------- properties ----------

      /// <summary>
      /// Text shown in the main window's status bar.
      /// </summary>
      string StatusText { get; set; }
      /// <summary>
      /// Coordinate readout shown in the status bar.
      /// </summary>
      string StatusCoord { get; set; }
      PrintDocument PrintDocument { get; }
      /// <summary>
      /// Long-running work checks this so it does not act on objects while the application shuts
      /// down.
      /// </summary>
      bool IsApplicationClosing { get; }
      /// <summary>
      /// Infragistics toolbar manager that the toolbar and menu methods below operate on.
      /// </summary>
      UltraToolbarsManager MDIToolBarManager { get; }

      #endregion ----- properties -----


      #region ---------- methods ----------

      /// <summary>
      /// Clients use this method to notify any changes
      /// on documents reflecting for example in undo manager, zoom control, active view.
      /// </summary>

      void UpdateUI();
      /// <summary>
      /// Refreshes only the parts of the UI that depend on the document.
      /// </summary>
      void UpdateDocumentUI();

      /// <summary>
      /// Title bar display of a document's name depends on current NO-Edit-mode.
      /// </summary>

      void UpdateTitleBar();


      /// <summary>
      /// Toolbox items managment.
      /// </summary>
      void AddToolboxItem(ToolboxItemData itemData);
      /// <summary>
      /// Toolbox items are identified by their control, so use the same control you passed in when
      /// adding.
      /// </summary>
      void ActivateToolboxItem(Control control);
      void RemoveToolboxItem(Control control);


      /// <summary>
      /// The following 6 (six) methods depend on each others.
      /// PlugInManager holds knowledge about interface frame status and used
      /// to notify plug-ins hierarchically in order of their registry to Implementations.
      /// PlugInManager holds knowledge about plug-in registration and hrroka the SettingManager
      /// on programm start-up the possibility to update PlugInManager with registered tool
      /// properties.
      /// For subsequential methods, describing expansion and withdrawal of tools in the
      /// same manner, the argument toolData holds all relevant data.
      /// The SettingManagement category does not relate to plug-in-usage an is updated only
      /// on start time with its complete dataset.
      /// </summary>

      void CategoryAddTools(CategoryToolsData categoryToolData);
      /// <summary>
      /// Adds one tool under a parent tool inside a category; toolImages supplies the tool's icons.
      /// </summary>
      void CategoryAddTool(Guid categoryID, Guid parentToolID, ImageList toolImages, ToolsData toolData);
      /// <summary>
      /// Tools are identified by GUID here, while one CategoryVisibleTool overload uses a string
      /// key instead.
      /// </summary>
      void CategoryEnableTool(Guid guid, bool enable);
      void CategoryVisibleTool(Guid guid, bool visible);
      void CategoryVisibleTool(string toolKey, bool visible);
      /// <summary>
      /// Returns the object behind a registered tool; null is possible if the GUID is unknown.
      /// </summary>
      Object CategoryGetToolObject(Guid guid);


      /// <summary>
      /// Meeth is the event handling for specific modification and how tools with
      /// additional functionality, platformed on Sheet2D. _Used by POINT-Tools
      /// to commit PlugIn Object to MaterializedGeo-Tools.
      /// </summary>
      void MainToolbarsManager_ActivatePluginTools(object toolObj);


      /// <summary>
      /// This is the interface between cancelling tools and client. Tools have to notify the
      /// application via TempHow method to remove temporary buttons to meet
      /// create commit- and cancel buttons for tools, whose information representation is
      /// incomplete.
      /// </summary>
      void AddTemporaryHowButton(ButtonDescriptor buttonDescriptor);
      /// <summary>
      /// Removes by the GUID of the ButtonDescriptor that was added.
      /// </summary>
      void RemoveTemporaryHowButton(System.Guid guid);


      /// <summary>
      /// Refreshes buttons to enable/disable them depending on access rights.
      /// </summary>

      void UpdateModificationHowButtons(bool updateToolbarsManager);


      /// <summary>
      /// Clients use this method -registered as store for toolHandler-
      /// to update status on selection of document objects.
      /// </summary>

      void SetSelectionMode(bool updateToolbarsManager);


      /// <summary>
      /// Plug-ins can add entries controlled in whipping boy Implementation class.
      /// </summary>
      void AddPlugInMenuEntry(PlugInMenuEntry menuEntry);


      /// <summary>
      /// Adds a new entry to the convenient ribbon toolbar.
      /// </summary>

      void ModificationToolbarAddTool(string categoryName, int categoryImageIndex, ImageList categoryImages, ToolsData tool);

      /// <summary>
      /// Switches the ribbon to a category added earlier by name.
      /// </summary>
      void ModificationToolbarSelectCategory(string categoryName);

      /// <summary>
      /// position gives where the tool goes in the chosen toolbar.
      /// </summary>
      void ToolbarAddTool(ApplicationToolbars toolBar, Image toolImage, ToolsData toolDescriptor, int position);
      /// <summary>
      /// Menubar counterpart of ToolbarAddTool, taking a menu entry instead of a toolbar.
      /// </summary>
      void MenuebarAddTool(ApplicationMenubarEntry menubar, Image toolImage, ToolsData toolDescriptor, int position);
      /// <summary>
      /// Removes and enables tools by GUID, so the ToolsData GUID used when adding must be kept.
      /// </summary>
      void ToolbarRemoveTool(ApplicationToolbars toolBar, Guid toolGuid);
      void ToolbarEnableTool(ApplicationToolbars toolBar, Guid toolGuid, bool enable);
      /// <summary>
      /// Looks up the stored toolbar setting for a tool; setting is updated through ref.
      /// </summary>
      bool FindToolInToolbarSettingMan(ToolBase tb, ref eToolBarSetting setting);

      
      /// <summary>
      /// Meeth is the interface between tool-manager and catalog page,
      /// where document user can add Description entering.
      /// </summary>

      void ShowCatalogPage();


   #region ---------- imterface toolbar methods for plug-ins ----------

      /// <summary>
      /// Plug-in menus are keyed by menuID; later entry calls must use the same GUID.
      /// </summary>
      void PlugInMenubarAddMenu(Guid menuID,
                                string menuText,
                                System.Drawing.Image menuImage);
      /// <summary>
      /// Removes the whole menu identified by menuID.
      /// </summary>
      void PlugInMenubarRemoveMenu(Guid menuID);

      /// <summary>
      /// Entries are looked up by the menu GUID and their own entry GUID.
      /// </summary>
      void PlugInMenubarAddMenuEntries(Guid menuID,
                                       ImageList entryImages,
                                       MenuEntryList menuEntryList);
      /// <summary>
      /// Removes one entry, identified by both the menu GUID and the entry GUID.
      /// </summary>
      void PlugInMenubarRemoveEntry(Guid menuID,
                                    Guid menuEntryID);
      /// <summary>
      /// Enables or disables one entry, identified by both GUIDs.
      /// </summary>
      void PlugInMenubarEnableEntry(Guid menuID,
                                    Guid menuEntryID,
                                    bool enable);

      #endregion ----- imterface toolbar methods for plug-ins -----


      #region ---------- imterface manager ----------

      /// <summary>
      /// Builds a new view for the document; fullscreen chooses a full-screen form.
      /// </summary>
      IView CreateView(Document document, ViewMan viewMan, BFoil activeFoil, bool fullscreen);
      /// <summary>
      /// Rebuilds a view with its saved GUID, form properties and active foil, so persisted
      /// references still match.
      /// </summary>
      IView RecreateView(Document document, ViewMan viewMan, Guid viewGuid, CyFormProps formProps, Guid activeFoilGuid, BView viewFoil);
      /// <summary>
      /// Closes a view made by CreateView or RecreateView.
      /// </summary>
      void  CloseView(IView view);
      /// <summary>
      /// Custom views must be given to RemoveCustomView again when they close.
      /// </summary>
      void  AddCustomView(CyBaseChild childView);
      /// <summary>
      /// Pass the same child view instance that was given to AddCustomView.
      /// </summary>
      void  RemoveCustomView(CyBaseChild childView);

      
      /// <summary>
      /// Implementation of methods for receiving information on manager-state and for external notification.
      /// These manager are integrated for plug-in-support purpose in another memory space.
      /// At the moment plug-ins can receive notifications of document manager, view-collection-editor, plugin-registration-editor;
      /// However a simply way of retrieving informations on the document(s) is being communicated by Document properties
      /// - GroupTree, ToolFoil,  ViewFoil and Layout.
      /// </summary>


      void ActivateToolboxItemDocViewer();

      #endregion ----- imterface manager -----


      #region "-------- Undo/Redo interface -------"

      /// <summary>
      /// Each entry is one undo step; indices passed to RemoveFromUndoListBox count in insertion
      /// order.
      /// </summary>
      void AddToUndoListBox(string undoText);
      /// <summary>
      /// Each entry is one redo step.
      /// </summary>
      void AddToRedoListBox(string redoText);

      /// <summary>
      /// index counts from the order entries were added.
      /// </summary>
      void RemoveFromUndoListBox(int index);
      /// <summary>
      /// index counts from the order entries were added.
      /// </summary>
      void RemoveFromRedoListBox(int index);

      /// <summary>
      /// Empties the whole undo list, for example when undo history is discarded.
      /// </summary>
      void ClearUndoListBox();
      /// <summary>
      /// Empties the whole redo list.
      /// </summary>
      void ClearRedoListBox();

      /// <summary>
      /// Button state is set separately from the list contents and has to be kept in step by the
      /// caller.
      /// </summary>
      void EnableUndoButton(bool enabled);
      /// <summary>
      /// Button state is set separately from the list contents and has to be kept in step by the
      /// caller.
      /// </summary>
      void EnableRedoButton(bool enabled);

      #endregion ----- Undo/Redo interface -----

      #endregion ----- methods -----

   }

}
