using System;
using System.Threading;
using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.PlugIn;
using ViewMap3D = Brivelin.CyCore.ViewMap3D;

namespace Brivelin.CyApp
{
	/// <summary>
	/// The start and close of the main window, its click dispatch, and the actions
	/// ExecuteToolCommand calls.
	/// </summary>
	public partial class MDIParent
	{
		#region Start and close

		/// <summary>
		/// Registers the window with the core and the document loaders, writers and handlers
		/// (MDIParent_startup).
		/// </summary>
		private void RegisterApplicationComponents()
		{
			MDIParent_startup();
		}

		/// <summary>
		/// Runs once the toolbar fields are assigned: the toggles show the settings.
		/// </summary>
		private void setMenuRuntimeStates()
		{
			UpdateSettingsTools();
		}

		/// <summary>
		/// Runs after construction, before the message loop: title, icon and background, the
		/// cultures menu, the document viewer and the pipe listener that opens files other
		/// programs hand over (HandleLoaded then loads the saved toolbars and recent files, and
		/// sets the catalog folders once the loadable file types are known).
		/// </summary>
		internal void PostInitialize()
		{
			_InitDocumentFormUIFromStorage();
			_AddCulturesListToToolbarMenu();
			RegisterDrawManagerToolbox();
			_CreateMDIWinPipeListener();
			this.FormClosed += new FormClosedEventHandler(this.OnClosedMDIParent);
		}

		private void OnClosedMDIParent(object sender, FormClosedEventArgs e)
		{
			WriteConfig();
		}

		/// <summary>
		/// An exception the message loop did not handle: logged and shown, and the program goes on.
		/// </summary>
		private static void OnTrappedApplicationThreadException(object sender, ThreadExceptionEventArgs e)
		{
			Logging.Log(sender, e.Exception.Message + e.Exception.StackTrace, LoggingType.Error);
			MessageBox.Show(Resources.Strings.strApplicationExceptionMsg + Environment.NewLine + e.Exception.Message,
				Resources.Strings.strApplicationExceptionTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
		}

		#endregion Start and close

		#region Click dispatch

		private void OnToolbarToolClick(object sender, ToolClickEventArgs e)
		{
			if (e.Tool != null)
				HandleToolClick(e.Tool, MouseButtons.Left);
		}

		// The rest of the chain: MDIParent.ClickBypass.cs's handlers (category menu, plug-in tools by id, the
		// cultures menu, plug-in menu entries). The bookkeeping before a click (L) is in no file
		// and does nothing; after it (M) the toolbars update a handler left open ends (a category
		// click ends in SetSelectionMode(false), which leaves its update to the caller).
		private bool ex(ToolBase tool, MouseButtons button) { return _bypass_this(tool, button); }
		private bool ew(ToolBase tool, MouseButtons button) { return _bypass_this10(tool, button); }
		private bool L(StateButtonTool tool) { return _bypass_this2(tool); }
		private bool M(ToolBase tool) { return _bypass_this0(tool); }
		private bool fa(ToolBase tool) { return _bypass_this1(tool); }
		private void L(ToolBase tool, MouseButtons button) { }
		private void M(ToolBase tool, MouseButtons button)
		{
			if (MainToolbarsManager.IsUpdating)
				MainToolbarsManager.EndUpdate();
		}

		private void InvokeToolHandler(object toolHandler, IView activeView, Guid toolGuid, CategoryToolsData categoryData, ToolsData toolData)
		{
			_ButtonToolClick(toolHandler, activeView, toolGuid, categoryData, toolData);
		}

		private void ShowToolMenu(ToolsData toolData, CategoryToolsData categoryData)
		{
			_ButtonToolClick(toolData, categoryData);
		}

		/// <summary>
		/// Whether the views show object tool tips: the state of the tool that records it (mToolTipEnabled).
		/// </summary>
		internal bool ToolTipEnabled
		{
			get { return mToolTipEnabled; }
		}

		#endregion Click dispatch

		#region Actions ExecuteToolCommand calls

		// No file shows what these do: the click only shows and checks the sub-tool (F), or does
		// nothing further (DL).
		private void F() { }
		private void DL() { }

		#endregion Actions ExecuteToolCommand calls

		#region The readable helpers under the names the other parts call

		private void ExecuteItemClick(ToolBase checkedTool, UltraToolbar toolbar, bool visibleOnly)
		{
			CheckToolInGroup(checkedTool, toolbar, visibleOnly);
		}

		private void SetCurrentViewToggles(bool enabled, ViewMap3D viewMap)
		{
			UpdateViewTools(enabled, viewMap);
		}

		private void InitializeApplicationMRU()
		{
			_LoadSettings();
		}

		private void CallPlugInToolsHandler(object toolHandler, IView activeView, Guid toolGuid, CategoryToolsData categoryData, ToolsData toolData)
		{
			_ButtonToolClick(toolHandler, activeView, toolGuid, categoryData, toolData);
		}

		private void InvokeCategoryToolHandler(object toolHandler, IView activeView, Guid toolGuid, CategoryToolsData categoryData, ToolsData toolData)
		{
			_ButtonToolClick(toolHandler, activeView, toolGuid, categoryData, toolData);
		}

		/// <summary>
		/// Opens the file a second start or another program handed over through the pipe.
		/// </summary>
		private void _OpenMDIWinPipeFirstDocument()
		{
			string fileName = mEditedDocumentAuxFilename;
			if (!string.IsNullOrEmpty(fileName) && System.IO.File.Exists(fileName))
				Brivelin.CyCore.Application.DocManager.OpenDocument(fileName);
		}

		#endregion The readable helpers under the names the other parts call
	}
}
