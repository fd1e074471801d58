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
				ToolBase subTool = bz.Tools[subToolData.ToolID.ToString()];
				if (subTool == null)
					continue;
				subTool.InstanceProps.Visible = DefaultableBoolean.True;
				subTool.SharedProps.Enabled = true;
				am.Add(subTool);
			}
		}

		/// <summary>
		/// Hides the sub-tools shown for the last tool.
		/// </summary>
		private void ClearStateButtonToolGroup()
		{
			foreach (ToolBase subTool in am)
				subTool.InstanceProps.Visible = DefaultableBoolean.False;
			am.Clear();
		}

		/// <summary>
		/// Enables a modification button of the main toolbar when the selection allows its change.
		/// </summary>
		private void ModificationsMoveTool(ToolBase tool, bool enabled)
		{
			tool.SharedProps.Enabled = enabled;
		}

		private void ResetModificationToolbarButtons() { }
		private void ShowTabGroupHeaders() { }
		private void ZL() { ShowTabGroupHeaders(); }
		private void WL() { }
		private void TabGroupsShowHideToggle(ToolBase tool, MouseButtons button) { }
		private void MultiTabInfoOff() { }
		private void FireToolClick() { }
		private object GetActiveTabTool(ToolBase tool) { return null; }
		private void RegisterCategoryTools() { }
		private void UpdateSkinColors() { }
		private void MainToolsShowHide() { }
		private void InitializeHTMLToolbar() { }
		private void ShowMGLToolbars() { }
		private void SaveCommandLineFiles() { }
	}
}
