/*
 * Checks the tool list form against a test host whose toolbar manager holds three tools, only two
 * of them with a toolbar setting. The host is installed as the core's main window, and the list's
 * data rows are read through reflection. Only the tools with a setting appear, in the order they
 * were added, with the customizer caption taking the place of the plain caption when one is set,
 * and the setting shown as text.
 */
using System.Data;
using System.Drawing;
using System.Linq;
using System.Reflection;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Tests;
using Infragistics.Win.UltraWinDataSource;
using Infragistics.Win.UltraWinToolbars;
using Xunit;

namespace Brivelin.PlugIns.Diagnostics.Tests
{
    /// <summary>The tool list shows the main window's tools that have a toolbar setting, with caption and setting.</summary>
    public class ToolListTests
    {
        [Fact]
        public void EveryToolWithAToolbarSettingIsListedWithItsCaptionAndSetting()
        {
            TestHost host = new TestHost { MDIToolBarManager = new UltraToolbarsManager() };
            ButtonTool save = new ButtonTool("save");
            save.SharedProps.Caption = "Save";
            ButtonTool snap = new ButtonTool("snap");
            snap.SharedProps.Caption = "Snap";
            snap.SharedProps.CustomizerCaption = "Snap to grid";
            snap.SharedProps.AppearancesSmall.Appearance.Image = new Bitmap(16, 16);
            ButtonTool hidden = new ButtonTool("hidden");
            host.MDIToolBarManager.Tools.Add(save);
            host.MDIToolBarManager.Tools.Add(snap);
            host.MDIToolBarManager.Tools.Add(hidden);
            host.ToolbarSettings["save"] = eToolBarSetting.visible;
            host.ToolbarSettings["snap"] = eToolBarSetting.disable_tooltip;
            // The core stores its main window once, so the stored one is cleared before this host
            // is assigned.
            DocBrowserTests.ClearMainWindow();
            Brivelin.CyCore.Application.MDIParent = host;

            using (ToolShowTest list = new ToolShowTest())
            {
                list.Show();
                // The list's data source is a non-public field, and its rows are read as a
                // DataView through IListSource.
                UltraDataSource source = (UltraDataSource)typeof(ToolShowTest).GetField("UltraDataSource1", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(list);
                DataView rows = (DataView)((System.ComponentModel.IListSource)source).GetList();

                // The tool with no toolbar setting is left out, so two rows remain.
                Assert.Equal(2, rows.Count);
                Assert.Equal(new[] { "Save", "Snap to grid" }, rows.Cast<DataRowView>().Select(r => (string)r["Caption"]).ToArray());
                Assert.Equal(new[] { eToolBarSetting.visible.ToString(), eToolBarSetting.disable_tooltip.ToString() }, rows.Cast<DataRowView>().Select(r => (string)r["Category"]).ToArray());
                // Snap has a small image, which reaches its row as a Bitmap.
                Assert.IsType<Bitmap>(rows[1]["Image"]);
            }
            // The host is disposed after the list, outside the using block.
            host.Dispose();
        }
    }
}
