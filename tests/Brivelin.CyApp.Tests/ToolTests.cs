/*
 * Clicks the new-document tool and checks that exactly one document was added and that the active
 * MDI child is a view on it. It then inserts a line, and the next two tool clicks must remove the
 * line and bring it back, found by its guid.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath;
using Xunit;

namespace Brivelin.CyApp.Tests
{
    /// <summary>The main window's tools, clicked as the toolbars manager reports a click.</summary>
    [Collection("app")]
    public class ToolTests
    {
        private readonly AppFixture app;

        public ToolTests(AppFixture app)
        {
            this.app = app;
        }

        [Fact]
        public void NewDocumentThenUndoAndRedoOfALine()
        {
            int before = Application.DocList.Count;
            app.Click(AppFixture.Key(6048));
            Assert.Equal(before + 1, Application.DocList.Count);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            // IsAssignableFrom both checks the active child's type and returns it cast.
            IView view = Assert.IsAssignableFrom<IView>(app.Main.ActiveMdiChild);
            Assert.Same(doc, view.Document);

            var line = new BaseLine(doc, false, new Vector3(0, 0, 0), new Vector3(3, 4, 0), new Line2DProperties(typeof(BaseLine), 0));
            doc.Insert(line, view.ActiveFoil);
            app.Click(AppFixture.Key(6278));
            Assert.Null(doc.FindBaseObjectByGuid(line.ObjectGuid));
            app.Click(AppFixture.Key(6287));
            Assert.NotNull(doc.FindBaseObjectByGuid(line.ObjectGuid));
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }
    }
}
