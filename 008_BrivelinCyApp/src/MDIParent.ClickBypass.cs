/*
 * Decides how a click on a toolbar or menu tool of the main window is dispatched, with one helper
 * per kind of tool. Each helper returns true when it treats the click as handled and false
 * otherwise. Most of them climb the tool's owner chain to the outermost menu or toolbar, then look
 * the tool up by key in form-level tables to find the delegate to run. These tables are
 * _toolsHandlers, _menuEntryHandlers, _toolsEntriesByToolID and the plug-in menu collections, and
 * their entries are usually passed the active MDI child as an IView. _bypass_this2 instead
 * switches the UI language.
 */
using System;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Serialization;
using Brivelin.PrilaZo.Win32;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.PrilaZo.Configuration;

using Brivelin.MeltaBex;
using System.Drawing;
using System.Collections.Generic;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore;
using System.Globalization;
using System.Text;
using System.Threading;
using System.Diagnostics;
using System.Runtime.InteropServices;
using A;


namespace Brivelin.CyApp
{
    public partial class MDIParent : System.Windows.Forms.Form, Brivelin.CyCore.IMDIParent
    {
        /// <summary>
        /// A get-only auto-property: it can only be assigned in a constructor or an initializer.
        /// </summary>
        internal bool ToolBarLevelDivide
        {
            get;
        }

        /// <summary>
        /// ._bypass_this
        /// </summary>
        /// <param name="_tool"></param>
        /// <param name="_button"></param>
        /// <returns></returns>
        private bool _bypass_this(ToolBase _tool, MouseButtons _button)
        {
            if (_tool == null) return false;
            UltraToolbar _parent = null;
            IView _view = this.ActiveMdiChild as IView;
            if (_tool.OwnerIsToolbar)
            {
                _parent = _tool.Owner as UltraToolbar;
            }
            else if (_tool.OwnerIsMenu)
            {
                ToolBase _temp = _tool;
                while (_temp != null && (_temp.Owner != null && _temp.OwnerIsMenu)) _temp = (_temp.Owner as ToolBase);
                if (_temp != null) _parent = _temp.Owner as UltraToolbar;
            }
            else
            {
                return false;
            }
            if (_parent == null) return false;
            // Only tools on the toolbar keyed MR.L(9112), directly or through its menus, are
            // handled here. Anything else returns false.
            if (_parent.Key != MR.L(9112)) return false;
            // A click on the MR.L(9137) tool itself is consumed and nothing is run.
            if (_tool.Key == MR.L(9137)) return true;
            if (_tool.OwnerIsMenu)
            {
                ToolBase _ownerTool = (ToolBase)_tool.Owner;
                if (_ownerTool.Key == MR.L(9137))
                {
                    // Copies the picked item's small image and caption onto m_popupMenuTool, so
                    // its face shows the current choice.
                    this.m_popupMenuTool.SharedProps.AppearancesSmall.Appearance.Image = _tool.SharedProps.AppearancesSmall.Appearance.Image;
                    this.m_popupMenuTool.SharedProps.Caption = _tool.SharedProps.Caption;
                    // the picked category is the checked one of the menu (its tools answer the clicks below)
                    ExecuteItemClick(_tool, this.m_ultraToolbarMenus, false);
                    List<KeyValuePair<ToolBase, ToolsData>> _handlers = null;
                    // Linear search that matches by key string rather than by tool reference. The
                    // first match wins.
                    foreach (KeyValuePair<ToolBase, List<KeyValuePair<ToolBase, ToolsData>>> _pair in this._toolsHandlers)
                    {
                        if (_pair.Key.Key == _tool.Key)
                        {
                            _handlers = _pair.Value;
                            break;
                        }
                    }
                    if (_handlers != null)
                    {
                        foreach (KeyValuePair<ToolBase, ToolsData> _item in _handlers)
                        {
                            // Each tool in the picked item's handler list is looked up by key in
                            // m_ultraToolbarMenus and made visible. Null results are skipped.
                            ToolBase _menuTool = this.m_ultraToolbarMenus.Tools[_item.Key.Key];
                            if (_menuTool != null)
                            {
                                _menuTool.InstanceProps.Visible = DefaultableBoolean.True;
                            }
                        }
                    }
                    return true;
                }
            }
            StateButtonTool _checkedTool = null;
            foreach (ToolBase _candidate in this.m_popupMenuTool.Tools)
            {
                StateButtonTool _stateButton = _candidate as StateButtonTool;
                if (_stateButton != null && _stateButton.Checked)
                {
                    _checkedTool = _stateButton;
                    break;
                }
            }
            // With no checked state button in m_popupMenuTool, the click is still reported as
            // handled even though nothing runs.
            if (_checkedTool == null) return true;
            List<KeyValuePair<ToolBase, ToolsData>> _checkedHandlers = null;
            foreach (KeyValuePair<ToolBase, List<KeyValuePair<ToolBase, ToolsData>>> _pair in this._toolsHandlers)
            {
                if (_pair.Key.Key == _checkedTool.Key)
                {
                    _checkedHandlers = _pair.Value;
                    break;
                }
            }
            // The same applies when the checked item has no handler list.
            if (_checkedHandlers == null) return true;
            ToolsData _toolsData = null;
            // Stays Guid.Empty, so the handlers are always invoked with an empty id.
            Guid _id = Guid.Empty;
            foreach (KeyValuePair<ToolBase, ToolsData> _item in _checkedHandlers)
            {
                if (_item.Key.Key == _tool.Key)
                {
                    _toolsData = _item.Value;
                    break;
                }
            }
            if (_toolsData != null)
            {
                // Only left and right clicks run anything. Other buttons reach return true with no
                // action.
                if (_button == MouseButtons.Left)
                {
                    if (_toolsData.ToolClickHandler != null)
                    {
                        this.InvokeToolHandler(_toolsData.ToolClickHandler, _view, _id, null, _toolsData);
                    }
                }
                else if (_button == MouseButtons.Right)
                {
                    if (_toolsData.ToolRightClickHandler != null)
                    {
                        this.InvokeToolHandler(_toolsData.ToolRightClickHandler, _view, _id, null, _toolsData);
                    }
                    else
                    {
                        // A right click on a tool that has no right-click handler falls back to
                        // showing the tool's menu.
                        this.ShowToolMenu(_toolsData, null);
                    }
                }
                return true;
            }
            // Reached only when no entry in the checked handler list matched, so the caller still
            // goes on processing the click.
            return false;
        }

        private bool _bypass_this0(ToolBase _tool)
        {
            if (_tool == null) return false;
            UltraToolbar _parent = null;
            if (_tool.OwnerIsToolbar)
            {
                _parent = _tool.Owner as UltraToolbar;
                // A tool placed directly on m_ultraToolbarTools is consumed without running
                // anything.
                if (_parent == this.m_ultraToolbarTools)
                    return true;
                return false;
            }
            else if (_tool.OwnerIsMenu)
            {
                ToolBase _ownerMenu = _tool;
                while (_ownerMenu != null && (_ownerMenu.Owner != null && _ownerMenu.OwnerIsMenu)) _ownerMenu = (_ownerMenu.Owner as ToolBase);
                // _parent stays null if the climb ends at a tool whose owner is not a toolbar, and
                // the check below then returns false.
                if (_ownerMenu != null) _parent = _ownerMenu.Owner as UltraToolbar;
                if (_parent != this.m_ultraToolbarTools) return false;
                // The outermost menu must be a PopupMenuTool, because its key is matched against
                // handler ids.
                PopupMenuTool _pt = _ownerMenu as PopupMenuTool;
                if (_pt == null) return false;
                using (var _entries = this._menuEntryHandlers.GetEnumerator())
                    while (_entries.MoveNext())
                    {
                        FormExecutionV1 _handler = _entries.Current;
                        if (_handler != null)
                        {
                            // A popup belongs to the handler whose Id, turned into a string,
                            // equals the popup's key.
                            if (_handler.Id.ToString() == _pt.Key)
                            {
                                CyCore.PlugIn.MenuEntry _menuEntry = _handler.GetEhandlerByTool(_tool);
                                if (_menuEntry != null)
                                {
                                    if (_menuEntry.ClickHandler != null)
                                    {
                                        IView _view = this.ActiveMdiChild as IView;
                                        // Passes the tool's checked state to the handler. Tools
                                        // that are not StateButtonTool always pass false.
                                        bool _checked = false;
                                        {
                                            StateButtonTool _stateButton = _tool as StateButtonTool;
                                            if (_stateButton != null) _checked = _stateButton.Checked;
                                        }
                                        _menuEntry.ClickHandler(_view, _checked);
                                        // If a matching handler has no entry or no ClickHandler
                                        // for the tool, the loop goes on to later handlers.
                                        return true;
                                    }
                                }
                            }
                        }
                    }
            }
            return false;
        }

        private bool _bypass_this1(ToolBase _tool)
        {
            if (_tool == null) return false;
            string key = _tool.Key;
            // Tools with a null or empty key are never looked up.
            if (key == null || key == string.Empty) return false;
            PopupMenuTool _ownerMenu = _tool.OwningMenu;
            // Follows OwningMenu to the outermost popup, so entries in nested submenus resolve
            // against their top-level menu.
            while (_ownerMenu != null && (_ownerMenu.OwningMenu != null))
            {
                _ownerMenu = _ownerMenu.OwningMenu;
            }
            if (_ownerMenu != null)
            {
                PlugInMenuEntry _item = null;
                // The key of the outermost menu chooses the collection that is searched. A menu
                // key not listed here leaves _item null, and the method returns false.
                if (_ownerMenu.Key == MR.L(7749))
                {
                    if (this.m_contextMenus == null) return false;
                    _item = this.m_contextMenus.GetByKey(key) as PlugInMenuEntry;
                }
                else if (_ownerMenu.Key == MR.L(7879))
                {
                    if (this.m_contextSelectMenus == null) return false;
                    _item = this.m_contextSelectMenus.GetByKey(key) as PlugInMenuEntry;
                }
                else if (_ownerMenu.Key == MR.L(7643))
                {
                    if (this.m_pluginsMenus == null) return false;
                    _item = this.m_pluginsMenus.GetByKey(key) as PlugInMenuEntry;
                }
                else if (_ownerMenu.Key == MR.L(7732))
                {
                    if (this.m_pluginsToolButtons == null) return false;
                    _item = this.m_pluginsToolButtons.GetByKey(key) as PlugInMenuEntry;
                }
                else if (_ownerMenu.Key == MR.L(9215))
                {
                    // the File menu: the plug-ins' import entries, which AddPlugInMenuEntry keeps in mFilePlugInEntries
                    if (this.mFilePlugInEntries == null) return false;
                    _item = this.mFilePlugInEntries.GetByKey(key) as PlugInMenuEntry;
                }
                else if (_ownerMenu.Key == MR.L(6296))
                {
                    // the Help menu: the plug-ins' help entries, kept in mHelpPlugInEntries
                    if (this.mHelpPlugInEntries == null) return false;
                    _item = this.mHelpPlugInEntries.GetByKey(key) as PlugInMenuEntry;
                }
                if (_item != null)
                {
                    if (_item.EventHandler != null)
                    {
                        // An exception thrown by the plug-in handler is caught here, so a faulty
                        // entry cannot stop the click processing.
                        try
                        {
                            _item.EventHandler(this.ActiveMdiChild as IView);
                        }
                        catch (Exception ex)
                        {
                            // Starts from a resource text and replaces it with the plug-in's name
                            // when one is available.
                            string message = ResourceHelper.GetString(MR.L(8622));
                            if (_item.PlugIn != null)
                                if (_item.PlugIn.Name != null)
                                    message = _item.PlugIn.Name;
                            string cap = ResourceHelper.GetString(MR.L(8643));
                            // The format string receives three arguments: the name, the exception
                            // message and the stack trace.
                            string message2 = string.Format(ResourceHelper.GetString(MR.L(8690)), message, ex.Message, ex.StackTrace);
                            DialogResult result = MessageBox.Show(message2, cap, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            // Logged only after the modal message box has been closed.
                            Logging.Log(this, message2, LoggingType.Debug);
                        }
                        // Reported as handled even when the handler threw.
                        return true;
                    }
                }
            }
            return false;
        }

        private bool _bypass_this10(ToolBase _tool, MouseButtons _button)
        {
            if (_tool == null) return false;
            ToolsData _entry = null;
            // Linear scan comparing each dictionary key with the tool key, skipping null keys.
            using (var _entries = this._toolsEntriesByToolID.GetEnumerator())
                while (_entries.MoveNext())
                {
                    KeyValuePair<string, ToolsData> _pair = _entries.Current;
                    if (_pair.Key != null)
                    {
                        if (_pair.Key == _tool.Key)
                        {
                            _entry = _pair.Value; break;
                        }
                    }
                }
            if (_entry != null)
                if (_tool.Key == _entry.ToolID.ToString())
                {
                    IView _view = this.ActiveMdiChild as IView;
                    // Both handlers receive Guid.Empty as the id.
                    if (_button == MouseButtons.Left) { if (_entry.ToolClickHandler != null) { _entry.ToolClickHandler(_view, System.Guid.Empty); } }
                    if (_button == MouseButtons.Right) { if (_entry.ToolRightClickHandler != null) { _entry.ToolRightClickHandler(_view, System.Guid.Empty); } }
                    // Once matched, the click counts as handled for any button, even when no
                    // delegate ran.
                    return true;
                }
            return false;
        }

        private bool _bypass_this2(StateButtonTool _tool)
        {
            if (_tool != null)
            {
                // The language popup is the tool keyed MR.L(4660). Only its own tools are treated
                // as language choices.
                PopupMenuTool _parent = this.MainToolbarsManager.Tools[MR.L(4660)] as PopupMenuTool;
                if (_parent != null)
                {
                    if (_parent.Tools.Exists(_tool.Key))
                    {
                        // The tool key is used as a culture name, so each language tool must be
                        // keyed with a name that CultureInfo accepts.
                        CultureInfo info = new CultureInfo(_tool.Key);
                        // Saves the culture's canonical Name under the value name MR.L(4660).
                        RegistryAccess.SetStringRegistryValue(MR.L(4660), info.Name);
                        // The popup's Tag holds the key of the language that was checked until
                        // now.
                        StateButtonTool _tmp = _parent.Tools[_parent.Tag.ToString()] as StateButtonTool;
                        if (_tmp != null)
                        {
                            // The old tool is unchecked before the new one is checked, so clicking
                            // the current language again leaves it checked.
                            _tmp.Checked = false;
                        }
                        _tool.Checked = true;
                        // Tag is updated so the next switch unchecks the right tool.
                        _parent.Tag = _tool.Key;
                        if (_tmp != null)
                        {
                            // The message box appears only when a different language was picked.
                            if (_tool.Key != _tmp.Key)
                            {
                                DialogResult result = System.Windows.Forms.MessageBox.Show(ResourceHelper.GetString(MR.L(9182)));
                            }
                        }
                        // Changes the UI culture of the current thread only, which affects
                        // resource lookups made after this point.
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo(_tool.Key);
                        return true;
                    }
                }
            }
            return false;
        }
    }
}
