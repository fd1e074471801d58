/*
 * Checks that a document saved in the fixture folder and closed can be opened again by a relative
 * name, marked with the relative-path character, once that folder is among the document type's
 * default paths.
 */
using System.IO;
using Brivelin.CyCore.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class RelativeDocumentPathTests : System.IDisposable
    {
        private readonly BoxCloser boxes = new BoxCloser();
        private readonly CoreFixture core;

        public RelativeDocumentPathTests(CoreFixture core)
        {
            this.core = core;
        }

        public void Dispose()
        {
            boxes.Dispose();
        }

        [Fact]
        public void ANameRelativeToTheDocumentFoldersOpensTheFileThere()
        {
            Document doc = DocumentTests.NewDocument();
            string file = Path.Combine(core.Folder, "relative.cyp");
            var writer = (IDocumentWriter)IOManager.IORegistry[CyFileType.Document].Writers[0];
            Assert.True(writer.Write(doc, file, false));
            // the writer gives the file the document type's own ending
            string name = Path.GetFileName(doc.DocumentFileName);
            Assert.True(Application.DocManager.CloseDocument(null, doc));

            PathList folders = IOManager.IORegistry[CyFileType.Document].DefaultPaths;
            // The folder is added only for this test and removed again by the index AddPath
            // returned.
            int index = folders.AddPath(core.Folder);
            try
            {
                int before = Application.DocList.Count;
                // The name is the saved file's name taken from the document after writing, so the
                // ending the writer chose is the one looked up.
                Application.DocManager.OpenDocument(GlobalConfig.RelativePathAsteriskChar + name);
                Assert.Equal(before + 1, Application.DocList.Count);
                Document loaded = (Document)Application.DocList[Application.DocList.Count - 1];
                Assert.True(Application.DocManager.CloseDocument(null, loaded));
            }
            finally
            {
                folders.RemoveAt(index);
            }
        }
    }
}
