using System;
using System.Linq;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore.Tests;
using Brivelin.PrilaZo.IO;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
using Brivelin.PlugIns.PsiTherm3D.Forms;
using Xunit;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm3D.Tests
{
    /// <summary>
    /// The mesh of a detail made as the plug-in's mesh tool makes it (GenerateMacroMesh: the mesh creator window runs
    /// the generator; its closing message box is closed as a user would, then the window).
    /// </summary>
    public class MeshTests : IDisposable
    {
        readonly TestHost host = new TestHost();
        readonly System.Windows.Forms.Timer closer = new System.Windows.Forms.Timer { Interval = 100 };
        bool boxClosed;
        string Boxes = "";

        public MeshTests()
        {
            closer.Tick += delegate
            {
                foreach (System.Windows.Forms.Form form in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().ToList())
                    if (form.Modal && !(form is MeshCreatorControl))
                    {
                        boxClosed = true;
                        Boxes += form.Text + "|" + string.Join("|", form.Controls.Cast<System.Windows.Forms.Control>().Select(c => c.Text)) + ";";
                        form.DialogResult = System.Windows.Forms.DialogResult.OK;
                    }
                    else if (form is MeshCreatorControl && boxClosed)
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

        // A slab 0.3 thick (z 0 to 0.3, 1 x 1) of a material with lambda 1 in a detail: its mesh has nodes on both
        // faces and none outside them.
        [Fact]
        public void MeshOfSlabHasNodesOnBothFaces()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            PsiDetail3DElement detail = new PsiDetail3DElement(doc, new PsiDetail3DProperties());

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
            detail.AddChildElement(slab, false);

            boxClosed = false;
            Assert.True(detail.GenerateMacroMesh(), Boxes);

            double min = double.MaxValue, max = double.MinValue;
            foreach (var node in detail.DataMacroMesh.coords)
            {
                min = Math.Min(min, node.coord.z);
                max = Math.Max(max, node.coord.z);
            }
            Assert.Equal(0.0, min, 6);
            Assert.Equal(0.3, max, 6);
        }
    }
}
