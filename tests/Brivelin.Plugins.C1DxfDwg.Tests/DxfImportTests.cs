/*
 * Runs small hand-written DXF texts through the CAD library and the plug-in's entity converter,
 * then checks the drawing objects produced: coordinates, skipped entities, block inserts, colours
 * and layers. Import writes a temporary file, loads it as a CADImage, builds the converter by
 * reflection at scale 1, and lets the library's iteration hand the converter each entity. The last
 * two tests cover a DWG load and the scale dialog.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Controls;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using CADImport;
using Xunit;

namespace Brivelin.Plugins.C1DxfDwg.Tests
{
    /// <summary>
    /// The import's conversion (A.CadEntityConverter, as the import dialog drives it) of a DXF read by the CAD library.
    /// </summary>
    public class DxfImportTests
    {
        /// <summary>
        /// The texts use the DXF standard's pairs of group code and value: 0 starts an entity, 8
        /// names its layer, 10/20 and 11/21 give the x and y of the first and second points, and 40
        /// gives a radius.
        /// </summary>
        private const string Header = "0\nSECTION\n2\nENTITIES\n";
        private const string Footer = "0\nENDSEC\n0\nEOF\n";
        private const string Line = "0\nLINE\n8\n0\n10\n1\n20\n2\n11\n9\n21\n7\n";
        private const string Circle = "0\nCIRCLE\n8\n0\n10\n5\n20\n5\n40\n2\n";
        /// <summary>
        /// Group 90 gives 3 vertices, and flag 70 = 1 marks the polyline closed in DXF; the
        /// vertices are (0, 0), (4, 0) and (4, 3).
        /// </summary>
        private const string Polyline = "0\nLWPOLYLINE\n8\n0\n90\n3\n70\n1\n10\n0\n20\n0\n10\n4\n20\n0\n10\n4\n20\n3\n";

        /// <summary>Reads the file and converts every entity as the import dialog does at a scale of 1.</summary>
        private static V2DObjectList Import(string dxf)
        {
            // A GUID name keeps tests that run at the same time apart, and the finally block
            // deletes the file even when loading or converting throws.
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".dxf");
            File.WriteAllText(file, dxf);
            try
            {
                CADImage image = new CADImage();
                image.LoadFromFile(file);
                Type dbType = Assembly.Load("Brivelin.Plugins.C1DxfDwg").GetType("A.CadEntityConverter", true);
                // Non-public binding lets reflection find a constructor that is not public; the
                // arguments are null, the loaded image and the scale 1.0.
                object db = Activator.CreateInstance(dbType, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null,
                    new object[] { null, image, 1.0 }, null);
                MethodInfo convert = dbType.GetMethod("CADEntToV2DObj");
                CADIterate iterate = (CADIterate)dbType.GetProperty("CADIterate").GetValue(db);
                image.Converter.AutoInsert = true;
                // Each entity is passed to CADEntToV2DObj and the callback returns true every
                // time; the converter's DV2DObjList field, read after the iteration, holds the
                // results.
                image.Converter.Iterate(e => { convert.Invoke(db, new object[] { e }); return true; }, null, iterate);
                return (V2DObjectList)dbType.GetField("DV2DObjList").GetValue(db);
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void LineCircleAndPolylineComeInWithTheirCoordinates()
        {
            V2DObjectList objects = Import(Header + Line + Circle + Polyline + Footer);

            Assert.Equal(3, objects.Count);
            Line2 line = ((V2DLine)objects[0]).Line;
            Assert.Equal(1.0, line.p1.x, 9);
            Assert.Equal(2.0, line.p1.y, 9);
            Assert.Equal(9.0, line.p2.x, 9);
            Assert.Equal(7.0, line.p2.y, 9);

            // The circle arrives as a V2DArc polygon, checked by having more than 8 points, each 2
            // from the centre (5, 5) to six decimals.
            Poly2 circle = ((V2DArc)objects[1]).Poly.Contours[0];
            Assert.True(circle.PointCount > 8);
            foreach (Vector2 p in circle.Points)
                Assert.Equal(2.0, Math.Sqrt((p.x - 5) * (p.x - 5) + (p.y - 5) * (p.y - 5)), 6);

            Poly2 polyline = ((V2DPolygon)objects[2]).Poly.Contours[0];
            Assert.True(polyline.Closed);
            Assert.Equal(new[] { 0.0, 4.0, 4.0 }, polyline.Points.Cast<Vector2>().Select(p => p.x).ToArray());
            Assert.Equal(new[] { 0.0, 0.0, 3.0 }, polyline.Points.Cast<Vector2>().Select(p => p.y).ToArray());
        }

        [Fact]
        public void AFilledSolidComesInWithAllFourCornersInOutlineOrder()
        {
            // a SOLID gives its corners as 1, 2, 3, 4 with 3 and 4 crossed: 1-2-4-3 goes round the outline
            string solid = "0\nSOLID\n8\n0\n10\n0\n20\n0\n11\n4\n21\n0\n12\n0\n22\n3\n13\n4\n23\n3\n";
            Poly2 outline = ((V2DPolygon)Assert.Single(Import(Header + solid + Footer).Cast<object>())).Poly.Contours[0];

            Assert.True(outline.Closed);
            Assert.Equal(new[] { 0.0, 4.0, 4.0, 0.0 }, outline.Points.Cast<Vector2>().Select(p => p.x).ToArray());
            Assert.Equal(new[] { 0.0, 0.0, 3.0, 3.0 }, outline.Points.Cast<Vector2>().Select(p => p.y).ToArray());
        }

        [Fact]
        public void AnUnknownEntityIsSkipped()
        {
            string unknown = "0\nWIPEOUT\n8\n0\n10\n3\n20\n3\n";
            V2DObjectList objects = Import(Header + Line + unknown + Circle + Footer);

            Assert.Equal(2, objects.Count);
            Assert.IsType<V2DLine>(objects[0]);
            Assert.IsType<V2DArc>(objects[1]);
        }

        [Fact]
        public void ABlockInsertComesInMovedAndTurned()
        {
            string blocks = "0\nSECTION\n2\nBLOCKS\n0\nBLOCK\n2\nB\n10\n0\n20\n0\n" + Line + "0\nENDBLK\n0\nENDSEC\n";
            // Block B, based at (0, 0), is inserted at (100, 50) turned by 90 degrees (group 50).
            // Turning maps (x, y) to (-y, x), so the line (1, 2)-(9, 7) becomes (-2, 1)-(-7, 9),
            // and the move then places it at (98, 51)-(93, 59).
            string insert = "0\nINSERT\n8\n0\n2\nB\n10\n100\n20\n50\n50\n90\n";
            V2DObjectList objects = Import(blocks + Header + insert + Footer);

            Line2 line = ((V2DLine)Assert.Single(objects.Cast<object>())).Line;
            Assert.Equal(100 - 2.0, line.p1.x, 9);
            Assert.Equal(50 + 1.0, line.p1.y, 9);
            Assert.Equal(100 - 7.0, line.p2.x, 9);
            Assert.Equal(50 + 9.0, line.p2.y, 9);
        }

        [Fact]
        public void ADwgIsRefusedWithTheLibrarysError()
        {
            Assert.Throws<NotSupportedException>(() => new CADImage().LoadFromFile("plan.dwg"));
        }

        [Fact]
        public void LinesTakeTheirOwnOrTheirLayersColourWhiteBecomesBlackAndALayerThatIsOffIsLeftOut()
        {
            // Layer GREEN gets colour 3, and layer OFF gets a negative colour number, which DXF
            // uses to mark a layer as switched off. The four lines use their own colour 1, their
            // layer's colour, colour 7 and layer OFF, so they give three objects: red, green and
            // black.
            string tables = "0\nSECTION\n2\nTABLES\n0\nTABLE\n2\nLAYER\n"
                + "0\nLAYER\n2\nGREEN\n62\n3\n70\n0\n"
                + "0\nLAYER\n2\nOFF\n62\n-1\n70\n0\n"
                + "0\nENDTAB\n0\nENDSEC\n";
            string red = "0\nLINE\n8\n0\n62\n1\n10\n0\n20\n0\n11\n1\n21\n0\n";
            string byLayer = "0\nLINE\n8\nGREEN\n10\n0\n20\n1\n11\n1\n21\n1\n";
            string white = "0\nLINE\n8\n0\n62\n7\n10\n0\n20\n2\n11\n1\n21\n2\n";
            string off = "0\nLINE\n8\nOFF\n10\n0\n20\n3\n11\n1\n21\n3\n";
            V2DObjectList objects = Import(tables + Header + red + byLayer + white + off + Footer);

            Assert.Equal(3, objects.Count);
            Assert.Equal(System.Drawing.Color.FromArgb(255, 0, 0).ToArgb(), ((V2DLine)objects[0]).LineProps.LineColor.ToArgb());
            Assert.Equal(System.Drawing.Color.FromArgb(0, 255, 0).ToArgb(), ((V2DLine)objects[1]).LineProps.LineColor.ToArgb());
            Assert.Equal(System.Drawing.Color.Black.ToArgb(), ((V2DLine)objects[2]).LineProps.LineColor.ToArgb());
        }

        /// <summary>The scale dialog on a measured length of 2.5: a real length of 5 typed and left gives the factor 0.5.</summary>
        [Fact]
        public void ARealLengthTypedAndLeftOnTheScaleDialogGivesTheFactor()
        {
            using (ScaleDlg dialog = new ScaleDlg(2.5))
            {
                // The private field and the protected OnLeave are reached by reflection, and the
                // call stands in for focus leaving the field; the factor then expected is 2.5 / 5
                // = 0.5.
                NumericEditor real = (NumericEditor)typeof(ScaleDlg).GetField("numRealLength", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(dialog);
                real.Value = 5.0;
                typeof(Control).GetMethod("OnLeave", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(real, new object[] { EventArgs.Empty });
                Assert.Equal(0.5, dialog.ScalFactor, 6);
            }
        }
    }
}
