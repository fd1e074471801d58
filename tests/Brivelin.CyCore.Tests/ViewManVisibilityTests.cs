using System;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class ViewManVisibilityTests : IDisposable
    {
        private readonly BoxCloser boxes = new BoxCloser();
        private readonly Document doc;

        public ViewManVisibilityTests(CoreFixture core)
        {
            doc = DocumentTests.NewDocument();
        }

        public void Dispose()
        {
            Application.DocManager.CloseDocument(null, doc);
            boxes.Dispose();
        }

        /// <summary>A hidden foil that is deleted does not come back into the view at the next visibility change.</summary>
        [Fact]
        public void ADeletedHiddenFoilStaysOutOfTheView()
        {
            BFoil hidden = new BFoil(doc, "hidden", new WorkingPlane("hidden"));
            doc.AddFoil(hidden, true);
            var line = new BaseLine(doc, false, new Vector3(0, 0, 0), new Vector3(2, 0, 0), new Line2DProperties(typeof(BaseLine), 0));
            doc.Insert(line, hidden, Document.UndoMode.None);
            ViewMan2D viewMan = (ViewMan2D)doc.Views[0].ViewMap.ViewMan;
            Assert.True(viewMan.ObjectV2DDictionary.ContainsKey(line));

            viewMan.ViewVisibilities.ExcludedFoils.Add(hidden);
            viewMan.AdjustVisibility();
            Assert.False(viewMan.ObjectV2DDictionary.ContainsKey(line));

            doc.Remove(hidden, Document.UndoMode.None);
            viewMan.AdjustVisibility();

            Assert.False(viewMan.ObjectV2DDictionary.ContainsKey(line));
            Assert.False(viewMan.ObjectV2DDictionary.ContainsKey(hidden));
        }
    }
}
