using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using Brivelin.CyAEC.Materials;
using Brivelin.CyCore;
using Brivelin.CyCore.Tests;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo.IO;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.L2DMatrix;
using Xunit;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm.Tests
{
    /// <summary>The core started once with an MDI host, as the program does; message boxes are closed as a user would.</summary>
    public class DetailFixture : IDisposable
    {
        readonly TestHost host = new TestHost();
        readonly System.Windows.Forms.Timer closer = new System.Windows.Forms.Timer { Interval = 100 };

        public DetailFixture()
        {
            closer.Tick += delegate
            {
                foreach (System.Windows.Forms.Form form in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().ToList())
                    if (form.Modal)
                        form.DialogResult = System.Windows.Forms.DialogResult.OK;
            };
            closer.Start();
            IOManager.Initialize();
            Application.Initialize();
            Application.RegisterCoreBaseObjectTypes();
            Application.RegisterCoreBaseProperties();
            Application.MDIParent = host;
            host.Show();
        }

        public void Dispose()
        {
            closer.Dispose();
            host.Close();
            host.Dispose();
        }
    }

    /// <summary>
    /// A detail drawn through the plug-in's own element calls (CreateHeatArea, CreateHeatBoundary) and calculated
    /// through its calculation (ExternCalc: protocol, mesh, FEM, results), against hand results.
    /// </summary>
    public class DetailCalculationTests : IClassFixture<DetailFixture>
    {
        public DetailCalculationTests(DetailFixture core) { }

        static Poly2 Poly(params double[] xy)
        {
            Poly2 p = new Poly2();
            for (int i = 0; i < xy.Length; i += 2)
                p.Points.Add(new Vector2(xy[i], xy[i + 1]));
            return p;
        }

        static PsiDetailElement Detail(out IView view)
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            ViewManGraphics viewMan = new ViewManGraphics(doc, null);
            viewMan.Scale = 0.1;
            view = Application.CreateView(doc, viewMan, doc.ActiveFoil, false);
            ViewMapGeo viewMap = (ViewMapGeo)view.ViewMap;
            viewMap.ActiveFoil = viewMap.ViewFoil;
            PsiDetailElement detail = new PsiDetailElement(doc,
                new Brivelin.CyCore.Graphics2D.Filled2DProperties(typeof(PsiDetailElement), 0, Brivelin.CyCore.Graphics2D.Filled2DType.AECFill),
                new PsiDetailProperties(typeof(PsiDetailElement), 0));
            doc.InsertExclusively(detail, viewMap, Document.UndoMode.On);
            return detail;
        }

        // A zone of the given conductivity. Without a material database the zone has no material of its own
        // (CreateHeatArea then copies into the shared default), so the material is given to the zone as well.
        static void Zone(PsiDetailElement detail, Poly2 outline, double lambda)
        {
            AECMaterialData data = new AECMaterialData("lambda " + lambda);
            data.ThermalConductivity = lambda;
            Assert.True(detail.CreateHeatArea(outline, new AECMaterial(data), false, eMeshDensity.middle, false));
            ((SuperElementPoly)detail.LastObject).SuperProps.Materials.Add(new AECMaterial(data));
        }

        // A wall of 0.2 m (lambda 1.0) and 0.1 m (lambda 0.05), 1 m high; inside 20 °C (psi Rsi 0.13, f Rsi 0.25),
        // outside -5 °C (Rse 0.04).
        static PsiDetailElement Wall(out IView view)
        {
            PsiDetailElement detail = Detail(out view);
            DrawWall(detail);
            return detail;
        }

        // The wall's two zones and its inside and outside boundaries.
        static void DrawWall(PsiDetailElement detail)
        {
            Zone(detail, Poly(0, 0, 0.2, 0, 0.2, 1, 0, 1), 1.0);
            Zone(detail, Poly(0.2, 0, 0.3, 0, 0.3, 1, 0.2, 1), 0.05);
            Assert.True(detail.CreateHeatBoundary(BoundaryType.inside, Poly(0, 1, 0, 0), System.Drawing.Color.Red, "i", 20, 0.13, 20, 0.25));
            Assert.True(detail.CreateHeatBoundary(BoundaryType.outside, Poly(0.3, 0, 0.3, 1), System.Drawing.Color.Blue, "e", -5, 0.04, -5, 0.04));
        }

        // By hand: R = 0.13 + 0.2 / 1.0 + 0.1 / 0.05 + 0.04 = 2.37 m²K/W, q = 25 / 2.37 = 10.549 W/m; with the
        // automatic temperature difference (25 K between the boundaries) L2D = q / 25 = 0.42194 W/(m K).
        [Fact]
        public void WallHeatFlowAndCouplingAreTheHandResult()
        {
            IView view;
            PsiDetailElement detail = Wall(out view);
            detail.PsiProps.CalcType = ePsiThermTypeOfCalculation.psiValue;
            detail.PsiProps.CalcPsiDeltaTemType = ePsiThermTypeOfDeltaTemperature.automatic;
            detail.PsiProps.CalcWithFemCalculation = true;
            detail.ExternCalc(view, false);

            Assert.True(detail.IsCalculated());
            Assert.Equal(25.0 / 2.37, detail.FemHeat2D.HeatFlowPerMeter, 3);
            Assert.Equal(1.0 / 2.37, detail.ResultsPsiCalc.Value_L2D, 4);
        }

        // By hand: R = 0.25 + 0.2 + 2.0 + 0.04 = 2.49; the inside surface 20 - 25 * 0.25 / 2.49 = 17.490 °C;
        // fRsi = (17.490 + 5) / 25 = 0.8996.
        [Fact]
        public void WallFRsiIsTheHandResult()
        {
            IView view;
            PsiDetailElement detail = Wall(out view);
            detail.PsiProps.CalcType = ePsiThermTypeOfCalculation.fValue;
            detail.PsiProps.CalcWithFemCalculation = true;
            detail.ExternCalc(view, false);

            Assert.Equal(20.0 - 25.0 * 0.25 / 2.49, detail.ResultsFValCalc.CriticalTemperature, 3);
            Assert.Equal(1.0 - 0.25 / 2.49, detail.ResultsFValCalc.Value_f_Rsi, 3);
        }

        // A detail whose first calculation is refused (no zone yet: the calc-region check fails) and which is then
        // drawn and calculated again gives the wall's hand result (the refused mesh was kept, so the second run
        // skipped the check and calculated on it).
        [Fact]
        public void CalculationAfterARefusedOneIsTheHandResult()
        {
            IView view;
            PsiDetailElement detail = Detail(out view);
            detail.PsiProps.CalcType = ePsiThermTypeOfCalculation.psiValue;
            detail.PsiProps.CalcPsiDeltaTemType = ePsiThermTypeOfDeltaTemperature.automatic;
            detail.PsiProps.CalcWithFemCalculation = true;
            detail.ExternCalc(view, false);

            DrawWall(detail);
            detail.ExternCalc(view, false);

            Assert.Equal(25.0 / 2.37, detail.FemHeat2D.HeatFlowPerMeter, 3);
        }

        // The heat-flow arrows of a calculated wall: the flow plot they are drawn from is made from the solved model
        // (it was made only while there was no solver, so a solved model never got one).
        [Fact]
        public void SolvedWallGetsItsHeatFlowPlot()
        {
            IView view;
            PsiDetailElement detail = Wall(out view);
            detail.PsiProps.CalcType = ePsiThermTypeOfCalculation.psiValue;
            detail.PsiProps.CalcWithFemCalculation = true;
            detail.ExternCalc(view, false);
            Assert.Null(detail.FlowPlot);

            detail.CalcHeatFlowVectors();

            Assert.NotNull(detail.FlowPlot);
        }

        // A copy of the detail's settings keeps the largest finite element size the user set.
        [Fact]
        public void CopiedSettingsKeepTheMaximumElementSize()
        {
            PsiDetailProperties props = new PsiDetailProperties(typeof(PsiDetailElement), 0);
            props.CalcMaxFiniteElementSize = 0.2;

            Assert.Equal(0.2, ((PsiDetailProperties)props.Clone()).CalcMaxFiniteElementSize, 6);
        }

        // An outside corner of two 0.3 m walls (lambda 0.5), inside 20 °C (f Rsi 0.25), outside -5 °C: the plain
        // wall has fRsi 1 - 0.25 / (0.25 + 0.6 + 0.04) = 0.719 by hand; the corner's coldest inside point is the
        // inner corner, and its fRsi lies below the plain wall's.
        [Fact]
        public void CornerFRsiLiesBelowThePlainWallsAtTheInnerCorner()
        {
            IView view;
            PsiDetailElement detail = Detail(out view);
            Zone(detail, Poly(0, 0, 0.3, 0, 0.3, 1.3, 0, 1.3), 0.5);
            Zone(detail, Poly(0.3, 0, 1.3, 0, 1.3, 0.3, 0.3, 0.3), 0.5);
            Assert.True(detail.CreateHeatBoundary(BoundaryType.inside, Poly(1.3, 0.3, 0.3, 0.3, 0.3, 1.3), System.Drawing.Color.Red, "i", 20, 0.13, 20, 0.25));
            Assert.True(detail.CreateHeatBoundary(BoundaryType.outside, Poly(0, 1.3, 0, 0, 1.3, 0), System.Drawing.Color.Blue, "e", -5, 0.04, -5, 0.04));
            detail.PsiProps.CalcType = ePsiThermTypeOfCalculation.fValue;
            detail.PsiProps.CalcWithFemCalculation = true;
            detail.ExternCalc(view, false);

            double fRsi = detail.ResultsFValCalc.Value_f_Rsi;
            Assert.InRange(fRsi, 0.3, 1.0 - 0.25 / 0.89 - 0.01);
            Assert.Equal(0.3, detail.PsiProps.FRsiCalcPosX, 2);
            Assert.Equal(0.3, detail.PsiProps.FRsiCalcPosY, 2);
        }

        // The DIN 4108 table the plug-in ships, read by its own loader beside the program (here the test host, so the
        // test puts the shipped file there for the read): each boundary takes its table entry as the boundary page
        // copies it, so the wall with the heat flow upward inside (Rsi 0.10) and outside air (Rse 0.04) gives
        // 25 / (0.10 + 0.2 + 2.0 + 0.04) W/m by hand.
        [Fact]
        public void BoundaryFromTheDinTableHasItsResistance()
        {
            string file = Path.Combine(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "PsiTherm.Boundaries.xml");
            bool put = !File.Exists(file);
            if (put)
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PsiTherm.Boundaries.xml"), file);
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            Boundary4108Table table = new Boundary4108Table();
            try
            {
                Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");	// the culture whose table lies beside the program
                table.LoadFromXML();
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
                if (put)
                    File.Delete(file);
            }
            Boundary4108Entry inside = table.list.Single(entry => entry.name == "Innen oben");
            Boundary4108Entry outside = table.list.Single(entry => entry.name == "Außen");

            IView view;
            PsiDetailElement detail = Wall(out view);
            foreach (var boundary in detail.GetBoundaryElements())
                boundary.BoundProps.Data.CopyValuesFrom(boundary.Polygon.Points[0].x < 0.15 ? inside : outside);
            detail.PsiProps.CalcType = ePsiThermTypeOfCalculation.psiValue;
            detail.PsiProps.CalcWithFemCalculation = true;
            detail.ExternCalc(view, false);

            Assert.Equal(0.10, inside.psiRs, 6);
            Assert.Equal(0.04, outside.psiRs, 6);
            Assert.Equal(25.0 / 2.34, detail.FemHeat2D.HeatFlowPerMeter, 3);
        }

        // The room matrix of the wall with the inside as room 1 and the outside as room 2: each room at 1 K against
        // the other at 0 K couples with 1 / 2.37 W/(m K); both slots of a room keep it as a flow leaving the room.
        [Fact]
        public void RoomMatrixHoldsEachRoomsCouplingPerKelvin()
        {
            IView view;
            PsiDetailElement detail = Wall(out view);
            foreach (var boundary in detail.GetBoundaryElements())
                boundary.BoundProps.RoomNumber = boundary.Polygon.Points[0].x < 0.15 ? 1 : 2;
            L2DRoomMatrix matrix = detail.PsiProps.RoomMatrix;
            matrix.RoomList.Clear();
            L2DRoomData room1 = new L2DRoomData { RoomID = 1 };
            room1.NeigIdList.Add(-1);
            room1.NeigIdList.Add(2);
            L2DRoomData room2 = new L2DRoomData { RoomID = 2 };
            room2.NeigIdList.Add(1);
            room2.NeigIdList.Add(-1);
            matrix.RoomList.Add(room1);
            matrix.RoomList.Add(room2);
            detail.PsiProps.CalcType = ePsiThermTypeOfCalculation.psiValue;
            detail.PsiProps.CalcWithMultiTemp = true;
            detail.PsiProps.CalcWithFemCalculation = true;
            detail.ExternCalc(view, false);

            Assert.True(detail.IsCalculated());
            foreach (L2DRoomData room in matrix.RoomList)
            {
                Assert.Equal(-1.0 / 2.37, room.HeatFlowList[0], 4);
                Assert.Equal(-1.0 / 2.37, room.HeatFlowList[1], 4);
                Assert.NotNull(room.FemPlot);
            }
            // The boundaries keep their own temperatures.
            Assert.Equal(20.0, detail.Mesh.Boundaries.Max(line => line.Value2), 6);
        }

        // A zone moved by a plain translation keeps the order of its outline, as its bound polys do (the outline was
        // reversed for any matrix, not only for a mirror).
        [Fact]
        public void TranslatedZoneKeepsItsOutlineOrder()
        {
            IView view;
            PsiDetailElement detail = Detail(out view);
            Zone(detail, Poly(0, 0, 0.2, 0, 0.2, 1, 0, 1), 1.0);
            SuperElementPoly zone = (SuperElementPoly)detail.LastObject;
            Vector3 second = new Vector3(zone.Polygon.Points[1]);

            zone.Transform(Matrix4.Translation(1, 0, 0), false);

            Assert.Equal(second.x + 1, zone.Polygon.Points[1].x, 6);
            Assert.Equal(second.y, zone.Polygon.Points[1].y, 6);
        }

        // A U-value section through the wall finds its two layers; one beside the wall crosses no material and gives no
        // U-value (its layers were cleared and a U-value was calculated from none).
        [Fact]
        public void SectionBesideTheWallGivesNoUValue()
        {
            IView view;
            PsiDetailElement detail = Wall(out view);
            UValueSectionProperties props = new UValueSectionProperties(typeof(UValueSectionElement), 0);
            UValueSectionElement through = new UValueSectionElement(detail.Document, true, new Vector3(-0.1, 0.5, 0), new Vector3(0.4, 0.5, 0), props);
            through.Calc(view.ViewMap.ViewFoil.BaseObjectList, through.UValProps);
            Assert.Equal(2, through.UValProps.LayerList.Count);

            UValueSectionElement beside = new UValueSectionElement(detail.Document, true, new Vector3(0.5, 0.5, 0), new Vector3(1.0, 0.5, 0), props);
            Assert.False(beside.Calc(view.ViewMap.ViewFoil.BaseObjectList, beside.UValProps));
        }

        // A section arrow longer than its head ends at its length; with the defaults its tail starts 0.04 before the
        // section (the tip lay that offset beyond the section's end as well).
        [Fact]
        public void SectionArrowEndsAtItsLength()
        {
            UValueSectionProperties props = new UValueSectionProperties(typeof(UValueSectionElement), 0);
            Poly2 arrow = props.GetArrowPolyLocationZero(0.5);

            Assert.Equal(0.5, arrow.Points[3].x, 6);
            Assert.Equal(0.0, arrow.Points[3].y, 6);
            Assert.Equal(-0.04, arrow.Points[0].x, 6);
        }

        static T Find<T>(System.Windows.Forms.Control parent) where T : System.Windows.Forms.Control
        {
            foreach (System.Windows.Forms.Control child in parent.Controls)
            {
                T found = child as T ?? Find<T>(child);
                if (found != null)
                    return found;
            }
            return null;
        }

        // The multi-temperature dialog on the wall: its room pair page takes the rooms of the boundaries (under Mono
        // that page's grid never finished building: the cell indexer there inserts a cell), and after the calculation
        // its matrix page lists each room's coupling as the matrix keeps it.
        [Fact]
        public void MatrixDialogListsTheRoomsCouplings()
        {
            IView view;
            PsiDetailElement detail = Wall(out view);
            foreach (var boundary in detail.GetBoundaryElements())
                boundary.BoundProps.RoomNumber = boundary.Polygon.Points[0].x < 0.15 ? 1 : 2;
            detail.PsiProps.CalcType = ePsiThermTypeOfCalculation.psiValue;
            detail.PsiProps.CalcWithMultiTemp = true;
            using (FormModL2L dialog = new FormModL2L(detail, view))
            {
                dialog.Show();
                L2DRoomMatrix matrix = detail.PsiProps.RoomMatrix;
                Assert.Equal(new[] { 1, 2 }, matrix.RoomList.Select(room => room.RoomID));
                foreach (L2DRoomData room in matrix.RoomList)
                    foreach (L2DRoomData other in matrix.RoomList)
                        room.NeigIdList.Add(other == room ? -1 : other.RoomID);
                detail.PsiProps.CalcWithFemCalculation = true;
                detail.ExternCalc(view, false);

                CalcL2DMatrixCrtl matrixPage = Find<CalcL2DMatrixCrtl>(dialog);
                matrixPage.UpdateDialogData(false);
                System.Windows.Forms.DataGridView grid = Find<System.Windows.Forms.DataGridView>(matrixPage);
                Assert.Equal("1", grid.Rows[0].Cells[0].Value);
                Assert.Equal((-1.0 / 2.37).ToString("F4"), grid.Rows[0].Cells[2].Value);
                Assert.Equal((-1.0 / 2.37).ToString("F4"), grid.Rows[1].Cells[1].Value);
            }
        }

        // The room dialog's boundary page with no detail view behind it: its reset button does nothing (it walked the
        // boundaries of a view the page never took, a null reference).
        [Fact]
        public void ResettingTheRoomsWithoutADetailViewDoesNothing()
        {
            using (var page = new global::A.ModLinePropertyCtrl())
            using (var form = new System.Windows.Forms.Form())
            {
                form.Controls.Add(page);
                form.Show();
                Find<Infragistics.Win.Misc.UltraButton>(page).PerformClick();
            }
        }

        class PaintedView : L2DView
        {
            public Bitmap Paint(Size size, Rectangle clip)
            {
                Bitmap bmp = new Bitmap(size.Width, size.Height);
                using (Graphics g = Graphics.FromImage(bmp))
                {
                    g.Clear(Color.Magenta);
                    OnPaint(new System.Windows.Forms.PaintEventArgs(g, clip));
                }
                return bmp;
            }
        }

        // The room dialog's preview repainting a part away from its corner paints that part as a full repaint does (the
        // part was drawn at the corner, and the uncovered part kept what lay there before).
        [Fact]
        public void PartOfThePreviewRepaintsAsTheWholeDoes()
        {
            IView view;
            PsiDetailElement detail = Wall(out view);
            using (FormModL2L dialog = new FormModL2L(detail, view))
            using (PaintedView preview = new PaintedView { Size = new Size(120, 100) })
            {
                dialog.Controls.Add(preview);
                dialog.Show();
                Rectangle part = new Rectangle(60, 50, 60, 50);
                using (Bitmap whole = preview.Paint(preview.Size, new Rectangle(Point.Empty, preview.Size)))
                using (Bitmap partly = preview.Paint(preview.Size, part))
                    for (int x = part.Left; x < part.Right; x++)
                        for (int y = part.Top; y < part.Bottom; y++)
                            Assert.Equal(whole.GetPixel(x, y), partly.GetPixel(x, y));
            }
        }

        // After the calculation each boundary line keeps its heat flow and its number, which the boundary legend and
        // the boundary's lettering show: 25 / 2.37 W/m into the wall inside, out of it outside (the lines handed to the
        // mesh lay 0.5 mm off the boundaries, so no line was found again: the legend showed no flows).
        [Fact]
        public void BoundariesKeepTheirHeatFlowForTheLegend()
        {
            IView view;
            PsiDetailElement detail = Wall(out view);
            detail.PsiProps.CalcType = ePsiThermTypeOfCalculation.psiValue;
            detail.PsiProps.CalcWithFemCalculation = true;
            detail.ExternCalc(view, false);

            foreach (BoundaryElement boundary in detail.GetBoundaryElements())
            {
                double sign = boundary.Polygon.Points[0].x < 0.15 ? 1.0 : -1.0;	// inside at x = 0
                Assert.Equal(sign * 25.0 / 2.37, boundary.GetHeatFlows()[0], 3);
                Assert.NotEqual("", boundary.GetLetterings()[0]);
            }
        }

        // The boundary legend tool (a one-point tool, as the colour bar's and the material legend's) places its legend
        // at the point it takes, on the detail (it waited for a result the one-point tool never gives: no legend came).
        [Fact]
        public void BoundaryLegendToolPlacesItsLegend()
        {
            IView view;
            PsiDetailElement detail = Wall(out view);
            Brivelin.CyCore.Tools.Tool tool = new Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend.ToolBoundaryLegend(detail, detail.Document,
                view.ActiveFoil, "legend", Brivelin.CyCore.Tools.Tool.ExclusiveMode.singleActive);
            detail.Document.ToolStack.Push(tool, true);
            tool.CurrentTransferPoint = new Vector3(0.5, 0.5, 0);
            tool.TransferPoint();

            var legend = Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend.BoundaryLegendElement.Find(view.ViewMap.ViewFoil);
            Assert.NotNull(legend);
            Assert.Same(detail, legend.ParentObj);
            Assert.Equal(0.5, legend.Transformation.ExtractTranslate().x, 6);
        }

        static AECMaterial Material(string name, double lambda, double density, double mu)
        {
            AECMaterialData data = new AECMaterialData(name);
            data.ThermalConductivity = lambda;
            data.RawDensity = density;
            data.DiffusionResistanceMin = data.DiffusionResistanceMax = mu;
            return new AECMaterial(data);
        }

        // The U-value section page hands the section's layers and its Rsi/Rse to its Glaser diagram under the page's
        // DIN 4108-3 climate: 10 cm insulation inside 2 cm of a tight board condenses 8.34 kg/m² (by hand, as in
        // GlaserDiagramTests). The page could not be built: its layout resources were in no file.
        [Fact]
        public void UValueSectionPageShowsTheSectionsGlaserDiagram()
        {
            UValueSectionProperties section = new UValueSectionProperties(typeof(UValueSectionElement), 0) { Rsi = 0.25, Rse = 0.04 };
            section.LayerList.Add(new UValueSectionLayer(Material("Insulation", 0.04, 30, 1), 0.10));
            section.LayerList.Add(new UValueSectionLayer(Material("Board", 0.2, 600, 100), 0.02));
            using (var page = new Brivelin.PlugIns.PsiTherm.Elements.Pages.UValueSectionPage())
            using (var form = new System.Windows.Forms.Form())
            {
                page.SetDataReference(section);
                form.Controls.Add(page);
                form.Show();
                page.PerformLayout();
                Assert.Equal(8.344, Find<Brivelin.Glaserdiagramm.GlaserControl>(page).Tauwasser, 2);
            }
        }

        class LegendPage : Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend.MaterialLegendPage
        {
            public void Transfer(bool toData) { UpdateDialogData(toData); }
        }

        // The material legend page shows the legend's sizes and writes them back (its controls were never built, as
        // the colour bar's, boundary legend's and temperature label's pages: no constructor called InitializeComponent).
        [Fact]
        public void MaterialLegendPageTakesTheLegendsSizesBack()
        {
            var legend = new Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend.MaterialLegendProperties(typeof(Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend.MaterialLegendElement), 0);
            legend.TextSize = 0.7;
            using (LegendPage page = new LegendPage())
            {
                page.SetDataReference(legend);
                page.Transfer(false);
                legend.TextSize = 5;
                page.Transfer(true);
            }
            Assert.Equal(0.7, legend.TextSize, 6);
        }

        class DetailPage : Brivelin.PlugIns.PsiTherm.Elements.Pages.PsiDetailPage
        {
            public void Transfer(bool toData) { UpdateDialogData(toData); }
        }

        // The detail's property page hands the detail's settings to its main control (the page could not be built: its
        // layout resources were in no file).
        [Fact]
        public void DetailPageShowsTheDetailsSettingsInItsMainControl()
        {
            PsiDetailProperties props = new PsiDetailProperties(typeof(PsiDetailElement), 0);
            props.RemarkText1 = "eaves";
            using (DetailPage page = new DetailPage())
            {
                page.SetDataReference(props);
                page.Transfer(false);
                Assert.Equal("eaves", page.Controls.Find("mTextRemark1", true)[0].Text);
            }
        }

        // The XML report written when saving (WriteXmlOutput over the document's details): the calculated wall with
        // its results and the pictures file beside it (a result element named with '%' once failed every detail).
        [Fact]
        public void XmlReportHoldsTheCalculatedWall()
        {
            IView view;
            PsiDetailElement detail = Wall(out view);
            detail.PsiProps.CalcType = ePsiThermTypeOfCalculation.psiValue;
            detail.PsiProps.CalcWithFemCalculation = true;
            detail.ExternCalc(view, false);
            string file = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "PsiThermReportTest.xml");
            Assert.True(new global::PsiMain.Printout.WriteXmlOutput(detail.Document).TransferToXmlFile(file));

            System.Xml.XmlDocument xml = new System.Xml.XmlDocument();
            xml.Load(file);
            System.Xml.XmlNode flow = xml.SelectSingleNode("/XmlProtocol/PsiDetail/PsiThermItem/ResultsPsiValue/TotalHeatFlowBase");
            Assert.NotNull(flow);
            Assert.Equal(25.0 / 2.37, double.Parse(flow.InnerText, System.Globalization.CultureInfo.InvariantCulture), 2);
            Assert.True(new System.IO.FileInfo(file + ".imgRes").Length > 0);
        }

        // The printout of a detail with nine rooms, one more than its matrix header has cells: every room gets its row with
        // the couplings of the first eight rooms, and the rest of the report is filled (the guard tested the row, not the
        // column: the ninth cell of the first row threw and left the rest of the report empty).
        [Fact]
        public void PrintoutOfNineRoomsFillsTheMatrixAndTheRest()
        {
            IView view;
            PsiDetailElement detail = Wall(out view);
            detail.PsiProps.CalcWithMultiTemp = true;
            detail.PsiProps.RoomMatrix.RoomList.Clear();
            for (int r = 1; r <= 9; r++)
            {
                L2DRoomData room = new L2DRoomData { RoomID = r };
                for (int c = 1; c <= 9; c++)
                    room.HeatFlowList.Add(-0.5);
                detail.PsiProps.RoomMatrix.RoomList.Add(room);
            }
            var item = new Brivelin.PlugIns.PsiTherm.Printout.PsiThermItem(detail, detail.PsiProps, view);

            var lines = item.L2dCalculation.L2dMatrix.L2dMatrixLineList;
            Assert.Equal(9, lines.Count);
            Assert.NotEqual("", lines[8].Value8);
            Assert.Equal(2, item.MaterialList.Count);
        }

        // Writing the report over an older, longer pictures file leaves no stale bytes behind its pictures.
        [Fact]
        public void XmlReportRewritesALongerPicturesFile()
        {
            IView view;
            PsiDetailElement detail = Wall(out view);
            string file = Path.Combine(Path.GetTempPath(), "PsiThermReportRewriteTest.xml");
            File.WriteAllBytes(file + ".imgRes", new byte[1 << 20]);
            Assert.True(new global::PsiMain.Printout.WriteXmlOutput(detail.Document).TransferToXmlFile(file));

            using (BinaryReader reader = new BinaryReader(File.OpenRead(file + ".imgRes")))
            {
                int count = reader.ReadInt32();
                for (int i = 0; i < count; i++)
                {
                    reader.ReadString();
                    reader.BaseStream.Seek(reader.ReadInt32(), SeekOrigin.Current);
                }
                Assert.Equal(reader.BaseStream.Length, reader.BaseStream.Position);
            }
        }
    }
}
