using System;
using System.Windows.Forms;
using System.ComponentModel;
using Brivelin.CyCore;
using Brivelin.CyAEC;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.CyCore.Settings;
using Brivelin.PrilaZo;

namespace Brivelin.CyDocMan
{
    public partial class DocumentViewer : UserControl, ISupportInitialize
    {
        /// <summary>
        /// Merges the 2D and 3D "new view" toolbar settings into one state for the shared
        /// NewViewportToolbarsTool.
        /// </summary>
        private void OnLayoutChanged(object sender, EventArgs e)
        {
            try
            {
                // Shows only when both are Show. Either one being Deactivate wins. Otherwise m_newViewSetting
                // keeps the value it had before.
                if (ToolBarSettings.WindowsBar.new2DView == eToolBarSetting.visible && ToolBarSettings.WindowsBar.new3DView == eToolBarSetting.visible)
                {
                    m_newViewSetting = eToolBarSetting.visible;
                }
                else if (ToolBarSettings.WindowsBar.new2DView == eToolBarSetting.Disable || ToolBarSettings.WindowsBar.new3DView == eToolBarSetting.Disable)
                {
                    m_newViewSetting = eToolBarSetting.Disable;
                }
                // Looks the tool up by key, so the key must match the tool defined in toolbar
                // manager ultraToolbarsManager.
                SetTBTool3DView(ultraToolbarsManager.Tools["NewViewportToolbarsTool"], m_newViewSetting);
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Update the Toolbar item for 3D View only.
        /// </summary>
        /// <param name="tool">The tool whose properties are to be updated.</param>
        /// <param name="setting">The new setting to apply.</param>
        /// <returns>The 'Visible' setting of the tool as Boolean.</returns>
        private bool SetTBTool3DView(Infragistics.Win.UltraWinToolbars.ToolBase tool, eToolBarSetting setting)
        {
            try
            {
                // With no SharedProps nothing is changed, and the read below throws and lands in
                // the catch, which returns false.
                if (tool.SharedProps != null)
                {
                    // If we should show the command we set the visible property to 'true'
                    if (setting != eToolBarSetting.invisible)
                    {
                        // Deactivate still shows the command. Only the No cursor marks it, and
                        // CheckTBarCommandAccesibility tests for that cursor.
                        tool.SharedProps.Visible = true;

                        // Mark the command as not functional with the 'No' cursor
                        if (setting == eToolBarSetting.Disable)
                        {
                            ((Infragistics.Win.UltraWinToolbars.ToolPropsBase)tool.SharedProps).AppearancesSmall.Appearance.Cursor = System.Windows.Forms.Cursors.No;
                        }
                        else if (((Infragistics.Win.UltraWinToolbars.ToolPropsBase)tool.SharedProps).AppearancesSmall.Appearance.Cursor == System.Windows.Forms.Cursors.No)
                        {
                            ((Infragistics.Win.UltraWinToolbars.ToolPropsBase)tool.SharedProps).AppearancesSmall.Appearance.Cursor = null;
                        }
                    }
                    else
                    {
                        tool.SharedProps.Visible = false;
                    }

                }

                return tool.SharedProps.Visible;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Checks if the view cursor was end up being 'No' and pops up a notification when so.
        /// </summary>
        /// <param name="tool">The tool (of the toolbar) that was being clicked.</param>
        /// <returns>True if the functionality is absent, false if it isn't.</returns>
        private bool CheckTBarCommandAccesibility(ToolBase tool)
        {
            try
            {
                // Make sure the cursor is available
                if (((Infragistics.Win.UltraWinToolbars.ToolPropsBase)tool.SharedProps).AppearancesSmall.Appearance.Cursor == System.Windows.Forms.Cursors.No)
                {
                    // If we're here we click on a non-functional tool command.
                    Brivelin.CyCore.Document.ShowFunctionNotAvailable();
                    // True means the click handler should stop; the user has already been told.
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                // On any failure the command is treated as available.
                return false;
            }
        }
    }
}
