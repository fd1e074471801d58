using System;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    /// <summary>Width, height and angle edits of the 2D property page, applied as the dialog does.</summary>
    [Collection("core")]
    public class Graphics2DPropertyEditTests : IDisposable
    {
        private readonly BoxCloser boxes = new BoxCloser();
        private readonly Document doc;
        private readonly BFoil foil;

        public Graphics2DPropertyEditTests(CoreFixture core)
        {
            doc = DocumentTests.NewDocument();
            foil = doc.Views[0].ActiveFoil;
        }

        public void Dispose()
        {
            Application.DocManager.CloseDocument(null, doc);
            boxes.Dispose();
        }

        private static void Edit(BaseObject obj, Action<Filled2DProperties> change)
        {
            var data = (BasePropertiesCollList)obj.GetDataFromObject(true);
            change((Filled2DProperties)data.GetTypedObject(typeof(Filled2DProperties)));
            Assert.True(obj.ApplyDataToObject(data, null));
        }

        [Fact]
        public void ANewWidthForAFlatPolylineKeepsItFlat()
        {
            var points = new Vector3List();
            points.Add(new Vector3(0, 0, 0));
            points.Add(new Vector3(2, 0, 0));
            var poly = new BasePoly(doc, false, new Poly3(points, false), new Filled2DProperties(typeof(BasePoly), 0));
            doc.Insert(poly, foil, Document.UndoMode.CreateItem);
            Assert.Equal(0.0, poly.Height, 9);

            Edit(poly, p => p.Width = 4);

            Assert.Equal(4.0, poly.Width, 9);
            Assert.Equal(0.0, poly.Height, 9);
        }

        [Fact]
        public void AnAngleEditAloneTurnsTheArc()
        {
            var arc3 = new Arc3(new Vector3(0, 0, 0), 2, 1, new Vector3(2, 0, 0), new Vector3(0, 1, 0), Vector3.unitZ);
            var arc = new BaseArc(doc, false, arc3, new Filled2DProperties(typeof(BaseArc), 0));
            doc.Insert(arc, foil, Document.UndoMode.CreateItem);

            Edit(arc, p => p.Angle = 0.5);

            Assert.Equal(0.5, arc.Angle, 9);
            Assert.Equal(4.0, arc.Width, 9);
        }
    }
}
