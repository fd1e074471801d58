/*
 * Manages the MDI parent's wave window list popup, the recent-documents list tool, Delete-key
 * handling in a grid, and the placing of descriptor-defined tools and the draw-manager toolbox
 * item. Hovering over the wave window list selects every entry from the top down to the one under
 * the cursor and shows a count text. A left click then calls Redo on the active foil's document
 * once per selected entry and closes the popup. Document activation and deletion both pass the
 * document to WindowList_UpdateAdd, which keeps each file path once, newest first. MenuebarAddTool
 * builds a tool from a ToolsData descriptor and hands it to AddToolToCollection, which registers
 * it with the toolbars manager and places an instance in a menu or toolbar.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.IO;
using Brivelin.CyCore;
using Brivelin.CyCore.PlugIn;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Settings;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinStatusBar;
using Appearance = Infragistics.Win.Appearance;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.CyApp
{
    public partial class MDIParent : Form, IMDIParent
    {
        #region Event Handler
        /// <summary>
        /// Resets the list whenever its value changes. Only the first entry stays selected, which
        /// matches the single-entry text that MouseMove also shows for a count of one. An empty
        /// list clears the text instead.
        /// </summary>
        private void WaveWindowList_ValueChanged(object sender, EventArgs e)
        {
            mListBox2.ClearSelected();
            if (mListBox2.Items.Count > 0)
            {
                mListBox2.SetSelected(0, true);
                mTextBox2.Text = ResourceHelper.GetString(A.MR.L(12840));
            }
            else mTextBox2.Text = "";
        }

        /// <summary>
        /// Leaving the list clears the selection, so a stale selection is not counted by the redo
        /// loop in MouseUp.
        /// </summary>
        private void WaveWindowList_Leave(object sender, EventArgs e)
        {
            mListBox2.ClearSelected();
        }

        private void WaveWindowList_MouseUp(object sender, MouseEventArgs e)
        {
            //Only react on left mouse click
            if (e.Button != MouseButtons.Left) return;

            // Runs Redo once per selected entry, e.g. 2 selected entries give 2 redo steps, then
            // closes the popup that holds the list.
            for (int count = mListBox2.SelectedIndices.Count, i = 0; i < count; i++)
            {
                ((BaseObject)Application.ActiveFoil).Document.DocUndoManager.Redo();
            }
            ((PopupControlContainerTool)MainToolbarsManager.Tools[A.MR.L(8508)]).ClosePopup();
        }

        private void WaveWindowList_MouseMove(object sender, MouseEventArgs e)
        {
            // Selects a prefix of the list: every entry from index 0 through the one under the
            // cursor stays selected. For example, with the cursor over the third entry, indices 0,
            // 1 and 2 are selected, and a click would redo three steps. If the cursor is below the
            // last entry, the loop runs to the end and all entries stay selected.
            mListBox2.ClearSelected();
            int index = 0;
            while (index < mListBox2.Items.Count)
            {
                mListBox2.SetSelected(index, true);

                Rectangle itemRect = mListBox2.GetItemRectangle(index);
                if (itemRect.Contains(e.X, e.Y))
                    break;

                index++;
            }
            // One selected entry uses the fixed resource text. Any other count, including 0 for an
            // empty list, is formatted into the count text; for example, 3 entries fills the
            // format string with 3 and a second resource string.
            if (mListBox2.SelectedItems.Count == 1)
            {
                mTextBox2.Text = ResourceHelper.GetString(A.MR.L(12840));
            }
            else
            {
                mTextBox2.Text = System.String.Format(
                    A.MR.L(12794), mListBox2.SelectedItems.Count, ResourceHelper.GetString(A.MR.L(12873)));
            }
        }

        #region Document Event
        private void WindowList_UpdateAdd(Document Document)
        {
            if (Document == null) return;

            string documentFileName = Document.DocumentFileName;

            // Both the display name and the file name must be set, otherwise the document is not
            // listed.
            if (Document.DocumentName != null && documentFileName != null)
            {
                try
                {
                    // FileInfo turns the stored name into an absolute path, so the same file
                    // reached by a relative name and by an absolute name gets one key. An invalid
                    // path throws here and is logged below.
                    FileInfo fileInfo = new FileInfo(documentFileName);

                    ListTool lt = MainToolbarsManager.Tools[A.MR.L(6102)] as ListTool;

                    if (lt != null)
                    {
                        // Remove existing entry
                        if (lt.ListToolItems.Exists(fileInfo.FullName))
                        {
                            // The full path is the item key. Removing the old item before
                            // inserting at index 0 keeps each file listed once, with the most
                            // recently touched document first; for example, a file at position 3
                            // moves to position 0 and the entries above it shift down.
                            int n = lt.ListToolItems.IndexOf(fileInfo.FullName);
                            if (n >= 0)
                            {
                                lt.ListToolItems.RemoveAt(n);
                            }
                        }
                        // The key is the full path, but the displayed text is only the file name.
                        ListToolItem li = lt.ListToolItems.Insert(
                            0, fileInfo.FullName, fileInfo.Name);
                    }
                }
                catch (Exception ex)
                {
                    Logging.Log(this,
                        A.MR.L(12904),
                        ex.Message,
                        LoggingType.Error);
                }
            }
        }

        /// <summary>
        /// Runs on activation: refreshes the recent list, switches the toolbox to the draw
        /// manager's document viewer, then gives focus back to the active child window. It needs
        /// mDrawManager, which RegisterDrawManagerToolbox assigns, to be non-null.
        /// </summary>
        private void SetActiveDocument(DocumentEventArgs e)
        {
            if (e == null)
            {
                return;
            }

            WindowList_UpdateAdd(e.Document);
            ActivateToolboxItem(mDrawManager.documentViewer);

            if (ActiveMdiChild != null)
            {
                ActiveMdiChild.Focus();
            }
        }

        private void OnDeleteDocument(DocumentEventArgs e)
        {
            if (e == null)
            {
                return;
            }

            // A deleted document goes through the same step as an activated one, which moves its
            // entry to the front of the list.
            WindowList_UpdateAdd(e.Document);
        }

        private void Grid_KeyUp(object sender, KeyEventArgs e)
        {
            // Only Delete is handled, and other keys pass through unchanged.
            switch (e.KeyCode)
            {
                case (Keys.Delete):
                    // Any failure while deleting is swallowed, including the
                    // NullReferenceException when there is no active document. The key is still
                    // marked handled.
                    try
                    {
                        Application.ActiveDocument.DeleteSelectedObjects();
                    }
                    catch
                    { }
                    e.Handled = true;
                    break;
            }
        }

        #endregion
        #endregion

        public bool FindToolInToolbarSettingMan(ToolBase tb, ref eToolBarSetting setting)
        {
            try
            {
                // setting is written only when a state is found, so on false it keeps the caller's
                // value. An exception logs only the stack trace, with no sender, and reports
                // false.
                A.ToolState e = A.ToolStateLookup.GetToolState(tb);

                if (e != null)
                {
                    setting = e.setting;
                    return true;
                }

                return false;
            }
            catch (Exception exStackTrace)
            {
                Logging.Log(null, exStackTrace.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Returns true only when the tool is marked FUNCTION_NOT_AVAILABLE, after showing the
        /// message. Callers should then skip running the tool. A string from ToolbarToolOnMouseDown gives a specific
        /// message, and any other result uses the generic one.
        /// </summary>
        private bool HandleFunctionNotAvailable(ToolBase tool, System.Windows.Forms.MouseButtons button)
        {
            try
            {
                A.ToolState e = A.ToolStateLookup.GetToolState(tool);

                if (e != null)
                {
                    eToolBarSetting q = e.setting;
                    if (q == eToolBarSetting.FUNCTION_NOT_AVAILABLE)
                    {
                        // ToolbarToolOnMouseDown is called only for unavailable tools. Its result
                        // is cast with as, so a null or non-string result falls back to the
                        // generic message.
                        string os = ToolbarToolOnMouseDown(tool, button) as string;
                        if (os != null)
                        {
                            Document.ShowFunctionNotAvailable(os);
                        }
                        else
                        {
                            Document.ShowFunctionNotAvailable();
                        }
                        return true;
                    }
                }

                return false;
            }
            catch (Exception ex)
            {
                // An exception returns false, including one thrown while showing the message, so
                // the caller would go on to run the tool.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        #region From Business Logic Part
        #region IMainWindow Members

        /// <summary>
        /// Only the TOOLS menubar entry is supported, and any other entry returns without adding
        /// anything. The descriptor's ToolType picks the tool class, and its ToolID string becomes
        /// the tool key.
        /// </summary>
        public void MenuebarAddTool(ApplicationMenubarEntry menubar,
                            Image toolImage,
                            ToolsData toolDescriptor,
                            int position)
        {
            bool beganUpdate = false;
            try
            {
                // An update is begun only if none is running. The finally block ends the update
                // begun here, including after the early returns below.
                if (!MainToolbarsManager.IsUpdating)
                {
                    MainToolbarsManager.BeginUpdate();
                    beganUpdate = true;
                }

                PopupMenuTool menu = null;

                switch (menubar)
                {
                    case ApplicationMenubarEntry.TOOLS: // Tools
                        menu = mMenuToolbar.Tools[A.MR.L(9685)] as PopupMenuTool;
                        break;
                    default:
                        return;
                }


                if (menu == null)
                {
                    return;
                }

                // Create an instance of the ButtonTool class.
                ToolBase newTool = null;
                Appearance appearance = new Appearance();

                // CheckButton gives a StateButtonTool, PushButton a ButtonTool and PopupButton a
                // PopupMenuTool. Any other type leaves newTool null, and the method returns with
                // nothing added.
                if (toolDescriptor.ToolType == ToolsData.TypeOfTool.CheckButton)
                {
                    newTool = new StateButtonTool(toolDescriptor.ToolID.ToString());
                }
                else if (toolDescriptor.ToolType == ToolsData.TypeOfTool.PushButton)
                {
                    newTool = new ButtonTool(toolDescriptor.ToolID.ToString());
                }
                else if (toolDescriptor.ToolType == ToolsData.TypeOfTool.PopupButton)
                {
                    newTool = new PopupMenuTool(toolDescriptor.ToolID.ToString());
                }

                if (newTool == null)
                {
                    return;
                }

                AddToolToCollection(toolImage, toolDescriptor, position, menu, newTool, appearance);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
            finally
            {
                if (beganUpdate)
                {
                    MainToolbarsManager.EndUpdate();
                }
            }
        }

        private void AddToolToCollection(System.Drawing.Image image, ToolsData toolDescriptor, int position, PopupMenuTool menu, ToolBase tool, Appearance appearance)
        {
            AddToolToCollection(image, toolDescriptor, position, menu, null, tool, appearance);
        }

        /// <summary>
        /// Shared worker for both overloads. It sets the image and captions, records the descriptor
        /// under the tool key, registers the root tool once per key, then places an instance. A
        /// non-null menu wins over the toolbar, and with both null the tool is registered but not
        /// placed.
        /// </summary>
        private void AddToolToCollection(System.Drawing.Image image, ToolsData toolDescriptor, int position, PopupMenuTool menu, UltraToolbar toolbar, ToolBase tool, Appearance appearance)
        {
            try
            {
                appearance.Image = image;
                tool.SharedProps.AppearancesSmall.Appearance = appearance;
                // Set some properties for the new tool.
                tool.SharedProps.Caption = toolDescriptor.ToolName;
                tool.SharedProps.CustomizerCaption = toolDescriptor.ToolName;

                //add new tool to ToolSetting
                _toolsEntriesByToolID.Add(new KeyValuePair<string, ToolsData>(tool.Key, toolDescriptor));

                // Add the Tool object to the Tools collection.
                if (!MainToolbarsManager.Tools.Exists(tool.Key))
                {
                    // When a tool with this key already exists, this tool object is not added, so
                    // the instance placed below refers to the existing root tool. The descriptor
                    // was already recorded above either way.
                    int n = MainToolbarsManager.Tools.Add(tool);
                }
                ToolBase newInstance = null;
                if (menu != null)
                {
                    // Add a new instance of the new Tool to the PopupMenuTool.
                    if (position >= 0 && position < menu.Tools.Count)
                    {
                        // Insertion needs a position from 0 to Count-1. For example, with 5 tools,
                        // position 2 places the instance third, while 5 or -1 appends it at the
                        // end.
                        newInstance = menu.Tools.InsertTool(position, tool.Key);
                    }
                    else
                    {
                        newInstance = menu.Tools.AddTool(tool.Key);
                    }
                }
                else if (toolbar != null)
                {
                    // Add a new instance of the new Tool to the toolbar.
                    if (position >= 0 && position < toolbar.Tools.Count)
                    {
                        newInstance = toolbar.Tools.InsertTool(position, tool.Key);
                    }
                    else
                    {
                        newInstance = toolbar.Tools.AddTool(tool.Key);
                    }
                }

                if (newInstance != null)
                {
                    if (toolDescriptor.FirstInGroup)
                    {
                        // The group flag is set on the placed instance, not on the shared
                        // properties, so it affects only this one menu or toolbar position.
                        newInstance.InstanceProps.IsFirstInGroup = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure part way keeps the steps already done; for example, the descriptor
                // entry stays recorded even if adding to the manager then fails.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        private void AddToolToCollection(System.Drawing.Image image, ToolsData toolDescriptor, int position, UltraToolbar toolbar, ToolBase tool, Appearance appearance)
        {
            AddToolToCollection(image, toolDescriptor, position, null, toolbar, tool, appearance);
        }

        /// <summary>
        /// register the drawmanager Windows as Toolboxitem
        /// </summary>
        private void RegisterDrawManagerToolbox()
        {
            try
            {
                string toolName = ResourceHelper.GetString(A.MR.L(12929));
                // The bitmap is read from a resource embedded in MDIParent's assembly. If this
                // throws, this method does not assign mDrawManager, which SetActiveDocument later
                // dereferences.
                System.Drawing.Bitmap img = new Bitmap(typeof(MDIParent), A.MR.L(12958));
                mDrawManager = new CyDocMan.Forms.DrawManager();
                ToolboxItemData t = new ToolboxItemData(mDrawManager, toolName, img);
                AddToolboxItem(t);
            }
            catch (Exception exStackTrace)
            {
                Logging.Log(this, exStackTrace.StackTrace, LoggingType.Error);
            }
        }
        #endregion
        #endregion
    }
}
