/*
 * Tests saving and loading whole documents on the shared core start. NewDocument asks the document
 * manager for a new document and takes the last entry of DocList as it. One test writes a line and
 * a circle with the registered CYP writer, closes the document, reopens the written file and
 * matches the objects by GUID. The other checks that a demo version saves no file. A BoxCloser
 * answers message boxes for each test and is disposed with the test instance.
 */
using System.IO;
using System.Linq;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.Serialization;
using Brivelin.PrilaZo.IO;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class DocumentTests : System.IDisposable
    {
        /// <summary>
        /// xUnit makes a new instance for each test, so each test gets its own closer and timer.
        /// </summary>
        private readonly BoxCloser boxes = new BoxCloser();

        public void Dispose()
        {
            boxes.Dispose();
        }

        private readonly CoreFixture core;

        public DocumentTests(CoreFixture core)
        {
            this.core = core;
        }

        internal static Document NewDocument()
        {
            Application.DocManager.NewDocument(false, null);
            // This relies on NewDocument appending the new document to the end of DocList.
            return (Document)Application.DocList[Application.DocList.Count - 1];
        }

        [Fact]
        public void NewDocumentWithLineAndCircleSavedAsCypLoadsBackTheSameObjects()
        {
            Document doc = NewDocument();
            Assert.Single(doc.Views);
            BFoil foil = doc.Views[0].ActiveFoil;
            // From (0,0,0) to (3,4,0) the length is 5, which is checked after reload.
            var line = new BaseLine(doc, false, new Vector3(0, 0, 0), new Vector3(3, 4, 0), new Line2DProperties(typeof(BaseLine), 0));
            var circle = new BaseCircle(doc, false, new Circle3(new Vector3(1, 2, 0), 5, Vector3.unitZ), new Filled2DProperties(typeof(BaseCircle), 0));
            doc.Insert(line, foil, Document.UndoMode.CreateItem);
            doc.Insert(circle, foil, Document.UndoMode.CreateItem);

            string file = Path.Combine(core.Folder, "drawing.cyp");
            // Writers[0] is the DocumentWriter the fixture registered for the document type.
            var writer = (IDocumentWriter)IOManager.IORegistry[CyFileType.Document].Writers[0];
            bool written = writer.Write(doc, file, false);
            // The failure message lists the writer's collected exceptions, so a refused write
            // shows its cause.
            Assert.True(written, string.Join("\n", writer.BugStack.Exceptions.ToArray().Select(e => e.ToString())));

            // an open document is not opened a second time: it is closed first
            Assert.True(Application.DocManager.CloseDocument(null, doc));
            int before = Application.DocList.Count;
            // the writer gives the file the document type's own ending
            Assert.True(File.Exists(doc.DocumentFileName));
            Application.DocManager.OpenDocument(doc.DocumentFileName);
            Assert.Equal(before + 1, Application.DocList.Count);
            Document loaded = (Document)Application.DocList[Application.DocList.Count - 1];

            BaseLine line2 = (BaseLine)loaded.FindBaseObjectByGuid(line.ObjectGuid);
            BaseCircle circle2 = (BaseCircle)loaded.FindBaseObjectByGuid(circle.ObjectGuid);
            // The distance, the radius and the centre coordinates are compared to nine decimal
            // places.
            Assert.Equal(5.0, line2.StartPoint.GetDistanceTo(line2.EndPoint), 9);
            Assert.Equal(5.0, circle2.Radius, 9);
            Assert.Equal(1.0, circle2.Center.x, 9);
            Assert.Equal(2.0, circle2.Center.y, 9);
            // the 2D view comes back with the document
            Assert.Single(loaded.Views);
            Assert.IsType<ViewMap2D>(loaded.Views[0].ViewMap);
            Assert.True(Application.DocManager.CloseDocument(null, loaded));
        }

        [Fact]
        public void WithoutALicenceTheDocumentManagerSavesNothing()
        {
            Document doc = NewDocument();
            // The rest of the test holds only while the version is a demo.
            Assert.True(Application.Version.IsDemo);
            doc.DocumentFileName = Path.Combine(core.Folder, "demo.cyp");
            Assert.False(Application.DocManager.SaveDocument(null, doc, false));
            // No file of any ending named demo may exist in the folder.
            Assert.Empty(Directory.GetFiles(core.Folder, "demo.*"));
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }
    }
}
