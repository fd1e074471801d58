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
    }
}
