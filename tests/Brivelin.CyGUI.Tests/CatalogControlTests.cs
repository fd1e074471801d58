/*
 * Checks three catalog pieces in one test: two categories whose texts are null give equal hash
 * codes, the tree view adds a child node only for the non-null entry of a list, and a list item
 * still holds a preview image that was assigned twice.
 */
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Controls.CatalogTreeView;
using Xunit;

namespace Brivelin.CyGUI.Tests
{
    public class CatalogControlTests
    {
        [Fact]
        public void CatalogNodesWithoutTextsHashAndTheTreeSkipsEmptyEntries()
        {
            var node = new CatalogTreeNodeCategory { PreviewDescription = null, RootDirectory = null };
            Assert.Equal(new CatalogTreeNodeCategory { PreviewDescription = null, RootDirectory = null }.GetHashCode(), node.GetHashCode());

            using (var tree = new CatalogTreeView())
            {
                TreeNode parent = tree.Nodes.Add("Catalog");
                // The list mixes one category with a null entry, and the assertions below expect
                // only the category to become a child of parent, with its PreviewDescription as
                // the node's text.
                tree.ShowNodeListForParentNode(new ArrayList { new CatalogTreeNodeCategory { PreviewDescription = "Walls" }, null }, parent, false);
                Assert.Equal(1, parent.Nodes.Count);
                Assert.Equal("Walls", parent.Nodes[0].Text);
            }

            using (var item = new CatalogListViewItem())
            {
                var image = new Bitmap(4, 3);
                item.PreviewImage = image;
                // Assigning the same bitmap a second time must leave it usable, so its width of 4
                // is read back afterwards.
                item.PreviewImage = image;
                Assert.Equal(4, item.PreviewImage.Width);
            }
        }
    }
}
