using System;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class UndoRedoEntryTests : IDisposable
    {
        private readonly BoxCloser boxes = new BoxCloser();
        private readonly Document doc;

        public UndoRedoEntryTests(CoreFixture core)
        {
            doc = DocumentTests.NewDocument();
        }

        public void Dispose()
        {
            Application.DocManager.CloseDocument(null, doc);
            boxes.Dispose();
        }

        private BaseLine AddLine(double x, double y)
        {
            var line = new BaseLine(doc, false, new Vector3(x, y, 0), new Vector3(x + 1, y, 0), new Line2DProperties(typeof(BaseLine), 0));
            doc.Insert(line, doc.Views[0].ActiveFoil, Document.UndoMode.CreateItem);
            return line;
        }

        /// <summary>Each object of a move with its own vector goes back by its own vector on undo.</summary>
        [Fact]
        public void UndoOfAMoveWithOneVectorPerObjectPutsEachObjectBack()
        {
            BaseLine a = AddLine(0, 0);
            BaseLine b = AddLine(0, 5);
            var objects = new BaseObjectCollList();
            objects.Add(a);
            objects.Add(b);
            var translations = new Vector3List();
            translations.Add(new Vector3(1, 0, 0));
            translations.Add(new Vector3(0, 3, 0));
            doc.MoveObjects(objects, translations, true);

            doc.DocUndoManager.Undo();

            a = (BaseLine)doc.FindBaseObjectByGuid(a.ObjectGuid);
            b = (BaseLine)doc.FindBaseObjectByGuid(b.ObjectGuid);
            Assert.Equal(0.0, a.StartPoint.x, 9);
            Assert.Equal(0.0, a.StartPoint.y, 9);
            Assert.Equal(0.0, b.StartPoint.x, 9);
            Assert.Equal(5.0, b.StartPoint.y, 9);
        }
    }
}
