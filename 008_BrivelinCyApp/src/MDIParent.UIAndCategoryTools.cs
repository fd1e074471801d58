/*
 * Implements the main window's side of the IMDIParent contract. It refreshes toolbar and menu
 * enabled and checked state from the open documents, fills the view point combo from the active
 * document, docks, activates and removes toolbox panes in the first dock area, and registers
 * plug-in categories and their tools with the toolbar manager. The toolbar methods call
 * BeginUpdate only when no update is already running, so they can nest inside a caller's batch.
 * Category tools are keyed by the string form of their Guid. CategoryAddTools stores each category
 * in mCategoriesById, which CategoryAddTool and UpdateUI read, and CategoryEnableTool and
 * CategoryVisibleTool find tools by that same key.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.IO;

using Brivelin;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Collections;
using Brivelin.CyCatalog;
using DevDoc = Brivelin.CyCore.Document;
using Application = Brivelin.CyCore.Application;
using Appearance = Infragistics.Win.Appearance;

// Ultra controls
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinTabbedMdi;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinStatusBar;
using Misc = Infragistics.Win.Misc;
using MdiTabSettings = Infragistics.Win.UltraWinTabbedMdi.MdiTabSettings;

namespace Brivelin.CyApp
{
	public partial class MDIParent : System.Windows.Forms.Form, IMDIParent
	{
		#region IMDIParent Members
		#region UpdateUi
		/// <summary>
		/// Recomputes enabled, checked and selected state for each toolbar from whether any
		/// document is open, then reselects a category. ToolClick events are switched off for the
		/// whole pass, so tool changes made here raise no ToolClick events. They are switched back
		/// on in finally, even when an exception escapes.
		/// </summary>
		public void UpdateUI()
		{
			bool beganUpdate = false;
			try
			{
				if (!this.MainToolbarsManager.IsUpdating)
				{
					// BeginUpdate is called only if no update is already running, and EndUpdate in
					// finally only if this method began one, so this can run inside another batched
					// update.
					this.MainToolbarsManager.BeginUpdate();
					beganUpdate = true;
				}

				this.MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.ToolClick, false);

				// Only the number of documents matters here, not which one is active.
				bool haveDevs = Application.DocList.Count > 0;

				if (!haveDevs)
				{
					// With no documents the tool mSingleViewTool is cleared in both the mCategoriesToolbar and mCategoryToolsToolbar groups and
					// unchecked.
					CheckToolInGroup(this.mSingleViewTool, this.mCategoryToolsToolbar, false);
					this.mSingleViewTool.Checked = false;
				}

				#region List of all tool Key's
				// Keys are gathered only when no document is open; with documents the list stays
				// empty. The same list is passed to SetToolState for the File and View toolbars.
				ArrayList toolKeys = new ArrayList();

				if (!haveDevs)
				{
					// File menu tools
					toolKeys.Add(cidFile_Exit);
					toolKeys.Add(cidFile_New);
					toolKeys.Add(cidFile_NewFiles);
					toolKeys.Add(cidFile_Open);
					toolKeys.Add(cidFile_Open_Mb);
					toolKeys.Add(cidFile_RecentFiles);
					// View menu tools
					toolKeys.Add(cidView_Toolbars);
					// Tools menu tools
					toolKeys.Add(cidTools_TraceView);
					toolKeys.Add(cidTools_Options);
					toolKeys.Add(cidTools1_Catalog);
					// Help menu tools
					toolKeys.Add(cidHelp_Content);
					toolKeys.Add(cidHelp_Tips);
					toolKeys.Add(cidHelp_About);

					// The as-cast leaves newFilesMenu null when that key is not a popup, and then
					// no child keys join the list.
					PopupMenuTool newFilesMenu = this.MainToolbarsManager.Tools[cidFile_NewFiles] as PopupMenuTool;
					if (newFilesMenu != null)
					{
						foreach (ToolBase tbase in newFilesMenu.Tools)
						{
							toolKeys.Add(tbase.Key);
						}
					}
				}
				#endregion List of all tool Key's
				#region File menu items
				if(mMenuToolbar!=null)
				{
					foreach(ToolBase tbase in mMenuToolbar.Tools)
					{
						SetToolState(tbase,false,haveDevs,true,false,toolKeys);
					}
				}
				#endregion
				#region View menu items
				if(mViewControlToolbar!=null)
				{
					foreach(ToolBase tbase in mViewControlToolbar.Tools)
					{
						// The catalog and GUI entries stay disabled while their lists mListBox1 or mListBox2 are
						// empty, even with documents open.
						if((tbase.Key==cidCatalog && this.mListBox1.Items.Count==0) || (tbase.Key==cidGui && this.mListBox2.Items.Count==0))
						{
							SetToolState(tbase,true,false,true,false,toolKeys);
						}
						else
						{
							SetToolState(tbase,true,haveDevs,true,false,toolKeys);
						}
					}
					if(haveDevs)
						UpdateSettingsTools();
				}
				#endregion
				#region Window menu items
				if(mAppViewControlToolbar != null)
				{
					foreach(ToolBase tbase in mAppViewControlToolbar.Tools )
					{
						SetToolState(tbase, true, haveDevs, true, false, null);
					}
				}
				#endregion
				#region Tools menu items
				if(mCategoryToolsToolbar!=null)
				{
					// Only cidTools_Reports goes into this list, and only when no document is
					// open.
					ArrayList scaleToolKeys = new ArrayList();
					if(!haveDevs)
						scaleToolKeys.Add(cidTools_Reports);
					foreach(ToolBase tbase in mCategoryToolsToolbar.Tools)
					{
						SetToolState(tbase,true,haveDevs,true,true,scaleToolKeys);
					}
				}
				#endregion

				#region Standard New-Open, Save, Print and Help toolbar
				if(mMainToolbar!=null)
				{
					foreach(ToolBase tbase in mMainToolbar.Tools)
					{
						SetToolState(tbase,true,haveDevs,false,true,null);
					}

					// Cleared on every pass that finds mMainToolbar, with or without documents.
					this.mShownSubTools.Clear();
				}
				#endregion Standard New-Open, Save, Print and Help toolbar

				// mSingleViewTool is checked only when exactly one document with exactly one view is open.
				if(haveDevs)
				{
					if (Application.DocList.Count == 1)
					{
						// A DocList entry that is not a DevDoc leaves mSingleViewTool unchecked.
						DevDoc doc = Application.DocList[0] as DevDoc;
						if (doc != null)
						{
							if(doc.Views.Count==1)
							{
								this.mSingleViewTool.Checked = true;
							}
						}
					}
				}

				#region Dev Category Tool
				if(mCategoriesToolbar!=null)
				{
					#region Get list of All View keys
					// Holds the ids of categories whose DocumentRelated is false, as Guid strings
					// matching the keys CategoryAddTools gives category buttons. It is filled only
					// when no document is open, in the enumeration order of
					// mCategoriesById.Values, and that order decides which category keyDev[0]
					// picks below.
					ArrayList keyDev = new ArrayList();

					if(!haveDevs)
					{
						IEnumerator ID = this.mCategoriesById.Values.GetEnumerator();
						while ( ID.MoveNext() )
						{
							CategoryToolsData data = ID.Current as CategoryToolsData;
							if(data!=null)
							{
								if(!data.DocumentRelated)
								{
									keyDev.Add(data.CategoryID.ToString());
								}		
							}
						}
					}
					#endregion List of All View Keys

					foreach(ToolBase tbase in mCategoriesToolbar.Tools)
					{
						SetToolState(tbase, true, haveDevs, true, true, keyDev);
					}

					#region Make first category selected
					ToolBase usable = null;
					// Selection prefers the first enabled category when there are no documents,
					// else falls back to the first category tool; an empty mCategoriesToolbar selects nothing.
					if(!haveDevs && (keyDev.Count > 0))
					{
						// Example: with no documents and categories A (DocumentRelated) and B
						// (not), keyDev is [B's id] and B is selected. With a document open keyDev
						// is empty, so the first tool of mCategoriesToolbar is used.
						usable = this.mCategoriesToolbar.Tools[keyDev[0] as string];
					}
			
					if(usable == null )
					{
						if( this.mCategoriesToolbar.Tools.Count > 0 )
						{
							usable = this.mCategoriesToolbar.Tools[0];
						}
					}
					if (usable != null)
					{
						// The chosen tool is checked in both the category bar group and the
						// category tools group.
						CheckToolInGroup(usable, this.mCategoriesToolbar, false);

						CheckToolInGroup(usable, this.mCategoryToolsToolbar, false);

						// The popup tool mCategoryChooser shows the image and caption of the selected category.
						this.mCategoryChooser.SharedProps.AppearancesSmall.Appearance.Image = 
							usable.SharedProps.AppearancesSmall.Appearance.Image;
						this.mCategoryChooser.SharedProps.Caption = usable.SharedProps.Caption;
						ShowTabGroupHeaders();
						// Runs while ToolClick events are still disabled, since they are
						// re-enabled only in finally.
						button_ToolValueChanged(usable, MouseButtons.Left);
					}
					#endregion
				}

				#endregion

				#region Standard - Help overrule
				if(mModificationToolbar!=null)
				{
					// Every tool in mModificationToolbar is enabled exactly when a document is open, overriding the
					// earlier settings.
					foreach(ToolBase tbase in mModificationToolbar.Tools) tbase.SharedProps.Enabled = haveDevs;
				}
				#endregion Standard - Help overrule

				if (mPlugInMenusToolbar != null)
				{
					// Plug-in menu state also follows haveDevs, but only when the plug-in menus
					// toolbar exists.
					_DoDocumentRelatedEnableOrDisable(haveDevs);
				}
			}
			finally
			{
				// Re-enabled unconditionally, so a caller that had ToolClick disabled before
				// calling UpdateUI gets it back enabled.
				this.MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.ToolClick, true);

				// EndUpdate is skipped when this call did not begin the update or when the manager
				// is no longer updating.
				if(beganUpdate && this.MainToolbarsManager.IsUpdating)
				{
					this.MainToolbarsManager.EndUpdate();
				}
			}
		}
		#endregion

		#region UpdateDocumentUi
		/// <summary>
		/// Rebuilds the view point combo from the active document and refreshes the modification
		/// buttons inside a batched toolbar update. Unlike UpdateUI, it leaves ToolClick events as
		/// they are.
		/// </summary>
		public void UpdateDocumentUI()
		{
			bool beganUpdate = !this.MainToolbarsManager.IsUpdating;
			try
			{
				if(beganUpdate)
					this.MainToolbarsManager.BeginUpdate();
				DevDoc doc = Application.ActiveDocument;
				// Update view point combo box
				if (doc != null)
				{
					// Only the first BFoilInternal (or subtype) in the document group is used. If
					// there is none, the method throws, and finally still ends the update this
					// call began.
					BFoilInternal bFoilInternal = null;
					foreach(BaseObject obj in doc.DocumentGroup.BaseObjectList)
					{
						bFoilInternal = obj as BFoilInternal;
						if (bFoilInternal != null)
							break;
					}
					if (bFoilInternal == null)
					{
						throw new BaseNullReferenceException("Expected at least one bFoilInternal or derived object.");
					}
					// The list is cleared and rebuilt on each call; afterwards the combo's text is
					// set to its tooltip text whether or not a document is active.
					ValueList items = this.mViewPointsCombo.ValueList;
					items.ValueListItems.Clear();
					ValueListItem selectableItem = null;
					// Each BViewPoint child becomes an item, in list order, whose DataValue is the
					// object itself and whose text is its ObjectName; other children are skipped.
					foreach (BaseObject obj in bFoilInternal.BaseObjectList)
					{
						BViewPoint bSM = obj as BViewPoint;
						if (bSM != null)
						{
							ValueListItem item = new ValueListItem();
							item.DataValue = bSM;
							item.DisplayText = bSM.Props.ObjectName;
							int i = items.ValueListItems.Add(item);
						}
					}
					if (selectableItem != null)
					{
						this.mViewPointsCombo.SelectedItem = selectableItem;
					}
				}
				else
				{
					// With no active document the combo is left empty.
					this.mViewPointsCombo.ValueList.ValueListItems.Clear();
				}

				// Update ComboTool
				this.mViewPointsCombo.Text = this.mViewPointsCombo.SharedProps.ToolTipText;

				this.UpdateModificationHowButtons(false);
			}
			finally
			{
				if(beganUpdate)
				{
					this.MainToolbarsManager.EndUpdate();
				}
			}
		}
		#endregion

		#region UpdateTitleBar
		public void UpdateTitleBar()
		{
			Text = Application.GetTitleBar;
		}
		#endregion

		#region ShowCatalogPage
		/// <summary>
		/// Docks the catalog back through DisplayCatalog(false); nothing happens unless a pane was
		/// undocked before.
		/// </summary>
		public void ShowCatalogPage()
		{
			DisplayCatalog(false);
		}

		/// <summary>
		/// Works only on the first dock area: true removes the Catalog pane and false docks a
		/// removed one again. Exceptions are logged at error level and swallowed, so callers never
		/// see them.
		/// </summary>
		private void DisplayCatalog(bool undock)
		{
			try
			{
				if(mDockManager.DockAreas.Count == 0)
					return;

				DockAreaPane toolDockArea = mDockManager.DockAreas[0];
				if(toolDockArea != null)
				{
					#region Undock catalog
					// Undocking takes out pane 0 only if it hosts the Catalog, and keeps it in mDockableControlPane
					// so it can be docked again.
					if(undock)
					{
						DockableControlPane catalogPane = toolDockArea.Panes[0] as DockableControlPane;
						if(catalogPane != null && catalogPane.Control is Catalog)
						{
							this.mDockableControlPane = catalogPane;	// Save reference
							toolDockArea.Panes.RemoveAt(0);
						}
					}
					#endregion Undock catalog

					#region Dock catalog
					// Docking puts mDockableControlPane back at index 0 unless the Catalog is already there, then
					// clears mDockableControlPane so the pane is inserted only once.
					if(!undock &&  this.mDockableControlPane != null ) 
					{
						// If pane 0 already hosts a Catalog, or is not a DockableControlPane,
						// mDockableControlPane is kept and nothing is inserted.
						if(toolDockArea.Panes.Count > 0)
						{
							DockableControlPane dcp = toolDockArea.Panes[0] as DockableControlPane;
							if (dcp != null)
							{
								if (!(dcp.Control is Catalog))
								{
									toolDockArea.Panes.Insert(this.mDockableControlPane, 0);
									this.mDockableControlPane = null;
								}
							}
						}
						else
						{
							int index = toolDockArea.Panes.Add(this.mDockableControlPane);
							this.mDockableControlPane = null;
						}
					}
					#endregion Dock catalog
				}
			}
			catch(Exception ex)
			{
				Logging.Log(this,"Error in DisplayCatalog",ex,LoggingType.Error);
			}
		}
		#endregion

		#region AddToolboxItem
		/// <summary>
		/// Adds a DockableControlPane for itemData to the first dock area. Nothing happens with no
		/// dock areas, null data or a null Control. A key already present is logged at debug level
		/// and ignored, so the first pane added for a key stays.
		/// </summary>
		public void AddToolboxItem(ToolboxItemData itemData)
		{
			if(mDockManager.DockAreas.Count == 0 || itemData == null) 
				return;

			DockAreaPane toolDockArea = mDockManager.DockAreas[0];
			if(toolDockArea != null)
			{
				if(itemData.Control != null)
				{
					if(toolDockArea.Panes.IndexOf(itemData.Key)>=0)
					{
						Logging.Log( this, "Toolbox Add", string.Format("Tool key '{0}' already exist!", itemData.Key), LoggingType.Debug );
						return;
					}
					int indexImage = -1;
					if (itemData.Image != null)
					{
						// The image joins the dock manager's image list with magenta as its
						// transparent color, and the pane appearance stores the returned index.
						// Without an image indexImage stays -1 and the pane keeps its default
						// appearance.
						indexImage = this.mDockManager.ImageList.Images.Add(itemData.Image, Color.Magenta);
					}
					DockableControlPane dcp = new DockableControlPane(itemData.Key, itemData.Text, itemData.Control);
					if(indexImage >= 0)
					{
						Appearance appearance = new Appearance();
						appearance.Image = indexImage;
						dcp.Settings.Appearance = appearance;	
					}
					// Every pane gets the same fixed sizes: a flyout width of 195 and a docked
					// size of 177 by 455.
					dcp.FlyoutSize = new Size(195, -1);	
					dcp.Size = new System.Drawing.Size(177, 455);	
					int i = toolDockArea.Panes.Add(dcp);
				}
			}
		}
		#endregion

		#region ActivateToolboxItem
		/// <summary>
		/// Finds the pane hosting control in the first dock area by reference, selects its tab and
		/// activates it. The loop does not stop at a match, so if several panes host the same
		/// control the last one is used. A null or unknown control is only logged at debug level.
		/// </summary>
		public void ActivateToolboxItem(Control control)
		{
			DockableControlPane catalogPane = null;
			DockAreaPane toolDockArea = this.mDockManager.DockAreas[0];
			if(toolDockArea != null)
			{
				if(control != null)
				{
					foreach(DockableControlPane dcp in  toolDockArea.Panes)
					{
						if(dcp != null)
						{
							if(dcp.Control == control)
							{
                catalogPane = dcp;
							}
						}
					}
				}
			}
      #region Assign Catalog
			if(catalogPane != null)
			{
				int tabIndex = toolDockArea.Panes.IndexOf( catalogPane );
				if(tabIndex >= 0)
				{
					toolDockArea.SelectedTabIndex = tabIndex;
				}
				catalogPane.Activate();
			}
      #region Could not find Catalog
			else
			{
				if(control != null)
				{
					Logging.Log(this, "Toolbox Activate", string.Format("Could not find toolbox item with in dock manager control:{0}",control), LoggingType.Debug);
				}
				else
				{
					Logging.Log(this, "Toolbox Activate", "Trying to find toolbox item with null control.",LoggingType.Debug);
				}
			}
      #endregion Could not find Catalog
			#endregion Assign Catalog
		}
		#endregion

		#region RemoveToolboxItem
		/// <summary>
		/// Removes the first-area pane hosting control, matched by reference as in
		/// ActivateToolboxItem; a null or unknown control removes nothing.
		/// </summary>
		public void RemoveToolboxItem(Control control)
		{
			DockableControlPane catalogPane = null;
			DockAreaPane toolDockArea = mDockManager.DockAreas[0];
			if(toolDockArea != null)
			{
				if(control != null)
				{
					foreach(DockableControlPane dcp in  toolDockArea.Panes)
					{
						if(dcp != null)
						{
							if(dcp.Control == control)
							{
								catalogPane = dcp;
							}
						}
					}
				}
			}
			if(catalogPane != null)
			{
				toolDockArea.Panes.Remove(catalogPane);
			}
		}
		#endregion

		#region CategoryAddTools
		/// <summary>
		/// Registers a category and builds its button, a StateButtonTool keyed by the category id
		/// string with its image taken from CategoryAndToolsImageList at CategoryImageIndex. The
		/// category's own tools are then created in list order by _CreateNewToolFromToolsData.
		/// </summary>
		public void CategoryAddTools(CategoryToolsData categoryToolData)
		{
			#region First category button tool
			bool beganUpdate = !this.MainToolbarsManager.IsUpdating;
			try
			{
				if(beganUpdate)
				{
					this.MainToolbarsManager.BeginUpdate();
				}

				// The category is stored before any tool is created, so CategoryAddTool and
				// UpdateUI can later find it by CategoryID.
				this.mCategoriesById.Add( categoryToolData.CategoryID, categoryToolData );

				// Define main category tool.
				StateButtonTool categoryTool = new StateButtonTool( categoryToolData.CategoryID.ToString() );
				Appearance app = new Appearance();
				app.Image = categoryToolData.CategoryAndToolsImageList.Images[categoryToolData.CategoryImageIndex];
				categoryTool.SharedProps.AppearancesSmall.Appearance.Image = app.Image;
				categoryTool.SharedProps.Caption = categoryToolData.CategoryName;
				categoryTool.SharedProps.CustomizerCaption = categoryToolData.CategoryName;

				// Add tool to manager.
				this.MainToolbarsManager.Tools.Add( categoryTool );

				// Add tool to popup menu.
				ToolBase popToolCopy = this.mCategoryChooser.Tools.AddTool(categoryTool.Key);
				// Toolbar instances are added by key after the root tool is in
				// MainToolbarsManager.Tools, and they share its caption and image.
				// mCategoriesToolbar is optional, while mCategoryChooser above is used without a
				// null check.
				if(this.mCategoriesToolbar!=null)
				{
					ToolBase toolDevCopy = this.mCategoriesToolbar.Tools.AddTool(categoryTool.Key);
				}
				#endregion

				#region Tools
				// A category without tools keeps only its button; the return still runs finally,
				// which ends the update.
				if(categoryToolData.CategoryTools == null)
					return;

				// firstToolGroup starts true and is passed by ref, so a change the helper makes
				// for one tool carries over to the next.
				bool firstToolGroup = true;
				foreach(ToolsData toolData in categoryToolData.CategoryTools)
				{
					_CreateNewToolFromToolsData(ref firstToolGroup, categoryToolData.CategoryAndToolsImageList, toolData);
				}
				#endregion
			}
			finally
			{
				if(beganUpdate)
				{
					this.MainToolbarsManager.EndUpdate();
				}
			}
		}

		/// <summary>
		/// Adds one tool to a registered category, either at root level or under a parent found by
		/// parentToolID. Null images or data, or an unknown categoryID, return without change. The
		/// images are copied into the category list before the parent is looked up, so an unknown
		/// parent returns after they were already added.
		/// </summary>
		public void CategoryAddTool(Guid categoryID, Guid parentToolID, ImageList toolImages, ToolsData toolData)
		{
			if(toolImages == null || toolData == null)
				return;
			bool beganUpdate = !this.MainToolbarsManager.IsUpdating;
			try
			{
				if(beganUpdate)
				{
					this.MainToolbarsManager.BeginUpdate();
				}

				CategoryToolsData categoryData = this.mCategoriesById[categoryID] as CategoryToolsData;
				if(categoryData == null)
					return;

				// Add the tool image to category image list.
				toolData.ToolImageIndex = categoryData.CategoryAndToolsImageList.Images.Add(toolImages.Images[toolData.ToolImageIndex],toolImages.TransparentColor);
				if(toolData.SubOrHowTools!=null)
				{
					foreach(ToolsData subTool in toolData.SubOrHowTools)
					{
						subTool.ToolImageIndex = categoryData.CategoryAndToolsImageList.Images.Add(toolImages.Images[subTool.ToolImageIndex],toolImages.TransparentColor);
						if(subTool.SubOrHowTools!=null)
						{
							foreach(ToolsData subHowTool in subTool.SubOrHowTools)
							{
								subHowTool.ToolImageIndex = categoryData.CategoryAndToolsImageList.Images.Add(toolImages.Images[subHowTool.ToolImageIndex],toolImages.TransparentColor);
							}
						}
					}
				}

				if(categoryData.CategoryTools == null)
				{
					categoryData.CategoryTools = new ToolsDataList(1);
				}

				if(parentToolID == Guid.Empty)
				{
					// No parent, so just add at root level.
					int newID = categoryData.CategoryTools.Add(toolData);

					// Root-level tools added here are created with firstToolGroup false.
					bool firstToolGroup = false;
					this._CreateNewToolFromToolsData(ref firstToolGroup, categoryData.CategoryAndToolsImageList, toolData);
					return;
				}

				// The parent is searched among the root tools, then one level down in their
				// SubOrHowTools; deeper tools are not found as parents.
				ToolsData parentData = categoryData.CategoryTools[parentToolID];
				if(parentData == null)
				{
					// No data yet, so maybe it's a sub-tool.
					foreach(ToolsData td in categoryData.CategoryTools)
					{
						if(td.SubOrHowTools!=null)
						{
							parentData = td.SubOrHowTools[parentToolID];
							if(parentData!=null)
							{
								break;
							}
						}
					}
				}
				if(parentData == null)
				{
					return;
				}

				// isNew records that the parent had no child list before this call and is passed
				// on to _CreateMoreToolsForPopupMenu.
				bool isNew = false;
				if(parentData.SubOrHowTools == null)
				{
					isNew = true;
					parentData.SubOrHowTools = new ToolsDataList(1);
				}
				// toolData joins the parent's list before its tool type is checked, so an
				// unsupported type that returns below still stays in the list.
				parentData.SubOrHowTools.Add(toolData);

				// Check for which tool type to add.
				if(parentData.ToolType == ToolsData.TypeOfTool.PopupButton)
				{
					// Popup parents are looked up by GUID key in mCategoryToolsToolbar and assumed to be
					// PopupMenuTool; the cast throws otherwise.
					ToolBase mainToolParent  = this.mCategoryToolsToolbar.Tools[parentToolID.ToString()];

					ToolBase mainTool;
					Appearance appearance = new Appearance();
					if(toolData.ToolType == ToolsData.TypeOfTool.CheckButton)
					{
						mainTool = new StateButtonTool(toolData.ToolID.ToString());
					}
					else if(toolData.ToolType == ToolsData.TypeOfTool.PushButton)
					{
						mainTool = new ButtonTool(toolData.ToolID.ToString());
					}
					else if(toolData.ToolType == ToolsData.TypeOfTool.PopupButton)
					{
						mainTool = new PopupMenuTool(toolData.ToolID.ToString());
					}
					else
					{
						return;
					}

					appearance.Image = categoryData.CategoryAndToolsImageList.Images[toolData.ToolImageIndex];
					mainTool.SharedProps.AppearancesSmall.Appearance = appearance;
					mainTool.SharedProps.Caption = toolData.ToolName;
					// The first child in the parent's list starts checked, but only when it is a
					// StateButtonTool. The tool is added to the manager before its instance is
					// placed in the parent popup by key.
					mainTool.SharedProps.CustomizerCaption = toolData.ToolName;

					// Set a default checked state if this is the first item.
					if(toolData == parentData.SubOrHowTools[0] && mainTool is StateButtonTool)
					{
						((StateButtonTool)mainTool).Checked = true;
					}

					// Add main tool to manager tools.
					int mtIndex = this.MainToolbarsManager.Tools.Add(mainTool);

					// Add the popup menu tools.
					ToolBase sharedTool = ((PopupMenuTool)mainToolParent).Tools.AddTool(mainTool.Key);

					if(sharedTool != null)
					{
						if(toolData.FirstInGroup)
							sharedTool.InstanceProps.IsFirstInGroup = true;
					}

					// Check if sub-items need to be handled.
					if(toolData.SubOrHowTools!=null)
					{
						_CreateMoreToolsForPopupMenuRecursively(categoryData.CategoryAndToolsImageList, toolData);
					}
				}
				else
				{
					// Add only to the popup menus.
					_CreateMoreToolsForPopupMenu(categoryData.CategoryAndToolsImageList, toolData, isNew);
				}
			}
			finally
			{
				// ToolClick is re-enabled here even though this method never disables it.
				this.MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.ToolClick, true);

				if(beganUpdate)
				{
					this.MainToolbarsManager.EndUpdate();
				}
			}
		}


		/// <summary>
		/// Enables or disables the tool whose key is the Guid's default string form, the format
		/// used when category tools are created. Because SharedProps is shared, every instance of
		/// the tool on toolbars and menus changes together. Guid.Empty throws.
		/// </summary>
		public void CategoryEnableTool(Guid guid, bool enable)
		{
			if(guid == Guid.Empty)
			{
				throw new BaseArgumentOutOfRangeException("Invalid Guid.");
			}
			string key = guid.ToString();
			ToolBase tool = this.MainToolbarsManager.Tools[key];
			if(tool!=null)
			{
				tool.SharedProps.Enabled = enable;
			}
		}

		/// <summary>
		/// Same lookup and Guid.Empty check as CategoryEnableTool, applied to visibility of all
		/// instances of the tool.
		/// </summary>
		public void CategoryVisibleTool(Guid guid, bool visible)
		{
			if(guid == Guid.Empty)
			{
				throw new BaseArgumentOutOfRangeException("Invalid Guid.");
			}
			string key = guid.ToString();
			ToolBase tool = this.MainToolbarsManager.Tools[key];
			if(tool!=null)
			{
				tool.SharedProps.Visible = visible;
			}
		}
		#endregion
		#endregion
	}
}
