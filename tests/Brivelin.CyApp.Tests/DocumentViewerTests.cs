/*
 * Checks the document viewer's tree against the model. A new document's top node carries the
 * document as its Tag and holds a building node and a views node, keyed by the document guid plus
 * "VIEWS". The controls are private, so they are reached by reflection through Field, and private
 * handlers are invoked directly to stand in for a label edit and a model change event. Each test
 * opens its own document and ends by asserting that closing it succeeds.
 */
using System.Linq;
using System.Reflection;
using Brivelin.CyCore;
using Infragistics.Win.UltraWinTree;
using Xunit;

namespace Brivelin.CyApp.Tests
{
    /// <summary>The document viewer (002) in the main window's left pane.</summary>
    [Collection("app")]
    public class DocumentViewerTests
    {
        private readonly AppFixture app;

        public DocumentViewerTests(AppFixture app)
        {
            this.app = app;
        }

        /// <summary>
        /// Reads an instance field by name, public or not. If the name is wrong, GetField returns
        /// null and the GetValue call throws, so a renamed field fails the test here.
        /// </summary>
        private static object Field(object owner, string name)
        {
            return owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(owner);
        }

        [Fact]
        public void ANewDocumentIsListedWithItsBuildingAndViews()
        {
            app.Click(AppFixture.Key(6048));
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            // The viewer sits behind two private fields, mDrawManager and then documentViewer, so
            // both names must match the main window's code.
            object viewer = Field(Field(app.Main, "mDrawManager"), "documentViewer");
            var tree = (UltraTree)Field(viewer, "ultraTree1");
            // Single fails if the document is under no top node or under more than one, so this
            // also guards against duplicate listing.
            UltraTreeNode docNode = tree.Nodes.Cast<UltraTreeNode>().Single(n => n.Tag == doc);
            Assert.Contains(docNode.Nodes.Cast<UltraTreeNode>(), n => n.Tag is Brivelin.CyAEC.Model.BBuilding);
            UltraTreeNode views = docNode.Nodes[doc.DocumentGuid + "VIEWS"];
            // Sequence equality checks count and order: the views node's children must carry the
            // document's views as Tags, in the same order.
            Assert.Equal(doc.Views.Cast<object>(), views.Nodes.Cast<UltraTreeNode>().Select(n => n.Tag));
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }

        [Fact]
        public void UncheckingTheBuildingHidesItsStoreysFoilInTheActiveView()
        {
            app.Click(AppFixture.Key(6048));
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            object viewer = Field(Field(app.Main, "mDrawManager"), "documentViewer");
            var tree = (UltraTree)Field(viewer, "ultraTree1");
            UltraTreeNode building = tree.Nodes.Cast<UltraTreeNode>().Single(n => n.Tag == doc)
                .Nodes.Cast<UltraTreeNode>().First(n => n.Tag is Brivelin.CyAEC.Model.BBuilding);
            BFoil foil = ((Brivelin.CyAEC.Model.BBuilding)building.Tag).CurrentStory.CurrentFoil;
            Visibility visibility = Application.ActiveView.ViewMap.ViewMan.ViewVisibilities;
            // The foil starts out visible, so the false result after unchecking can only come from
            // the uncheck.
            Assert.True(visibility.IsFoilVisible(foil));

            building.CheckedState = System.Windows.Forms.CheckState.Unchecked;
            AppFixture.Pump();
            Assert.False(visibility.IsFoilVisible(foil));
            building.CheckedState = System.Windows.Forms.CheckState.Checked;
            AppFixture.Pump();
            Assert.True(visibility.IsFoilVisible(foil));
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }

        /// <summary>
        /// Shared setup: clicks the new-document tool, returns the viewer and its tree through out
        /// parameters, and returns the new document as the last entry of DocList.
        /// </summary>
        private Document NewDocumentInViewer(out object viewer, out UltraTree tree)
        {
            app.Click(AppFixture.Key(6048));
            viewer = Field(Field(app.Main, "mDrawManager"), "documentViewer");
            tree = (UltraTree)Field(viewer, "ultraTree1");
            return (Document)Application.DocList[Application.DocList.Count - 1];
        }

        [Fact]
        public void RenamingAViewNodeKeepsTheWholeBookNameBeforeTheSeparator()
        {
            object viewer;
            UltraTree tree;
            Document doc = NewDocumentInViewer(out viewer, out tree);
            UltraTreeNode view = tree.Nodes.Cast<UltraTreeNode>().Single(n => n.Tag == doc).Nodes[doc.DocumentGuid + "VIEWS"].Nodes[0];

            // The label joins a book name and a view name with the document's separator. Once the
            // label-edit handler runs, the part before the separator becomes the document name
            // ("Book") and the part after becomes the view's name ("Plan").
            view.Text = "Book" + Document.docNameViewNameSeperator + "Plan";
            viewer.GetType().GetMethod("RaiseAfterLabelEdit", BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(viewer, new object[] { tree, new NodeEventArgs(view) });
            Assert.Equal("Book", doc.DocumentName);
            Assert.Equal("Plan", ((IView)view.Tag).ViewMap.ViewFoil.ViewName);
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }

        [Fact]
        public void AStoryChangeForAStoryWithoutBuildingLeavesTheChecksWorking()
        {
            object viewer;
            UltraTree tree;
            Document doc = NewDocumentInViewer(out viewer, out tree);
            // The ObjectChanged event carries two fresh stories built with null for their other
            // constructor arguments; the test name calls these stories without building.
            var changed = new BaseObjectEventArgs(new Brivelin.CyAEC.Model.BStory(doc, null, null, 0, false), BaseObjectEventDescription.ObjectChanged,
                new Brivelin.CyAEC.Model.BStory(doc, null, null, 0, false));
            viewer.GetType().GetMethod("RaiseDocumentBaseObjectModified", BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(viewer, new object[] { doc, changed });

            // After that event the building node must still be found and its checkbox must still
            // hide the foil; that is what shows the event left the tree working.
            UltraTreeNode building = tree.Nodes.Cast<UltraTreeNode>().Single(n => n.Tag == doc)
                .Nodes.Cast<UltraTreeNode>().First(n => n.Tag is Brivelin.CyAEC.Model.BBuilding);
            BFoil foil = ((Brivelin.CyAEC.Model.BBuilding)building.Tag).CurrentStory.CurrentFoil;
            building.CheckedState = System.Windows.Forms.CheckState.Unchecked;
            AppFixture.Pump();
            Assert.False(Application.ActiveView.ViewMap.ViewMan.ViewVisibilities.IsFoilVisible(foil));
            building.CheckedState = System.Windows.Forms.CheckState.Checked;
            AppFixture.Pump();
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }
    }
}
