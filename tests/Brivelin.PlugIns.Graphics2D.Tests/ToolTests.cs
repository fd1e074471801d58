using System.Linq;
using System.Reflection;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Tests;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.PrilaZo.IO;
using Xunit;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.Graphics2D.Tests
{
    /// <summary>Starts the core with an MDI host, as the program does before its plug-ins draw. The message boxes the
    /// core shows on the way (a missing data file warns with one) are closed as a user would.</summary>
    public class CoreFixture : System.IDisposable
    {
        public readonly TestHost Host = new TestHost();
        private readonly System.Windows.Forms.Timer boxCloser = new System.Windows.Forms.Timer { Interval = 100 };

        public CoreFixture()
        {
            boxCloser.Tick += delegate
            {
                foreach (System.Windows.Forms.Form form in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().ToList())
                    if (form.Modal && !(form is Brivelin.CyGUI.CyFileDialog))
                        form.DialogResult = System.Windows.Forms.DialogResult.No;
            };
            boxCloser.Start();
            IOManager.Initialize();
            Application.Initialize();
            Application.RegisterCoreBaseObjectTypes();
            Application.RegisterCoreBaseProperties();
            Application.MDIParent = Host;
            Host.Show();
        }

        /// <summary>The host window and the box closer end with the tests, not with the process.</summary>
        public void Dispose()
        {
            boxCloser.Dispose();
            Host.Close();
            Host.Dispose();
        }
    }

    [CollectionDefinition("core")]
    public class CoreCollection : ICollectionFixture<CoreFixture>
    {
    }

    [Collection("core")]
    public class ToolTests
    {
        private static Document NewDocument()
        {
            Application.DocManager.NewDocument(false, null);
            return (Document)Application.DocList[Application.DocList.Count - 1];
        }

        /// <summary>Pushes the tool and gives it the points as typed coordinates.</summary>
        private static void Feed(Document doc, Tool tool, params Vector3[] points)
        {
            doc.ToolStack.Push(tool, true);
            Give(doc, points);
        }

        /// <summary>Gives the points to the tool on top of the stack as typed coordinates.</summary>
        private static void Give(Document doc, params Vector3[] points)
        {
            foreach (Vector3 p in points)
            {
                Tool top = doc.ToolStack.Peek();
                top.CurrentTransferPoint = p;
                top.TransferPoint();
            }
        }

        private static T[] ObjectsOf<T>(Document doc)
        {
            return doc.DocumentGroup.BaseObjectList.Cast<BFoil>().SelectMany(f => f.BaseObjectList.Cast<object>()).OfType<T>().ToArray();
        }

        [Fact]
        public void TheLineToolPutsALineBetweenItsTwoPoints()
        {
            Document doc = NewDocument();
            Feed(doc, new LineTool(doc, doc.Views[0].ActiveFoil, "Line", null, Tool.ExclusiveMode.Exclusive),
                new Vector3(1, 2, 0), new Vector3(4, 6, 0));

            BaseLine line = Assert.Single(ObjectsOf<BaseLine>(doc));
            Assert.Equal(1.0, line.StartPoint.x, 9);
            Assert.Equal(2.0, line.StartPoint.y, 9);
            Assert.Equal(4.0, line.EndPoint.x, 9);
            Assert.Equal(6.0, line.EndPoint.y, 9);
        }

        /// <summary>LineConnected runs on after a line: the next point ends a line from the last one.</summary>
        [Fact]
        public void TheLineToolGoesOnFromTheEndOfItsLastLine()
        {
            Document doc = NewDocument();
            LineTool tool = new LineTool(doc, doc.Views[0].ActiveFoil, "Line", null, Tool.ExclusiveMode.Exclusive);
            Feed(doc, tool, new Vector3(0, 0, 0), new Vector3(4, 0, 0), new Vector3(4, 3, 0));

            Assert.Same(tool, doc.ToolStack.Peek());
            BaseLine second = ObjectsOf<BaseLine>(doc).Single(l => l.StartPoint.x == 4.0);
            Assert.Equal(0.0, second.StartPoint.y, 9);
            Assert.Equal(3.0, second.EndPoint.y, 9);
        }

        [Fact]
        public void TheCircleToolByCentreAndPointPutsACircle()
        {
            Document doc = NewDocument();
            Feed(doc, new CircleTool(doc, doc.Views[0].ActiveFoil, "Circle", null, Tool.ExclusiveMode.Exclusive, 2, ToolCircle.CircleType.TwoPointsDiameter, false),
                new Vector3(10, 20, 0), new Vector3(13, 24, 0));

            BaseCircle circle = Assert.Single(ObjectsOf<BaseCircle>(doc));
            Assert.Equal(10.0, circle.Center.x, 9);
            Assert.Equal(20.0, circle.Center.y, 9);
            Assert.Equal(5.0, circle.Radius, 9);
        }

        [Fact]
        public void TheCircleToolByThreePointsPutsTheCircleThroughThem()
        {
            Document doc = NewDocument();
            Feed(doc, new CircleTool(doc, doc.Views[0].ActiveFoil, "Circle", null, Tool.ExclusiveMode.Exclusive, 3, ToolCircle.CircleType.ThreePoints, false),
                new Vector3(0, 0, 0), new Vector3(2, 0, 0), new Vector3(0, 2, 0));

            BaseCircle circle = Assert.Single(ObjectsOf<BaseCircle>(doc));
            Assert.Equal(1.0, circle.Center.x, 9);
            Assert.Equal(1.0, circle.Center.y, 9);
            Assert.Equal(System.Math.Sqrt(2), circle.Radius, 9);
        }

        [Fact]
        public void ThreePointsOnALineGiveNoCircle()
        {
            Document doc = NewDocument();
            Feed(doc, new CircleTool(doc, doc.Views[0].ActiveFoil, "Circle", null, Tool.ExclusiveMode.Exclusive, 3, ToolCircle.CircleType.ThreePoints, false),
                new Vector3(0, 0, 0), new Vector3(1, 1, 0), new Vector3(2, 2, 0));

            Assert.Empty(ObjectsOf<BaseCircle>(doc));
        }

        [Fact]
        public void TheRectangleToolByOneSideTakesTheWidthFromTheThirdPoint()
        {
            Document doc = NewDocument();
            Feed(doc, new RectTool(doc, doc.Views[0].ActiveFoil, "Rect", 3, ToolRectangle.RectType.ThreePoints),
                new Vector3(0, 0, 0), new Vector3(4, 0, 0), new Vector3(2, 3, 0));

            BaseRect rect = Assert.Single(ObjectsOf<BaseRect>(doc));
            Assert.Equal(4.0, rect.Width, 9);
            Assert.Equal(3.0, rect.Height, 9);
        }

        [Fact]
        public void ThePolylineToolPutsAnOpenPolylineWhenFinished()
        {
            Document doc = NewDocument();
            PolyTool tool = new PolyTool(doc, doc.Views[0].ActiveFoil, "Polyline", ToolPolygon.PolyType.Open);
            Feed(doc, tool, new Vector3(0, 0, 0), new Vector3(4, 0, 0), new Vector3(4, 3, 0));
            tool.Finish(false);

            BasePoly poly = Assert.Single(ObjectsOf<BasePoly>(doc));
            Assert.False(poly.Polygon.Closed);
            Assert.Equal(new[] { 0.0, 4.0, 4.0 }, poly.Polygon.Points.Select(p => p.x).ToArray());
            Assert.Equal(new[] { 0.0, 0.0, 3.0 }, poly.Polygon.Points.Select(p => p.y).ToArray());
        }

        /// <summary>Enter finishes the polyline (DoneByEnter); its points so far are inserted.</summary>
        [Fact]
        public void EnterFinishesThePolylineWithItsPoints()
        {
            Document doc = NewDocument();
            Feed(doc, new PolyTool(doc, doc.Views[0].ActiveFoil, "Polyline", ToolPolygon.PolyType.Open),
                new Vector3(0, 0, 0), new Vector3(4, 0, 0), new Vector3(4, 3, 0));
            doc.ToolStack.OnKeyDown(null, new System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Return), null);

            BasePoly poly = Assert.Single(ObjectsOf<BasePoly>(doc));
            Assert.Equal(3, poly.Polygon.PointCount);
            Assert.True(doc.ToolStack.IsEmpty);
        }

        [Fact]
        public void ThePolygonToolClosesThePolygonOnItsFirstPoint()
        {
            Document doc = NewDocument();
            Feed(doc, new PolyTool(doc, doc.Views[0].ActiveFoil, "Polygon", ToolPolygon.PolyType.Closed),
                new Vector3(0, 0, 0), new Vector3(4, 0, 0), new Vector3(4, 3, 0), new Vector3(0, 0, 0));

            BasePoly poly = Assert.Single(ObjectsOf<BasePoly>(doc));
            Assert.True(poly.Polygon.Closed);
            Assert.Equal(3, poly.Polygon.PointCount);
        }

        /// <summary>Starts the wind arrow, picks the line to cut and then the crossing lines, and gives back the lines on
        /// y = 0 in the document's foils and the views' foils.</summary>
        private static BaseLine[] CutWithWindArrow(Document doc, BaseLine cut, params BaseLine[] crossings)
        {
            typeof(Graphics2D).GetMethod("AddLineElementToolMenuClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(new Graphics2D(), new object[] { doc.Views[0], System.Guid.Empty });

            Tools.ToolLineSelect pick = (Tools.ToolLineSelect)doc.ToolStack.Peek();
            pick.selectedObj.Add(cut);
            pick.Menu_LineSelectionEnd(null, System.EventArgs.Empty);
            Tools.ToolLineSelectTargetObjs target = Assert.IsType<Tools.ToolLineSelectTargetObjs>(doc.ToolStack.Peek());
            foreach (BaseLine crossing in crossings)
                target.selectedObj.Add(crossing);
            target.Menu_LineSelectionEnd(null, System.EventArgs.Empty);

            return doc.DocumentGroup.BaseObjectList.Cast<BFoil>().Concat(doc.Views.Cast<IView>().Select(v => (BFoil)v.ViewMap.ViewFoil))
                .SelectMany(f => f.BaseObjectList.Cast<object>()).OfType<BaseLine>().Where(l => l.StartPoint.y == 0 && l.EndPoint.y == 0).Distinct().ToArray();
        }

        /// <summary>The wind arrow (line separation) from the modification toolbar: the lines picked first are cut where the
        /// lines picked next cross them. Its pick tools are pushed on the separation tool and hand their picks to it.</summary>
        [Fact]
        public void TheWindArrowCutsTheFirstPickedLineWhereTheSecondCrossesIt()
        {
            Document doc = NewDocument();
            Feed(doc, new LineTool(doc, doc.Views[0].ActiveFoil, "Line", null, Tool.ExclusiveMode.Exclusive), new Vector3(0, 0, 0), new Vector3(4, 0, 0));
            Feed(doc, new LineTool(doc, doc.Views[0].ActiveFoil, "Line", null, Tool.ExclusiveMode.Exclusive), new Vector3(1, -1, 0), new Vector3(1, 1, 0));
            BaseLine[] lines = ObjectsOf<BaseLine>(doc);
            BaseLine cut = lines.Single(l => l.EndPoint.x == 4.0);

            BaseLine[] pieces = CutWithWindArrow(doc, cut, lines.Single(l => l != cut));
            Assert.Equal(new[] { 0.0, 1.0 }, pieces.Select(l => l.StartPoint.x).OrderBy(x => x).ToArray());
            Assert.Equal(new[] { 1.0, 4.0 }, pieces.Select(l => l.EndPoint.x).OrderBy(x => x).ToArray());
        }

        /// <summary>Two lines picked next that cross the first one at the same point cut it there once: two pieces, no
        /// piece of no length.</summary>
        [Fact]
        public void TheWindArrowCutsOnceWhereTwoLinesCrossAtOnePoint()
        {
            Document doc = NewDocument();
            Feed(doc, new LineTool(doc, doc.Views[0].ActiveFoil, "Line", null, Tool.ExclusiveMode.Exclusive), new Vector3(0, 0, 0), new Vector3(4, 0, 0));
            Feed(doc, new LineTool(doc, doc.Views[0].ActiveFoil, "Line", null, Tool.ExclusiveMode.Exclusive), new Vector3(1, -1, 0), new Vector3(1, 1, 0));
            Feed(doc, new LineTool(doc, doc.Views[0].ActiveFoil, "Line", null, Tool.ExclusiveMode.Exclusive), new Vector3(0, -1, 0), new Vector3(2, 1, 0));
            BaseLine[] lines = ObjectsOf<BaseLine>(doc);
            BaseLine cut = lines.Single(l => l.EndPoint.x == 4.0);

            BaseLine[] pieces = CutWithWindArrow(doc, cut, lines.Where(l => l != cut).ToArray());
            Assert.Equal(new[] { 0.0, 1.0 }, pieces.Select(l => l.StartPoint.x).OrderBy(x => x).ToArray());
            Assert.Equal(new[] { 1.0, 4.0 }, pieces.Select(l => l.EndPoint.x).OrderBy(x => x).ToArray());
        }

        /// <summary>Picking by a line drawn across: a line shorter than a unit that it crosses is picked, a line whose
        /// extension it crosses is not.</summary>
        [Fact]
        public void PickingAcrossTakesTheLinesCrossedAndNotTheirExtensions()
        {
            IView view = GraphicsView();
            Document doc = view.Document;
            Feed(doc, new LineTool(doc, view.ActiveFoil, "Line", null, Tool.ExclusiveMode.Exclusive), new Vector3(0, 0, 0), new Vector3(0.5, 0, 0));
            Feed(doc, new LineTool(doc, view.ActiveFoil, "Line", null, Tool.ExclusiveMode.Exclusive), new Vector3(-4, 1, 0), new Vector3(-1, 1, 0));
            BaseLine[] lines = view.ActiveFoil.BaseObjectList.Cast<object>().OfType<BaseLine>().ToArray();
            Tools.ToolLineSelect pick = new Tools.ToolLineSelect(doc, view.ActiveFoil, "Pick", null, null);
            doc.ToolStack.Push(pick, true);

            pick.Menu_LineSelectionOverLine(null, System.EventArgs.Empty);
            Tool across = doc.ToolStack.Peek();
            Give(doc, new Vector3(0.25, -1, 0));
            across.CurrentTransferPoint = new Vector3(0.25, 2, 0);
            doc.ToolStack.Pop(across.TransferPoint());
            Assert.Same(pick, doc.ToolStack.Peek());
            Assert.Equal(new[] { lines.Single(l => l.EndPoint.x == 0.5) }, pick.selectedObj.Cast<BaseLine>().ToArray());
            doc.ToolStack.AbortAllTools();
        }

        /// <summary>The program's 2D graphics view (009's project start) with 009's tools and properties registered as the
        /// plug-in registers them, their defaults read from the user configuration the program ships.</summary>
        private static IView GraphicsView()
        {
            if (Application.BaseProps.FindBaseProperties(typeof(BaseImage), 0) == null)
            {
                Brivelin.PrilaZo.GlobalConfig.UserConfig.Categories = new Brivelin.PrilaZo.Configuration.CyConfig(System.IO.Path.Combine(
                    System.AppDomain.CurrentDomain.BaseDirectory, "User", "defaultConfigFileNameCyConfigCommon_Configuration_Extension")).Categories;
                new Graphics2D().Initialize(new DalraVelHost());
            }
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            ProjectStartCategorieEventArgs start = new ProjectStartCategorieEventArgs(null, doc, doc.Views[0].ActiveFoil, 1.0);
            typeof(Graphics2D).GetMethod("CreateGraphics2DView", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(new Graphics2D(), new object[] { start });
            return (IView)start.returnedData;
        }

        /// <summary>Clicks a sub-tool of 009's category: its handler starts the tool in the view.</summary>
        private static void ClickTool(string handler, IView view)
        {
            typeof(Graphics2D).GetMethod(handler, BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, new object[] { view, System.Guid.Empty });
        }

        [System.Runtime.InteropServices.DllImport("gdiplus")]
        private static extern int GdipSetVisibleClip_linux(System.IntPtr graphics, ref System.Drawing.Rectangle bounds);

        /// <summary>The view drawn as the window paints it, showing x -1..9 and y -3..5 on 800 x 600 pixels (75 a unit,
        /// the origin at 100, 375). On paper it is drawn as OnPrintPage draws it (pixel unit, clipped to the page) on a page
        /// libgdiplus gives the bounds it gives a printer's page, {0,0,0,0} (Mono sets them for window graphics only).</summary>
        private static System.Drawing.Bitmap Drawn(IView view, bool onPaper = false)
        {
            System.Drawing.Bitmap bitmap = new System.Drawing.Bitmap(800, 600);
            ((ViewMap2D)view.ViewMap).InitViewMap(new ViewMap2D.CoordTrans(new System.Drawing.Rectangle(0, 0, 800, 600), new Vector3(-1, -3, 0), new Vector3(9, 5, 0)));
            System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(bitmap);
            g.Clear(System.Drawing.Color.White);
            if (onPaper)
            {
                System.Drawing.Rectangle none = System.Drawing.Rectangle.Empty;
                GdipSetVisibleClip_linux((System.IntPtr)typeof(System.Drawing.Graphics).GetField("nativeObject", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(g), ref none);
                g.PageUnit = System.Drawing.GraphicsUnit.Pixel;
                g.SetClip(new System.Drawing.Rectangle(0, 0, 800, 600));
            }
            ((ViewMap2D)view.ViewMap).DrawAll(g, new System.Drawing.Rectangle(0, 0, 800, 600));
            return bitmap;
        }

        /// <summary>The picture tool: a PNG's path typed into its file dialog's name box and OK, then two points; the picture
        /// object holds the file's picture and the view draws it in the rectangle (x 100..400), its red left half up to 250.
        /// On paper it is scaled from the page's pixels to the points libgdiplus draws a printer's texture in, so on the
        /// test's page (96 dpi, textures in pixels) the picture spans 75..300 and 225 is in its blue right half.</summary>
        [Theory]
        [InlineData(false, System.Drawing.KnownColor.Red)]
        [InlineData(true, System.Drawing.KnownColor.Blue)]
        public void APictureInsertedByThePictureToolHoldsTheFilesPictureAndIsDrawn(bool onPaper, System.Drawing.KnownColor drawnAt225)
        {
            IView view = GraphicsView();
            string png = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "g2d-picture-" + System.Guid.NewGuid().ToString("N") + ".png");
            using (System.Drawing.Bitmap picture = new System.Drawing.Bitmap(40, 20))
            {
                using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(picture))
                {
                    g.Clear(System.Drawing.Color.Red);
                    g.FillRectangle(System.Drawing.Brushes.Blue, 20, 0, 20, 20);
                }
                picture.Save(png, System.Drawing.Imaging.ImageFormat.Png);
            }
            System.Windows.Forms.Timer user = new System.Windows.Forms.Timer { Interval = 50 };
            user.Tick += delegate
            {
                Brivelin.CyGUI.CyOpenFileDialog dialog = System.Windows.Forms.Application.OpenForms.OfType<Brivelin.CyGUI.CyOpenFileDialog>().FirstOrDefault();
                if (dialog == null)
                    return;
                user.Stop();
                ((System.Windows.Forms.Control)typeof(Brivelin.CyGUI.CyFileDialog).GetField("fileNameCombo", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(dialog)).Text = png;
                ((System.Windows.Forms.IButtonControl)dialog.AcceptButton).PerformClick();
            };
            user.Start();
            ClickTool("AddImageClickRect", view);
            user.Dispose();
            Give(view.Document, new Vector3(0, 0, 0), new Vector3(4, 2, 0));
            System.IO.File.Delete(png);

            BaseImage image = Assert.Single(view.ActiveFoil.BaseObjectList.Cast<object>().OfType<BaseImage>());
            System.Drawing.Bitmap held = Assert.IsAssignableFrom<System.Drawing.Bitmap>(image.Props2D.FillProps.Image);
            Assert.Equal(new System.Drawing.Size(40, 20), held.Size);
            Assert.Equal(System.Drawing.Color.Red.ToArgb(), held.GetPixel(10, 10).ToArgb());
            Assert.Equal(System.Drawing.Color.FromKnownColor(drawnAt225).ToArgb(), Drawn(view, onPaper).GetPixel(225, 300).ToArgb());
        }

        /// <summary>Dark pixels of the drawn view within a box.</summary>
        private static int Inked(System.Drawing.Bitmap bitmap, int left, int top, int right, int bottom)
        {
            int count = 0;
            for (int x = left; x <= right; x++)
                for (int y = top; y <= bottom; y++)
                    if (bitmap.GetPixel(x, y).GetBrightness() < 0.5f)
                        count++;
            return count;
        }

        /// <summary>Dark pixels of the drawn view within a pixel of the circle around 475, 300 of radius 75.</summary>
        private static int InkedOnCircle(IView view)
        {
            System.Drawing.Bitmap drawn = Drawn(view);
            int count = 0;
            for (int x = 395; x <= 555; x++)
                for (int y = 220; y <= 380; y++)
                    if (System.Math.Abs(System.Math.Sqrt((x - 475) * (x - 475) + (y - 300) * (y - 300)) - 75) < 2 && drawn.GetPixel(x, y).GetBrightness() < 0.5f)
                        count++;
            return count;
        }

        /// <summary>A circle (its two points across it: centre 5, 1, radius 1) whose line page sets a DIN line style, or
        /// the solid style with a dashed pen, draws its edge dashed: less ink than its solid edge, but more than half.</summary>
        [Theory]
        [InlineData(Brivelin.CyGUI.Drawing.LineStyle.DIN_128_21, Brivelin.CyGUI.Drawing.PenStyle.ISO128_02)]
        [InlineData(Brivelin.CyGUI.Drawing.LineStyle.Solid, Brivelin.CyGUI.Drawing.PenStyle.Dash)]
        public void ACircleDrawsItsEdgeDashedInADashedLineStyle(Brivelin.CyGUI.Drawing.LineStyle style, Brivelin.CyGUI.Drawing.PenStyle pen)
        {
            IView view = GraphicsView();
            ClickTool("AddCircleCenterRadiusClick", view);
            Give(view.Document, new Vector3(4, 1, 0), new Vector3(6, 1, 0));
            BaseCircle circle = Assert.Single(view.ActiveFoil.BaseObjectList.Cast<object>().OfType<BaseCircle>());
            circle.Props2D.LineProps.LineStyle = Brivelin.CyGUI.Drawing.LineStyle.Solid;
            circle.Props2D.LineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.Solid;
            int solid = InkedOnCircle(view);
            circle.Props2D.LineProps.LineStyle = style;
            circle.Props2D.LineProps.PenStyle = pen;

            Assert.InRange(InkedOnCircle(view), solid / 2, solid * 9 / 10);
        }

        /// <summary>A rectangle (0, 0 to 4, 3) filled with a custom hatch (lines 0.2 apart, 15 pixels) draws its hatch lines
        /// across it, near its lower left and its upper right corner: a hatch at 0 degrees on paper, one at 45 on screen.
        /// Its lines cross the column x = 2 every 15 pixels on screen (21 at 45 degrees); on paper the hatch is scaled to
        /// the points libgdiplus draws a printer's texture in, so the test's page (96 dpi, textures in pixels) has them
        /// 15 * 72 / 96 pixels apart, and thinner (grey, but darker than the view's grid).</summary>
        [Theory]
        [InlineData(0, true, 19)]
        [InlineData(45, false, 10)]
        public void ARectangleWithACustomHatchDrawsItsHatchLinesAcrossIt(int degrees, bool onPaper, int linesAcrossColumn)
        {
            IView view = GraphicsView();
            ClickTool("AddRectClick", view);
            Give(view.Document, new Vector3(0, 0, 0), new Vector3(4, 3, 0));
            Brivelin.CyGUI.Drawing.CustomHatches.CustomHatch hatch = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatch { Name = "Lines" };
            hatch.CHatchDesignList[0].DAngle = degrees * System.Math.PI / 180;
            hatch.CHatchDesignList[0].CHatchLineList[0].BCreate = true;
            hatch.CHatchDesignList[0].CHatchLineList[0].DDistance = 0.2;
            BaseRect rect = Assert.Single(view.ActiveFoil.BaseObjectList.Cast<object>().OfType<BaseRect>());
            rect.Props2D.FillProps.FillStyle = Brivelin.CyGUI.Drawing.FillStyle.CustomHatch;
            rect.Props2D.FillProps.CHatch = hatch;

            System.Drawing.Bitmap drawn = Drawn(view, onPaper);
            Assert.True(Inked(drawn, 110, 300, 170, 365) > 20);
            Assert.True(Inked(drawn, 330, 160, 390, 225) > 20);
            int lines = 0;
            for (int y = 155; y <= 370; y++)
                if (drawn.GetPixel(250, y).GetBrightness() < 0.6f && drawn.GetPixel(250, y - 1).GetBrightness() >= 0.6f)
                    lines++;
            Assert.Equal(linesAcrossColumn, lines);
        }

        /// <summary>The preview of a rectangle's fill page with a custom hatch (lines 4 mm apart, 15 pixels) in black
        /// shows the hatch's lines with white between them, not a black fill.</summary>
        [Fact]
        public void TheFillPagesPreviewShowsACustomHatchAsItsLines()
        {
            Filled2DProperties props = new Filled2DProperties(typeof(BaseRect), 0, Filled2DType.Rect);
            Brivelin.CyGUI.Drawing.CustomHatches.CustomHatch hatch = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatch { Name = "Lines" };
            hatch.CHatchDesignList[0].CHatchLineList[0].BCreate = true;
            hatch.CHatchDesignList[0].CHatchLineList[0].DDistance = 0.004;
            props.FillProps.FillStyle = Brivelin.CyGUI.Drawing.FillStyle.CustomHatch;
            props.FillProps.FillColor = System.Drawing.Color.Black;
            props.FillProps.CHatch = hatch;
            Filled2DPropertyPage page = new Filled2DPropertyPage();
            page.SetDataReference(props);
            BindingFlags own = BindingFlags.Instance | BindingFlags.NonPublic;
            typeof(Filled2DPropertyPage).GetMethod("OnInitDialogPage", own).Invoke(page, new object[] { page, null });
            System.Windows.Forms.Panel preview = (System.Windows.Forms.Panel)typeof(Filled2DPropertyPage).GetField("drawingPreview", own).GetValue(page);
            preview.BorderStyle = System.Windows.Forms.BorderStyle.None;
            preview.Size = new System.Drawing.Size(200, 120);

            System.Drawing.Bitmap drawn = new System.Drawing.Bitmap(200, 120);
            using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(drawn))
            {
                g.Clear(System.Drawing.Color.White);
                typeof(Filled2DPropertyPage).GetMethod("OnWindowPaint", own).Invoke(page,
                    new object[] { preview, new System.Windows.Forms.PaintEventArgs(g, new System.Drawing.Rectangle(0, 0, 200, 120)) });
            }
            int white = 0;
            for (int y = 15; y <= 105; y++)
                if (drawn.GetPixel(100, y).GetBrightness() > 0.5f)
                    white++;
            Assert.InRange(white, 30, 90);
        }

        /// <summary>The insulation rectangle (a side, then the width) draws the insulation over the whole width, not just
        /// the side's line.</summary>
        [Fact]
        public void TheInsulationRectangleDrawsItsInsulationAcrossItsWidth()
        {
            IView view = GraphicsView();
            ClickTool("AddInsulationRectClick", view);
            Give(view.Document, new Vector3(0, 0, 0), new Vector3(8, 0, 0), new Vector3(4, 1, 0));

            System.Drawing.Bitmap drawn = Drawn(view);
            Assert.True(Inked(drawn, 110, 305, 690, 340) > 20);
        }

        /// <summary>The insulation trapezoid (two lines of two points each) draws the insulation between its lines.</summary>
        [Fact]
        public void TheInsulationTrapezoidDrawsItsInsulationBetweenItsLines()
        {
            IView view = GraphicsView();
            ClickTool("AddInsulationTrapezClick", view);
            Give(view.Document, new Vector3(0, 0, 0), new Vector3(8, 0, 0), new Vector3(0, 1, 0), new Vector3(8, 2, 0));

            Assert.Single(view.ActiveFoil.BaseObjectList.Cast<object>().OfType<BaseInsulationlineTrapez>());
            System.Drawing.Bitmap drawn = Drawn(view);
            Assert.True(Inked(drawn, 110, 305, 200, 340) > 10);
            Assert.True(Inked(drawn, 600, 230, 690, 280) > 10);
        }

        /// <summary>The 2D graphics project start makes a view that draws into its own view foil; a line drawn there is
        /// shown in that view.</summary>
        [Fact]
        public void ALineDrawnInTheProjectStartsGraphicsViewIsShownThere()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            ProjectStartCategorieEventArgs start = new ProjectStartCategorieEventArgs(null, doc, doc.Views[0].ActiveFoil, 1.0);
            typeof(Graphics2D).GetMethod("CreateGraphics2DView", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(new Graphics2D(), new object[] { start });
            IView view = (IView)start.returnedData;
            Feed(doc, new LineTool(doc, view.ActiveFoil, "Line", null, Tool.ExclusiveMode.Exclusive), new Vector3(1, 2, 0), new Vector3(4, 6, 0));

            BaseLine line = Assert.Single(view.ActiveFoil.BaseObjectList.Cast<object>().OfType<BaseLine>());
            Assert.True(((ViewMan2D)view.ViewMap.ViewMan).ObjectV2DDictionary.ContainsKey(line));
        }
    }
}
