/*
 * Saves a one-line document into the fixture's folder with the first registered document writer,
 * then closes it. The test sends the file name as a client over the "CyStartEventPipe" pipe and
 * waits up to ten seconds, pumping, for DocList to grow. The document that opens must contain the
 * saved line's guid.
 */
using System;
using System.IO;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath;
using Brivelin.PrilaZo.IO;
using Brivelin.CyCore.Serialization;
using Xunit;

namespace Brivelin.CyApp.Tests
{
    /// <summary>A file another start hands over through the pipe the main window listens on.</summary>
    [Collection("app")]
    public class PipeTests
    {
        private readonly AppFixture app;

        public PipeTests(AppFixture app)
        {
            this.app = app;
        }

        [Fact]
        public void AFileNameSentThroughThePipeIsOpened()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            var line = new BaseLine(doc, false, new Vector3(0, 0, 0), new Vector3(3, 4, 0), new Line2DProperties(typeof(BaseLine), 0));
            doc.Insert(line, doc.Views[0].ActiveFoil, Document.UndoMode.CreateItem);
            var writer = (IDocumentWriter)IOManager.IORegistry[CyFileType.Document].Writers[0];
            Assert.True(writer.Write(doc, Path.Combine(app.Folder, "handed-over"), false));
            // The file name is read from the document after the write, so it is the name the
            // writer actually used.
            string file = doc.DocumentFileName;
            Assert.True(Application.DocManager.CloseDocument(null, doc));
            int before = Application.DocList.Count;

            using (var pipe = new ManagedPipe("CyStartEventPipe", ManagedPipe.ManagedPipeType.Client, ManagedPipe.BlockingMode.Wait, 4096))
            {
                pipe.Open();
                pipe.Send(file);
            }
            // The loop ends as soon as DocList grows or after ten seconds; the assert below then
            // fails if the time ran out.
            DateTime end = DateTime.Now.AddSeconds(10);
            while (Application.DocList.Count == before && DateTime.Now < end)
                AppFixture.Pump(50);

            Assert.Equal(before + 1, Application.DocList.Count);
            Document opened = (Document)Application.DocList[Application.DocList.Count - 1];
            Assert.NotNull(opened.FindBaseObjectByGuid(line.ObjectGuid));
            Assert.True(Application.DocManager.CloseDocument(null, opened));
        }
    }
}
