/*
 * Checks snapping in a 2D view map of a new document whose view spans -5 to 5 on both axes and
 * holds two lines crossing at (1, 0): near a line end, near the crossing, far from both lines
 * where only the grid snaps, and with snapping turned off.
 */
using System;
using System.Linq;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class SnapTests : IDisposable
    {
        private readonly BoxCloser boxes = new BoxCloser();
        private readonly Document doc;
        private readonly ViewMapGeo viewMap;

        public SnapTests(CoreFixture core)
        {
            doc = DocumentTests.NewDocument();
            BFoil foil = doc.Views[0].ActiveFoil;
            viewMap = (ViewMapGeo)doc.Views[0].ViewMap;
            ((ViewMap2D)viewMap).InitViewMap(new Vector3(-5, -5, 0), new Vector3(5, 5, 0));
            doc.Insert(new BaseLine(doc, false, new Vector3(0, 0, 0), new Vector3(2, 0, 0), new Line2DProperties(typeof(BaseLine), 0)), foil, Document.UndoMode.CreateItem);
            doc.Insert(new BaseLine(doc, false, new Vector3(1, -1, 0), new Vector3(1, 1, 0), new Line2DProperties(typeof(BaseLine), 0)), foil, Document.UndoMode.CreateItem);
        }

        public void Dispose()
        {
            // The document is closed per test, since xUnit builds a new instance and so a new
            // document for each test.
            Application.DocManager.CloseDocument(null, doc);
            boxes.Dispose();
        }

        [Fact]
        public void APointNearALineEndSnapsToTheEnd()
        {
            var info = new SnapInfo();
            Assert.True(viewMap.Snap(new Vector3(2.01, 0.01, 0), info));
            // Several candidates may be returned, so the nearest one is compared; (2.01, 0.01) is
            // closest to the line end at (2, 0).
            SnapData best = info.Cast<SnapData>().OrderBy(s => s.Distance).First();
            Assert.Equal(2.0, best.SnapPointWC.x, 6);
            Assert.Equal(0.0, best.SnapPointWC.y, 6);
        }

        [Fact]
        public void APointNearTheCrossingOfTwoLinesSnapsToTheIntersection()
        {
            var info = new SnapInfo();
            Assert.True(viewMap.Snap(new Vector3(1.01, 0.01, 0), info));
            // At (1.01, 0.01) the intersection only has to be among the candidates, not the
            // nearest of them.
            Assert.Contains(info.Cast<SnapData>(), s => s.Type == SnapData.SnapType.Intersection
                && Math.Abs(s.SnapPointWC.x - 1.0) < 1e-6 && Math.Abs(s.SnapPointWC.y) < 1e-6);
        }

        [Fact]
        public void APointFarFromEveryObjectSnapsToTheGridOnly()
        {
            var info = new SnapInfo();
            // The grid size goes into the failure message, since the expected point (4, 4) depends
            // on it.
            Assert.True(viewMap.Snap(new Vector3(4.02, 3.98, 0), info), Application.Settings.Grid.GridSize.ToString());
            Assert.All(info.Cast<SnapData>(), s => Assert.IsType<Brivelin.CyCore.V2D.V2DGridRectangular>(s.SnapObject));
            SnapData best = info.Cast<SnapData>().OrderBy(s => s.Distance).First();
            Assert.Equal(4.0, best.SnapPointWC.x, 6);
            Assert.Equal(4.0, best.SnapPointWC.y, 6);
        }

        [Fact]
        public void NoSnapWhileSnappingIsOff()
        {
            // Snapping is a shared application setting, so it is switched back on in finally.
            Application.Settings.Snap.Enabled = false;
            try
            {
                Assert.False(viewMap.Snap(new Vector3(2.01, 0.01, 0), new SnapInfo()));
            }
            finally
            {
                Application.Settings.Snap.Enabled = true;
            }
        }
    }
}
