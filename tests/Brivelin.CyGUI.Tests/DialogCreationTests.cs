/*
 * Builds the dialog classes and drives one modal dialog from a timer. The first test reads a plain
 * dialog's control bar width, then adds two pages to the page container of a tree dialog and of a
 * list dialog and selects the second page in each. The second test shows a dialog modally. A
 * WinForms timer fires on the UI thread during the modal loop and sets DialogResult once the
 * dialog is visible, which ends ShowDialog.
 */
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Xunit;

namespace Brivelin.CyGUI.Tests
{
    public class DialogCreationTests
    {
        [Fact]
        public void DialogsBuildFromTheirResourcesAndAddedPagesCanBeSelectedInTreeAndList()
        {
            using (var plain = new CyDialog())
                Assert.True(plain.ControlBarWidth > 0);

            using (var tree = new CyTreeDialog())
            using (var list = new CyListDialog())
            {
                foreach (CyPageDialog dialog in new CyPageDialog[] { tree, list })
                {
                    var first = dialog.PageContainer.PageNodes.Add(new CyDialogPage());
                    var second = dialog.PageContainer.PageNodes.Add(new CyDialogPage());

                    dialog.PageContainer.SelectedPageNode = second;

                    Assert.Same(second, dialog.PageContainer.SelectedPageNode);
                    Assert.Equal(2, dialog.PageContainer.PageNodes.Count);
                }
            }
        }

        /// <summary>
        /// Derives from CyDialogObject and adds no members, so the dialog opens on an object that
        /// brings no data of its own.
        /// </summary>
        private class ObjectWithoutData : CyDialogObject { }

        [Fact]
        public void ADialogOnAnObjectWithoutDataClosesWithOk()
        {
            using (var dialog = new CyDialog())
            using (var user = new Timer { Interval = 50 })
            {
                user.Tick += delegate
                {
                    if (dialog.Visible)
                        dialog.DialogResult = DialogResult.OK;
                };
                user.Start();
                Assert.Equal(DialogResult.OK, dialog.ShowDialog(null, new ObjectWithoutData()));
            }
        }
    }
}
