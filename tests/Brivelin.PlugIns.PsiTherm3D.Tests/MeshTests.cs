using System;
using System.Linq;
using System.Collections.Generic;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore.Tests;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.V2D;
using Brivelin.PrilaZo.IO;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Text;
using Brivelin.PlugIns.PsiTherm3D.Forms;
using Brivelin.PlugIns.PsiTherm3D.Mesh;
using Xunit;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm3D.Tests
{
    /// <summary>The core started once with an MDI host, as the program does; message boxes are closed as a user would
    /// (their texts kept), the mesh creator and calculation windows once their closing box was closed.</summary>
    public class MeshFixture : IDisposable
    {
        readonly TestHost host = new TestHost();
        readonly System.Windows.Forms.Timer closer = new System.Windows.Forms.Timer { Interval = 100 };
        public bool boxClosed;
        public string Boxes = "";

        public MeshFixture()
        {
            closer.Tick += delegate
            {
                foreach (System.Windows.Forms.Form form in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().ToList())
                    if (form.Modal && !(form is MeshCreatorControl || form is PsiTherm3DCalcProtocol))
                    {
                        boxClosed = true;
                        Boxes += form.Text + "|" + string.Join("|", form.Controls.Cast<System.Windows.Forms.Control>().Select(c => c.Text)) + ";";
                        form.DialogResult = System.Windows.Forms.DialogResult.OK;
                    }
                    else if ((form is MeshCreatorControl || form is PsiTherm3DCalcProtocol) && boxClosed)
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
    /// The mesh of a detail made as the plug-in's mesh tool makes it (GenerateMacroMesh: the mesh creator window runs
    /// the generator) and the boundary file of the solver (FileOut, as CalculateHeatFlow writes it after the mesh).
    /// </summary>
    public class MeshTests : IClassFixture<MeshFixture>
    {
        readonly MeshFixture core;
        public MeshTests(MeshFixture core) { this.core = core; }

        static SuperSlabElement Slab(Document doc)
        {
            SuperSlabProperties slabProps = new SuperSlabProperties(typeof(SuperSlabElement), 0, false);
            slabProps.Thickness = 0.3;
            Poly2 rect = new Poly2();
            rect.Points.Add(new Vector2(0, 0));
            rect.Points.Add(new Vector2(1, 0));
            rect.Points.Add(new Vector2(1, 1));
            rect.Points.Add(new Vector2(0, 1));
            SuperSlabElement slab = new SuperSlabElement(doc, new Matrix34(Matrix34.identityMatrix), rect, slabProps);
            SuperElement3DProperties superProps = new SuperElement3DProperties(typeof(SuperSlabElement), 0);
            superProps.Lambda = 1.0;
            slab.Properties.Add(superProps);
            return slab;
        }

        // A slab 0.3 thick (z 0 to 0.3, 1 x 1) of a material with lambda 1 in a detail: its mesh has nodes on both
        // faces and none outside them.
        [Fact]
        public void MeshOfSlabHasNodesOnBothFaces()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            PsiDetail3DElement detail = new PsiDetail3DElement(doc, new PsiDetail3DProperties());

            detail.AddChildElement(Slab(doc), false);

            core.boxClosed = false;
            Assert.True(detail.GenerateMacroMesh(), core.Boxes);

            double min = double.MaxValue, max = double.MinValue;
            foreach (var node in detail.DataMacroMesh.coords)
            {
                min = Math.Min(min, node.coord.z);
                max = Math.Max(max, node.coord.z);
            }
            Assert.Equal(0.0, min, 6);
            Assert.Equal(0.3, max, 6);
        }

        // The boundary slab's own constructor (the class is the plug-in's own, not public).
        static AECElement BoundarySlab(Document doc, double z, BoundaryType type, int id, double temp, double rs)
        {
            BoundarySlabProperties props = new BoundarySlabProperties(typeof(BoundarySlabProperties).Assembly.GetType("Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys.BoundarySlabElement"), 0, false);
            props.Thickness = 0.1;
            BoundaryPropertries3D bound = new BoundaryPropertries3D(props.BaseObjectType, 0, type);
            bound.Data.id = id;
            bound.Data.psiTemp = temp;
            bound.Data.psiRs = rs;
            Poly2 rect = new Poly2();
            rect.Points.Add(new Vector2(0, 0));
            rect.Points.Add(new Vector2(1, 0));
            rect.Points.Add(new Vector2(1, 1));
            rect.Points.Add(new Vector2(0, 1));
            Matrix34 at = Matrix34.Translation(0, 0, z);
            AECElement slab = (AECElement)Activator.CreateInstance(props.BaseObjectType, doc, at, rect, props);
            slab.Properties.Add(bound);
            return slab;
        }

        // The slab between an inside boundary below it (20 °C, Rsi 0.13) and an outside one above (-5 °C, Rse 0.04):
        // the boundary file FileOut writes holds the two sections with their coefficients and temperatures, and
        // faces of the mesh on both.
        [Fact]
        public void BoundaryFileOfSlabBetweenBoundariesHoldsBothSectionsAndTheirFaces()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            PsiDetail3DProperties detailProps = new PsiDetail3DProperties();
            detailProps.CalcType = ePsiTherm3DTypeOfCalculation.psiValue;
            PsiDetail3DElement detail = new PsiDetail3DElement(doc, detailProps);
            detail.AddChildElement(Slab(doc), false);
            detail.AddChildElement(BoundarySlab(doc, -0.1, BoundaryType.inside, 1, 20.0, 0.13), false);
            detail.AddChildElement(BoundarySlab(doc, 0.3, BoundaryType.outside, 2, -5.0, 0.04), false);
            core.boxClosed = false;
            Assert.True(detail.GenerateMacroMesh(), core.Boxes);

            Assert.True(detail.FileOut(true));

            string[] lines = System.IO.File.ReadAllLines(detail.psi60OutPath(true));
            Assert.Equal("2", lines[0]);
            Assert.Equal("1 3 " + (1 / 0.13).ToString(System.Globalization.CultureInfo.InvariantCulture) + " 20", lines[1]);
            Assert.Equal("2 3 25 -5", lines[2]);
            int faces = int.Parse(lines[3]);
            Assert.Contains(lines.Skip(4).Take(faces), l => l.Split(' ')[1] == "1");
            Assert.Contains(lines.Skip(4).Take(faces), l => l.Split(' ')[1] == "2");
        }

        // The heat flow of a meshed detail whose solver files were never written: the solver reads nothing, the
        // detail stays uncalculated.
        [Fact]
        public void HeatFlowWithoutSolverFilesLeavesDetailUncalculated()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            PsiDetail3DElement detail = new PsiDetail3DElement(doc, new PsiDetail3DProperties());
            detail.AddChildElement(Slab(doc), false);
            core.boxClosed = false;
            Assert.True(detail.GenerateMacroMesh(), core.Boxes);

            core.boxClosed = false;
            Assert.False(detail.CalculateHeatFlow(false));
            Assert.False(detail.IsCalculated());
        }

        // A temperature label placed in a 2D view as the label tool places a view-specific one (in this class for its
        // started core): its frame lines and text are in the view with the core's Visible bit, which the view draws by.
        [Fact]
        public void TemperatureLabelIsDrawnVisible()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            ViewManGraphics viewMan = new ViewManGraphics(doc, null);
            IView view = Application.CreateView(doc, viewMan, doc.ActiveFoil, false);
            TemperatureLabel label = new TemperatureLabel(doc, null, view, true, new TextProperties(typeof(TemperatureLabel), 0),
                new TemperatureLabelProperties(), new Vector3(0, 0, 0), new Vector3(0, 0, 0));
            label.Transformation.MoveTo(new Vector3(1, 1, 0));
            doc.InsertExclusively(label, view.ViewMap, Document.UndoMode.On);

            V2DObjectList pieces = viewMan.ObjectV2DDictionary[label];
            Assert.NotEmpty(pieces.Cast<V2DObject>());
            Assert.All(pieces.Cast<V2DObject>(), piece => Assert.True(piece.Visible));
        }

        // A tetrahedron of a slab in a detail, refined at two points of its edge (0,0,0)-(3,0,0), given far point
        // first as the sewing collects them: the refined tetrahedron and its new pieces fill it without overlap.
        [Fact]
        public void TetrahedronRefinedAtTwoEdgePointsIsFilledByItsPieces()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            PsiDetail3DElement detail = new PsiDetail3DElement(doc, new PsiDetail3DProperties());
            Poly2 rect = new Poly2();
            rect.Points.Add(new Vector2(0, 0));
            rect.Points.Add(new Vector2(1, 0));
            rect.Points.Add(new Vector2(1, 1));
            SuperSlabElement slab = new SuperSlabElement(doc, new Matrix34(Matrix34.identityMatrix), rect,
                new SuperSlabProperties(typeof(SuperSlabElement), 0, false));
            detail.AddChildElement(slab, false);
            MacroMesh mesh = new MacroMesh(0.001);
            detail.DataMacroMesh = mesh;
            foreach (double[] p in new[] { new[] { 0.0, 0, 0 }, new[] { 3.0, 0, 0 }, new[] { 0.0, 1, 0 }, new[] { 0.0, 0, 1 },
                                           new[] { 2.0, 0, 0 }, new[] { 1.0, 0, 0 } })
                mesh.coords.Add(new MeshNode(p[0], p[1], p[2], 0));

            MacroTetraeder tetra = new MacroTetraeder(slab, 0, 1, 2, 3, true);
            double whole = Math.Abs(tetra.CalcVolume(mesh));
            List<MacroFemEle> pieces = tetra.Refine(0, 1, new List<int> { 4, 5 });

            Assert.Equal(2, pieces.Count);
            double sum = Math.Abs(tetra.CalcVolume(mesh)) + pieces.Sum(piece => Math.Abs(piece.CalcVolume(mesh)));
            Assert.Equal(whole, sum, 9);
        }

        // A temperature label with the label tool's alignment (left, top) at (1,1): the text hangs below that point,
        // and its frame line runs under the text, below the point.
        [Fact]
        public void FrameLineOfTopAlignedTemperatureLabelRunsUnderItsText()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            ViewManGraphics viewMan = new ViewManGraphics(doc, null);
            IView view = Application.CreateView(doc, viewMan, doc.ActiveFoil, false);
            TextProperties textProps = new TextProperties(typeof(TemperatureLabel), 0);
            textProps.TextData.HAlign = CyGUI.Drawing.HAlignment.Left;
            textProps.TextData.VAlign = CyGUI.Drawing.VAlignment.Top;
            TemperatureLabel label = new TemperatureLabel(doc, null, view, true, textProps,
                new TemperatureLabelProperties(), new Vector3(1, 1, 0), new Vector3(1, 1, 0));
            label.Transformation.MoveTo(new Vector3(1, 1, 0));
            doc.InsertExclusively(label, view.ViewMap, Document.UndoMode.On);

            V2DLine frame = viewMan.ObjectV2DDictionary[label].Cast<V2DObject>().OfType<V2DLine>()
                .Single(line => Math.Abs(line.Line.p1.y - line.Line.p2.y) < 1e-9);
            Assert.True(frame.Line.p1.y < 1 - 1e-6, "frame line at y " + frame.Line.p1.y);
        }

        // A wbm file of one 1 x 1 slab and no boundary conditions (no BoundaryElements node) imports that slab (the
        // scene manager started, as the program starts it).
        [Fact]
        public void WbmFileWithoutBoundaryElementsImportsItsSlab()
        {
            Brivelin.MeltaBex.Public.SceneManager.StartupInitialize();
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            IView view = Application.CreateView(doc, new ViewManGraphics(doc, null), doc.ActiveFoil, false);
            string points = "";
            foreach (string xy in new[] { "0 0", "1 0", "1 1", "0 1" })
                points += "<Point><Type>" + (points == "" ? ResourceHelper.GetString("WBImporter_XmlNodeName_BoundingPoly2") : "")
                    + "</Type><X>" + xy.Split(' ')[0] + "</X><Y>" + xy.Split(' ')[1] + "</Y></Point>";
            string file = System.IO.Path.GetTempFileName();
            System.IO.File.WriteAllText(file, "<brivelin><Version value=\"2\"/><Construction><SlabNcBase><SuperSlabElements><SuperSlabElement>"
                + "<Name>Concrete</Name><Qualification>C</Qualification><LambdaXYZ>2</LambdaXYZ><Color>0</Color><PointList>" + points
                + "</PointList></SuperSlabElement></SuperSlabElements></SlabNcBase></Construction></brivelin>");
            try
            {
                Assert.Single(new V2D.C1WBImporter(view, file).CreateSuperSlabElementsFromFile(2, 0.3));
            }
            finally
            {
                System.IO.File.Delete(file);
            }
        }
    }
}
