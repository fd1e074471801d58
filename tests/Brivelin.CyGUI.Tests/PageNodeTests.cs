/*
 * Tests the page node tree of a dialog page container. Nodes of added pages are numbered 0, 1 and
 * 2 and linked to the container. Removing the first node renumbers the others and detaches it.
 * Child pages added to a page before it joins the container end up under its node and reach the
 * container.
 */
using Brivelin.CyGUI.Base;
using Xunit;

namespace Brivelin.CyGUI.Tests
{
    public class PageNodeTests
    {
        [Fact]
        public void AddedPagesAreNumberedAndRemovalRenumbersTheRest()
        {
            var container = new CyDialogPageContainer();
            var first = container.PageNodes.Add(new CyDialogPage());
            var second = container.PageNodes.Add(new CyDialogPage());
            var third = container.PageNodes.Add(new CyDialogPage());

            Assert.Equal(new[] { 0, 1, 2 }, new[] { first.Index, second.Index, third.Index });
            Assert.Same(container, third.DialogPageContainer);

            container.PageNodes.Remove(first);

            Assert.Equal(new[] { 0, 1 }, new[] { second.Index, third.Index });
            Assert.Null(first.Parent);
        }

        [Fact]
        public void ChildPagesAddedBeforeTheNodeMoveUnderItAndTheTextFollowsThePage()
        {
            var container = new CyDialogPageContainer();
            var page = new CyDialogPage();
            var child = page.PageNodes.Add(new CyDialogPage());

            var node = container.PageNodes.Add(page);
            // The text is set after the node exists, so the node must follow later changes to the
            // page.
            page.Text = "Walls";

            Assert.Same(node, page.PageNode);
            Assert.Same(node, child.Parent);
            Assert.Same(child, node.PageNodes[0]);
            Assert.Same(container, child.DialogPageContainer);
            Assert.Equal("Walls", node.Text);
        }
    }
}
