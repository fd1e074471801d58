using System;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.CyCore.PlugIn;

namespace Brivelin.CyApp
{
	/// <summary>
	/// Helpers the start (HandleLoaded), the toolbar clicks (OnToolbarClick) and the close
	/// (OnClosingMDIParent) call and no file holds. Where the calling code shows what a helper does,
	/// it does that; the others (tab-group headers, skins, the HTML and MGL toolbars, the command
	/// line files) belong to a version of the window whose parts are in no file: they change
	/// nothing, so the calls go on.
	/// </summary>
	public partial class MDIParent
	{
		/// <summary>
		/// Shows the sub-tools of a plug-in tool in the main toolbar, in place of the ones shown
		/// before (as a left click on a tool does).
		/// </summary>
		private void ChangePlugInSubCategoryTools(ToolsData toolsData, CategoryToolsData categoryData)
		{
			if (toolsData == null || toolsData.SubOrHowTools == null)
				return;
			ClearStateButtonToolGroup();
			foreach (ToolsData subToolData in toolsData.SubOrHowTools)
			{
				if (subToolData == null)
					continue;
				ToolBase subTool = mMainToolbar.Tools[subToolData.ToolID.ToString()];
				if (subTool == null)
					continue;
				subTool.InstanceProps.Visible = DefaultableBoolean.True;
				subTool.SharedProps.Enabled = true;
				mShownSubTools.Add(subTool);
			}
		}

		/// <summary>
		/// Hides the sub-tools shown for the last tool.
		/// </summary>
		private void ClearStateButtonToolGroup()
		{
			foreach (ToolBase subTool in mShownSubTools)
				subTool.InstanceProps.Visible = DefaultableBoolean.False;
			mShownSubTools.Clear();
		}

		/// <summary>
		/// Enables a modification button of the main toolbar when the selection allows its change.
		/// </summary>
		private void ModificationsMoveTool(ToolBase tool, bool enabled)
		{
			tool.SharedProps.Enabled = enabled;
		}

		/// <summary>
		/// No modification tool stays checked when the selection mode starts again.
		/// </summary>
		private void ResetModificationToolbarButtons()
		{
			foreach (ToolBase tool in mModificationToolbar.Tools)
			{
				StateButtonTool stateTool = tool as StateButtonTool;
				if (stateTool != null && stateTool.Checked)
					stateTool.Checked = false;
			}
		}

		/// <summary>
		/// The 3D view toggles follow the active view once the settings toggles are synced.
		/// </summary>
		private void UpdateActiveViewToggles()
		{
			View3D view3D = ActiveMdiChild as View3D;
			SetCurrentViewToggles(view3D != null, view3D != null ? view3D.ViewMap as Brivelin.CyCore.ViewMap3D : null);
		}

		/// <summary>
		/// The tab-info toggle of the window toolbar is turned off.
		/// </summary>
		private void MultiTabInfoOff()
		{
			StateButtonTool tabInfoTool = mAppViewControlToolbar.Tools[Util.LocalSVRM(Util.TAB_INFO_ID)] as StateButtonTool;
			if (tabInfoTool != null && tabInfoTool.Checked)
				tabInfoTool.Checked = false;
		}

		/// <summary>
		/// A foil picked in the foils menu: the checked foil tool's click runs.
		/// </summary>
		private void FireToolClick()
		{
			foreach (ToolBase tool in cf.Tools)
			{
				StateButtonTool foilTool = tool as StateButtonTool;
				if (foilTool != null && foilTool.Checked)
				{
					button_ToolValueChanged(foilTool, MouseButtons.Left);
					return;
				}
			}
		}

		/// <summary>
		/// The main toolbar is hidden when none of its tools is visible, as the other toolbars are.
		/// </summary>
		private void MainToolsShowHide()
		{
			HandlePlugInToolbarPersistenceAndVisibility(mMainToolbar);
		}

		// The tab-group, skin, HTML and MGL toolbar helpers below belong to a version of the window
		// whose tools (TAB_INFO_ID, SCRUB_TIME_ID, the HTML and MGL toolbars) and skin settings no
		// file makes; the command line files are opened at the start and asked to be saved with
		// the other documents when the window closes. They change nothing here (README).
		private void ShowTabGroupHeaders() { }
		// A right click on a toolbar tool reaches it from OnBeforeToolbarListDropdown (the tool is the active
		// one, the toolbar list cancelled, "the right-click behaviour below replaces it"): the click chain
		// runs with the right button, whose branches hold the tools' right-click actions.
		private void TabGroupsShowHideToggle(ToolBase tool, MouseButtons button) { if (button == MouseButtons.Right) HandleToolClick(tool, button); }
		private object GetActiveTabTool(ToolBase tool) { return null; }
		private void RegisterCategoryTools() { }
		private void UpdateSkinColors() { }
		private void InitializeHTMLToolbar() { }
		private void ShowMGLToolbars() { }
		private void SaveCommandLineFiles() { }
	}
}
