namespace Brivelin.CyApp
{
    #region Using Directives

    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.ComponentModel;
    using System.Windows.Forms;
    using System.Resources;
    using Infragistics.Win;
    using Infragistics.Win.UltraWinDock;
    using Infragistics.Win.UltraWinEditors;
    using Infragistics.Win.UltraWinToolbars;
    using Infragistics.Win.UltraWinStatusBar;
    using Brivelin.CyCore;
    using Brivelin.CyCore.PlugIn;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyGUI;
    using Brivelin.CyGUI.Controls;
    using Brivelin.CyMath;
    using Brivelin.CyDocMan;
    using Brivelin.CyAEC;
    using Brivelin.PrilaZo;
    using SimpleObjList = System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<Infragistics.Win.UltraWinToolbars.ToolBase, Brivelin.CyCore.PlugIn.ToolsData>>;

    #endregion


    /// <summary>
    /// Main form  of the application. Is an MDI-container.
    /// </summary>
    public partial class MDIParent : System.Windows.Forms.Form, Brivelin.CyCore.IMDIParent
    {
        #region Handling of plug-ins

        /// <summary>
        /// Shows or hides a tool of the toolbars manager.
        /// </summary>
        /// <param name="toolKey">Key of the tool.</param>
        /// <param name="visible">True to show the tool, false to hide it.</param>
        public void CategoryVisibleTool(string toolKey, bool visible)
        {
            try
            {
                ToolBase tool = this.MainToolbarsManager.Tools[toolKey];
                if (tool != null)
                {
                    tool.SharedProps.Visible = visible;
                }
            }
            catch
            {
                // ignore
            }
        }

        /// <summary>
        /// Return the object of the Guid
        /// </summary>
        /// <param name="guid">GUID of the tool (ToolIdentifier)</param>
        /// <returns>Object of the tool</returns>
        public object CategoryGetToolObject(Guid guid)
        {
            if (guid == System.Guid.Empty)
            {
                throw new BaseArgumentOutOfRangeException(MyResources.GetString("MDIParentForm_ArgumentOutOfRangeException_GUIDIsEmpty"));
            }
            string s = guid.ToString();
            ToolBase tool = this.MainToolbarsManager.Tools[s];
            if (tool != null)
            {
                return tool;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Adds a button to the How-toolbar temporarily.
        /// </summary>
        /// <param name="buttonDescriptor">Description of the button.</param>
        public void AddTemporaryHowButton(ButtonDescriptor buttonDescriptor)
        {
            Infragistics.Win.Appearance buttonAppearance = new Infragistics.Win.Appearance();
            ToolBase tool;

            if (buttonDescriptor.ButtonType == ButtonType.CheckButton)
            {
                tool = new StateButtonTool(buttonDescriptor.ButtonGuid.ToString());
            }
            else if (buttonDescriptor.ButtonType == ButtonType.PushButton)
            {
                tool = new ButtonTool(buttonDescriptor.ButtonGuid.ToString());
            }
            else if (buttonDescriptor.ButtonType == ButtonType.PopupButton)
            {
                tool = new PopupMenuTool(buttonDescriptor.ButtonGuid.ToString());
            }
            else
            {
                return;
            }

            buttonAppearance.Image = buttonDescriptor.ButtonImage;
            tool.SharedProps.AppearancesSmall.Appearance = buttonAppearance;
            tool.SharedProps.Caption = MyResources.GetString("MDIParentForm_UltraToolbarsManager_HOW1_Button_PlugIn") + buttonDescriptor.ToolTip;
            tool.SharedProps.CustomizerCaption = tool.SharedProps.Caption;
            tool.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True;

            try
            {
                if (!MainToolbarsManager.Tools.Exists(tool.Key))
                {
                    MainToolbarsManager.Tools.Add(tool);
                    this.mMainToolbar.Tools.AddTool(tool.Key);
                }
            }
            catch (Exception ex)
            {
                DialogResult res = MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Removes a temporarily-added button from the How-Toolbar.
        /// </summary>
        /// <param name="guid">GUID of the button (ToolIdentifier).</param>
        public void RemoveTemporaryHowButton(Guid guid)
        {
            if (guid == System.Guid.Empty)
            {
                throw new BaseArgumentException(MyResources.GetString("MDIParentForm_ArgumentException_GUIDIsEmpty"), MyResources.GetString("MDIParentForm_ArgumentOutOfRangeException_GUIDIsEmpty"));
            }
            string s = guid.ToString();
            if (MainToolbarsManager.Tools.Exists(s))
            {
                ToolBase tool = this.MainToolbarsManager.Tools[s];
                if (tool != null)
                {
                    this.mMainToolbar.Tools.Remove(tool);
                    this.MainToolbarsManager.Tools.Remove(tool);
                }
            }
        }

        /// <summary>
        /// Enables and disables the buttons of the modification toolbar depending on the current selection.
        /// </summary>
        /// <param name="updateToolbarsManager">If checked, the UltraToolbarsManager is updated.</param>
        public void UpdateModificationHowButtons(bool updateToolbarsManager)
        {
            Document doc = Brivelin.CyCore.Application.ActiveDocument;
            BaseObjectCollList baseObjColl = null;
            Modifications modif = Modifications.None;
            bool selectedObjectsAreOneGroup = false; // used to detect empty and non-group selections
            if (doc != null)
            {
                modif = doc.GetSelectedObjectsModifications();
                baseObjColl = doc.SelectedObjects;
                selectedObjectsAreOneGroup = doc.SelectedObjectsAreOneGroup;
            }
            try
            {
                if (!MainToolbarsManager.IsUpdating)
                {
                    MainToolbarsManager.BeginUpdate();
                }
                foreach (ToolBase toolBase in this.mMainToolbar.Tools)
                {
                    if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_Move"))
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.MoveX | Modifications.MoveY));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_Rotate") || toolBase.Key == MyResources.GetString("MDIParentForm_ToolBase_RotateRadians"))
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.RotateZ));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParentForm_ToolBase_ResizeScale") || toolBase.Key == MyResources.GetString("MDIParentForm_ToolBase_ResizeSize"))
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.Transform));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParentForm_ToolBase_ReflectX") || toolBase.Key == MyResources.GetString("MDIParentForm_ToolBase_ReflectY"))
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.MirrorByAxis));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaption5") || toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaption6") || toolBase.Key == MyResources.GetString("MDIParent_ToolBase_FlipHorizontal") || toolBase.Key == MyResources.GetString("MDIParent_ToolBase_FlipVertical"))
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.Combine));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParentForm_ToolBase_OrderFront"))
                    {
                        ModificationsMoveTool(toolBase, baseObjColl != null && baseObjColl.Count > 1 && !selectedObjectsAreOneGroup);
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParentForm_ToolBase_OrderBack"))
                    {
                        ModificationsMoveTool(toolBase, selectedObjectsAreOneGroup);
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaption7")) // Buzz
                    {
                        ModificationsMoveTool(toolBase, baseObjColl != null && baseObjColl.Count == 1 && FlagSet.AnyFlagsSet(modif, Modifications.ArteryHeartCouplingOut));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaption8")) // Snap
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.Geometry));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaptionGroup")) // Group
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.SelectionSimple));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaptionUngroup")) // Ungroup
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.SelectionGroup));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaptionAlign"))
                    {
                        ModificationsMoveTool(toolBase, selectedObjectsAreOneGroup);
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaption1")) // Align:
                    {
                        ModificationsMoveTool(toolBase, baseObjColl != null && baseObjColl.Count == 2 && FlagSet.AnyFlagsSet(modif, Modifications.Combined));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaption11")) // ChangeBendRadii:
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.Geometry));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_ProceduralLine")) // Procedural line:
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.MarkerA));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_ProceduralArea")) // Procedural area:
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.MarkerV));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_ProceduralConvex")) // Procedural convex/concave:
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.Geometry));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaptionChamber")) // Chamber:
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.All));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaptionLateral")) // Lateral:
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.All));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaptionSynchronize")) // Synchronize IDs:
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.ID));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaptionCreateAllConnections")) // CreateAllConnections
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.RelAll));
                    }
                    else if (toolBase.Key == MyResources.GetString("MDIParent_ToolBase_HowemenuitemCaptionRemoveAllConnections")) // RemoveAllConnections
                    {
                        ModificationsMoveTool(toolBase, FlagSet.AnyFlagsSet(modif, Modifications.RelAll));
                    }
                }
            }
            finally
            {
                if (updateToolbarsManager)
                {
                    if (MainToolbarsManager.IsUpdating)
                    {
                        MainToolbarsManager.EndUpdate();
                    }
                }
            }
        }

        /// <summary>
        /// Set the mode to select objects.
        /// </summary>
        /// <param name="updateToolbarsManager">If checked, the UltraToolbarsManager is updated.</param>
        public void SetSelectionMode(bool updateToolbarsManager)
        {
            try
            {
                if (!MainToolbarsManager.IsUpdating)
                {
#if DEBUG
                    System.Diagnostics.Trace.WriteLine("");
                    System.Diagnostics.Trace.WriteLine("SetSelectionMode");
                    System.Diagnostics.Trace.IndentLevel = 1;
#endif
                    MainToolbarsManager.BeginUpdate();
                }
                MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.ToolClick, false);

                ClearStateButtonToolGroup();
                CheckToolInGroup(this.mSingleViewTool, this.mCategoryToolsToolbar, false);

                ResetModificationToolbarButtons();

                // activate application modification button:
                foreach (ToolBase tB in this.mMainToolbar.Tools)
                {
                    if (tB.Key == MyResources.GetString("MDIParentForm_ApplicationModification")) // Application modification
                    {
                        tB.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True;
                        tB.SharedProps.Enabled = true;
                        this.mShownSubTools.Add(tB);
                        ((StateButtonTool)tB).Checked = true;
                        break;
                    }
                }

                UpdateModificationHowButtons(false);
            }
            finally
            {
                MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.ToolClick, true);
                if (updateToolbarsManager)
                {
                    if (MainToolbarsManager.IsUpdating)
                    {
                        MainToolbarsManager.EndUpdate();
                    }
                }
#if DEBUG
                System.Diagnostics.Trace.IndentLevel = 0;
#endif
            }
        }

        /// <summary>
        /// Adds a menu entry of a plug in to the main menu.
        /// </summary>
        /// <param name="menuEntry">Descriptor of the menu entry.</param>
        public void AddPlugInMenuEntry(PlugInMenuEntry menuEntry)
        {
            if (menuEntry == null)
            {
                throw new BaseArgumentNullException(MyResources.GetString("MDIParent_TypeMenuOfPlugInException"));
            }

            if (menuEntry.Name == null || menuEntry.Name == string.Empty)
            {
                throw new BaseArgumentOutOfRangeException(MyResources.GetString("MDIParent_NameOfPlugInMenuItemException"));
            }

            if (menuEntry.EventHandler == null)
            {
                throw new BaseArgumentOutOfRangeException(MyResources.GetString("MDIParent_EventHandlerOfPlugInMenuItemException"));
            }
            PopupMenuTool popupTool = null;

            // true iff you need a separator:
            bool popupToolSepQ = false;

            switch (menuEntry.Category)
            {
                case MenuCategories.File:
                    if (this.mFilePlugInEntries == null)
                    {
                        this.mFilePlugInEntries = new StringObjectDictionary();
                    }
                    else if (this.mFilePlugInEntries.ContainsKey(menuEntry.Key))
                    {
                        throw new BaseArgumentOutOfRangeException(MyResources.GetString("MDIParent_KeyOfPlugInMenuItemException"), MyResources.GetString("MDIParentForm_Parameter_Item"));
                    }
                    this.mFilePlugInEntries.Add(menuEntry.Key, menuEntry);

                    PopupMenuTool tempTool = this.mMenuToolbar.Tools[A.MR.L(9215)] as PopupMenuTool;	// the File menu, keyed as the designer makes it
                    if (tempTool != null && ((int)menuEntry.SubCategory) == 110)
                    {
                        PopupMenuTool importTool = tempTool.Tools[MyResources.GetString("MDIParent_Import")] as PopupMenuTool;
                        if (importTool != null)
                        {
                            popupTool = importTool;
                            popupTool.SharedProps.Enabled = true;
                        }
                    }
                    break;
                case MenuCategories.PlugInAnalysisMenu:
                    if (this.mAnalysisPlugInEntries == null)
                    {
                        this.mAnalysisPlugInEntries = new StringObjectDictionary();
                    }
                    else if (this.mAnalysisPlugInEntries.ContainsKey(menuEntry.Key))
                    {
                        throw new BaseArgumentOutOfRangeException(MyResources.GetString("MDIParent_KeyOfPlugInMenuItemException"), MyResources.GetString("MDIParent_ToolBase_AnalysisMenu"));
                    }
                    this.mAnalysisPlugInEntries.Add(menuEntry.Key, menuEntry);

                    PopupMenuTool analysisTool = this.mMenuToolbar.Tools[MyResources.GetString("MDIParentForm_ToolBase_ANALYSIS")] as PopupMenuTool;
                    if (analysisTool != null && ((int)menuEntry.SubCategory) == 400)
                    {
                        popupTool = analysisTool;
                        popupToolSepQ = this.mAnalysisPlugInEntries.Count == 1;
                    }
                    break;
                case MenuCategories.PlugInIntervalMenu:
                    if (this.mIntervalPlugInEntries == null)
                    {
                        this.mIntervalPlugInEntries = new StringObjectDictionary();
                    }
                    else if (this.mIntervalPlugInEntries.ContainsKey(menuEntry.Key))
                    {
                        throw new BaseArgumentOutOfRangeException(MyResources.GetString("MDIParent_KeyOfPlugInMenuItemException"), MyResources.GetString("MDIParentForm_Parameter_Item"));
                    }

                    this.mIntervalPlugInEntries.Add(menuEntry.Key, menuEntry);

                    PopupMenuTool intervalMenu = this.mMenuToolbar.Tools[MyResources.GetString("MDIParentForm_ToolBase_INTERVAL")] as PopupMenuTool;
                    if (intervalMenu != null)
                    {
                        if (((int)menuEntry.SubCategory) == 610 || ((int)menuEntry.SubCategory) == 611)
                        {
                            PopupMenuTool tempIntervalTool = intervalMenu.Tools[MyResources.GetString("MDIParent_EditWindows")] as PopupMenuTool;
                            if (tempIntervalTool == null)
                            {
                                break;
                            }

                            if (((int)menuEntry.SubCategory) == 610)
                            {
                                popupTool = tempIntervalTool.Tools[MyResources.GetString("MDIParent_ShowControlDetail")] as PopupMenuTool;
                            }
                            else if (((int)menuEntry.SubCategory) == 611)
                            {
                                popupTool = tempIntervalTool.Tools[MyResources.GetString("MDIParent_IntervalInformation")] as PopupMenuTool;
                            }

                            tempIntervalTool.SharedProps.Enabled = true;
                        }
                        else if (((int)menuEntry.SubCategory) == 620)
                        {
                            popupTool = intervalMenu.Tools[MyResources.GetString("MDIParentForm_ToolBase_StartValues")] as PopupMenuTool;
                        }
                        else if (((int)menuEntry.SubCategory) == 630)
                        {
                            popupTool = intervalMenu.Tools[MyResources.GetString("MDIParentForm_ToolBase_Parameterization")] as PopupMenuTool;
                        }
                        else if (((int)menuEntry.SubCategory) == 650)
                        {
                            popupTool = intervalMenu.Tools[MyResources.GetString("MDIParent_ExternalSignals")] as PopupMenuTool;
                        }
                        else if (((int)menuEntry.SubCategory) == 640)
                        {
                            popupTool = intervalMenu.Tools[MyResources.GetString("MDIParent_Transitions")] as PopupMenuTool;
                        }
                    }
                    break;
                case MenuCategories.PlugInWizardMenu:
                    if (this.mWizardPlugInEntries == null)
                    {
                        this.mWizardPlugInEntries = new StringObjectDictionary();
                    }
                    else if (this.mWizardPlugInEntries.ContainsKey(menuEntry.Key))
                    {
                        throw new BaseArgumentOutOfRangeException(MyResources.GetString("MDIParent_KeyOfPlugInMenuItemException"), MyResources.GetString("MDIParentForm_Parameter_Item"));
                    }
                    this.mWizardPlugInEntries.Add(menuEntry.Key, menuEntry);

                    PopupMenuTool wizardTool = this.mMenuToolbar.Tools[MyResources.GetString("MDIParentForm_ToolBase_WIZARD")] as PopupMenuTool;
                    if (wizardTool != null && ((int)menuEntry.SubCategory) == 710)
                    {
                        PopupMenuTool tempWizardTool = wizardTool.Tools[MyResources.GetString("MDIParent_Wizards")] as PopupMenuTool;
                        if (tempWizardTool != null)
                        {
                            popupTool = tempWizardTool;
                            popupTool.SharedProps.Enabled = true;
                        }
                    }
                    break;
                case MenuCategories.Help:
                    if (this.mHelpPlugInEntries == null)
                    {
                        this.mHelpPlugInEntries = new StringObjectDictionary();
                    }
                    else if (this.mHelpPlugInEntries.ContainsKey(menuEntry.Key))
                    {
                        throw new BaseArgumentOutOfRangeException(MyResources.GetString("MDIParent_KeyOfPlugInMenuItemException"), MyResources.GetString("MDIParentForm_Parameter_Item"));
                    }
                    this.mHelpPlugInEntries.Add(menuEntry.Key, menuEntry);

                    PopupMenuTool helpTool = this.mMenuToolbar.Tools[A.MR.L(6296)] as PopupMenuTool;	// the Help menu, keyed as the designer makes it
                    if (helpTool != null && menuEntry.SubCategory == SubMenuCategories.PlugInHelp)
                    {
                        popupTool = helpTool;
                        popupToolSepQ = this.mHelpPlugInEntries.Count == 1;
                    }
                    break;
            } // switch (menuEntry.Category)

            if (popupTool != null)
            {
                popupTool.SharedProps.Enabled = true;
                ButtonTool newTool = new ButtonTool(menuEntry.Key);
                newTool.SharedProps.Caption = menuEntry.Name;
                this.MainToolbarsManager.Tools.Add(newTool);

                ToolBase newEntry = popupTool.Tools.AddTool(menuEntry.Key);

                if (popupToolSepQ)
                {
                    // first entry of analysis tool only:
                    popupTool.Tools[menuEntry.Key].InstanceProps.IsFirstInGroup = true;
                }
            }
        }

        /// <summary>
        /// Adds a modification toolbar to the main window. If not available
        /// in the Infragistics.Win.UltraWinToolbars.UltraToolbarsManager, a new one
        /// will be added.
        /// </summary>
        /// <param name="categoryName">The name of the category (this is the name of the
        /// button to select this tool-category in the PlugIn toolstrip).</param>
        /// <param name="categoryImageIndex">The index 
        /// in the ImageList of the tool. If there is no
        /// button for the category, this index of the
        /// image in the category ImageList is the image
        /// of the category-button.</param>
        /// <param name="categoryImages">The ImageList 
        /// with the images for the category.</param>
        /// <param name="tool">The description of the 
        /// tool. May be null, then only the new category button will be created.</param>
        public void ModificationToolbarAddTool(string categoryName,
            int categoryImageIndex,
            System.Windows.Forms.ImageList categoryImages,
            ToolsData tool)
        {
            if (categoryName == null || categoryImageIndex < 0 || categoryImages == null)
            {
                return;
            }

            StateButtonTool buttonTool = null;
            SimpleObjList docBarModifications = null;

            foreach (ToolBase toolBase in this.cf.Tools)
            {
                if (toolBase.Key == categoryName)
                {
                    // retrieve the toolbase and the dictionary containing the appropriate tools:
                    buttonTool = toolBase as StateButtonTool;
                    foreach (KeyValuePair<ToolBase, SimpleObjList> temp in this._toolsHandlers)
                    {
                        if (temp.Key.Key == toolBase.Key)
                        {
                            docBarModifications = temp.Value;
                            break;
                        }
                    }
                    if (docBarModifications != null)
                    {
                        break;
                    }
                    throw new BaseInvalidOperationException(MyResources.GetString("MDIParent_ExceptionModificationToolbar"));
                }
            } // foreach (ToolBase toolBase in this.cf.Tools)

            // create a new tool category (state button tool)
            if (buttonTool == null)
            {
                buttonTool = new StateButtonTool(categoryName);
                Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
                appearance.Image = categoryImages.Images[categoryImageIndex];
                buttonTool.SharedProps.AppearancesSmall.Appearance.Image = appearance.Image;
                buttonTool.SharedProps.Caption = categoryName;
                buttonTool.SharedProps.CustomizerCaption = categoryName;
                this.MainToolbarsManager.Tools.Add(buttonTool);
                this.cf.Tools.AddTool(buttonTool.Key);

                docBarModifications = new SimpleObjList();
                this._toolsHandlers.Add(new KeyValuePair<ToolBase, SimpleObjList>(buttonTool, docBarModifications));
            }

            if (tool == null)
            {
                // no empty modification buttons now
                return;
            }

            // now the description of a tool
            Infragistics.Win.Appearance newAppearance = new Infragistics.Win.Appearance();
            ToolBase newTool = new StateButtonTool(tool.ToolID.ToString());

            // set button image
            newAppearance.Image = categoryImages.Images[tool.ToolImageIndex];
            newTool.SharedProps.AppearancesSmall.Appearance = newAppearance;

            newTool.SharedProps.Caption = tool.ToolName;
            newTool.SharedProps.CustomizerCaption = tool.ToolName;
            newTool.SharedProps.Enabled = false;
            if (tool.DisplayStyle == ToolsData.ToolStyle.ImageAndText)
            {
                newTool.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            }
            this.MainToolbarsManager.Tools.Add(newTool);
            this.mModificationToolbar.Tools.AddTool(newTool.Key);
            this.mModificationToolbar.Tools[newTool.Key].InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False;

            docBarModifications.Add(new KeyValuePair<ToolBase, ToolsData>(newTool, tool));

            A.ToolBarSettingsApplier.ApplySetting(tool.ToolID.ToString(), tool.ToolBarSetting, this.MainToolbarsManager.Tools);
        }

        /// <summary>
        /// Selects a toolbar for creating and changing object-selection.
        /// </summary>
        /// <param name="categoryName">
        /// The name of the category. This name
        /// is the key of the tool button for 
        /// selecting the category.
        /// </param>
        public void ModificationToolbarSelectCategory(string categoryName)
        {
            if (categoryName == null || categoryName == "")
            {
                return;
            }

            foreach (ToolBase toolB in this.cf.Tools)
            {
                if (toolB.Key == categoryName)
                {
                    StateButtonTool stateTmp = toolB as StateButtonTool;
                    if (stateTmp == null || stateTmp.Checked)
                    {
                        break;
                    }
                    stateTmp.Checked = true;
                    return;
                }
            }
        }

        /// <summary>
        /// Adds a tool to a toolbar.
        /// </summary>
        /// <param name="toolBar">
        /// The toolbar the tool ist to ba added to.
        /// </param>
        /// <param name="toolImage">
        /// The image of the tool.
        /// </param>
        /// <param name="toolDescriptor">
        /// The data-descriptor of the tool.
        /// </param>
        /// <param name="position">
        /// The position of the tool in the toolbar. 
        /// <list type="bullet">
        /// <item><description>
        /// &lt;0 appends the tool ad the end of the toolbar.
        /// </description></item>
        /// <item><description>
        /// &gt;=0 adds the tool to the specified postion in 
        /// the toolbar.
        /// </description></item>
        /// </list>
        /// </param>
        public void ToolbarAddTool(
            ApplicationToolbars toolBar,
            System.Drawing.Image toolImage,
            ToolsData toolDescriptor,
            int position)
        {
            if (toolImage == null)
            {
                throw new BaseArgumentNullException(MyResources.GetString("MDIParent_ToolbarAddTool_toolImage_Exception"));
            }
            if (toolDescriptor == null)
            {
                throw new BaseArgumentNullException(MyResources.GetString("MDIParent_ToolbarAddTool_toolDescriptor_Exception"));
            }
            if (toolDescriptor.ToolID == System.Guid.Empty)
            {
                throw new BaseArgumentException(MyResources.GetString("MDIParent_ToolbarAddTool_toolDescriptorToolID_Exception"));
            }
            bool beganUpdate = !MainToolbarsManager.IsUpdating;
            try
            {
                if (beganUpdate)
                {
                    MainToolbarsManager.BeginUpdate();
                }
                UltraToolbar toolbar = null;

                if (toolBar == ApplicationToolbars.Standard)
                {
                    toolbar = MainToolbarsManager.Toolbars[MyResources.GetString("MDIParentForm_MainMDI_Construct_Toolbar5")];
                }
                else if (toolBar == ApplicationToolbars.AnalysisToolBar)
                {
                    toolbar = MainToolbarsManager.Toolbars[MyResources.GetString("MDIParentForm_MainMDI_Construct_Toolbar_Analysis")];
                }
                else if (toolBar == ApplicationToolbars.IntervalToolBar)
                {
                    toolbar = MainToolbarsManager.Toolbars[MyResources.GetString("MDIParentForm_MainMDI_Construct_Toolbar_Interval")];
                }
                else if (toolBar == ApplicationToolbars.Window)
                {
                    toolbar = mAppViewControlToolbar;	// the window toolbar (the core's graphics and perspective view tools)
                }
                if (toolbar == null)
                {
                    // unknown toolbar
                    return;
                }

                ToolBase tool = null;
                Infragistics.Win.Appearance newAppearance = new Infragistics.Win.Appearance();
                if (toolDescriptor.ToolType == ToolsData.TypeOfTool.CheckButton)
                {
                    tool = new StateButtonTool(toolDescriptor.ToolID.ToString());
                }
                else if (toolDescriptor.ToolType == ToolsData.TypeOfTool.PushButton)
                {
                    tool = new ButtonTool(toolDescriptor.ToolID.ToString());
                }
                else if (toolDescriptor.ToolType == ToolsData.TypeOfTool.PopupButton)
                {
                    tool = new PopupMenuTool(toolDescriptor.ToolID.ToString());
                }
                if (tool == null)
                {
                    return;
                }

                AddToolToCollection(toolImage, toolDescriptor, position, toolbar, tool, newAppearance);
            }
            catch (Exception ex)
            {
                Logging.Log((object)this, MyResources.GetString("MDIParent_ToolbarAddTool_Exception"), ex, LoggingType.Debug);
            }
            finally
            {

                if (beganUpdate)
                {
                    MainToolbarsManager.EndUpdate();
                }
            }
        }

        #endregion

    } // public partial class MDIParent : System.Windows.Forms.Form, Brivelin.CyCore.IMDIParent
}
