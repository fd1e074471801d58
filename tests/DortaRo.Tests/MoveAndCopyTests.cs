using System;
using System.Linq;
using Brivelin.CyCore;
using Brivelin.CyCore.Tests;
using Brivelin.PrilaZo.IO;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using DortaRo.Elements.BarElements;
using DortaRo.Elements.MoveAndCopy;
using Xunit;
using Application = Brivelin.CyCore.Application;

namespace DortaRo.Tests
{
    /// <summary>Starts the core with an MDI host, as the program does before a tool runs in a view; the message
    /// boxes on the way are closed as a user would, and their texts kept.</summary>
    public class CoreFixture : IDisposable
    {
        public readonly TestHost Host = new TestHost();
        public readonly System.Collections.Generic.List<string> Boxes = new System.Collections.Generic.List<string>();
        private readonly System.Windows.Forms.Timer boxCloser = new System.Windows.Forms.Timer { Interval = 100 };

        public CoreFixture()
        {
            boxCloser.Tick += delegate
            {
                foreach (System.Windows.Forms.Form form in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().ToList())
                    if (form.Modal)
                    {
                        Boxes.Add(form.GetType().Name + ": " + form.Text);
                        form.DialogResult = System.Windows.Forms.DialogResult.No;
                    }
            };
            boxCloser.Start();
            IOManager.Initialize();
            Application.Initialize();
            Application.RegisterCoreBaseObjectTypes();
            Application.RegisterCoreBaseProperties();
            Brivelin.MeltaBex.Public.SceneManager.StartupInitialize();
            Application.MDIParent = Host;
            // the scene started as the main window does (its node factories registered)
            Brivelin.MeltaBex.Public.SceneManager.StartupInitialize();
            Host.Show();
        }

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
    public class MoveAndCopyTests
    {
        // The copy tool with its handle at the origin and its target at the given vector, as its
        // two picks leave it; the dialog's count of copies set.
        class CopyByVector : Tool3DCopyXYZ
        {
            public CopyByVector(Document doc) : base(doc, doc.Views[0].ActiveFoil, "copy", null, ExclusiveMode.Exclusive) { }

            public void Copy(BaseObject obj, Vector3 by, int count)
            {
                mObjects.Add(obj);
                destinationMatrix = Matrix34.Translation(by.x, by.y, by.z);
                CntToCopy = count;
                CopyAndInsertTheSelectedObjects();
            }
        }

        // Two copies of a bar from (0,0,0) to (2,0,0) by (0,3,0): the first lies 3 from the
        // original, the second 6; the original stays.
        [Fact]
        public void MoveAndCopyByAVectorPlacesEachCopyOneStepFurther()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            BarBaseProperties props = new BarBaseProperties(typeof(BarBaseElement), 0, false);
            props.Width = 0.1;
            props.Height = 0.2;
            BarBaseElement bar = new BarBaseElement(doc, new Line3(new Vector3(0, 0, 0), new Vector3(2, 0, 0)), 0.0, props);
            bar.ConstructSolidGeometry();

            new CopyByVector(doc).Copy(bar, new Vector3(0, 3, 0), 2);

            double[] ys = doc.DocumentGroup.BaseObjectList.Cast<BFoil>().SelectMany(f => f.BaseObjectList.Cast<object>())
                .OfType<BarBaseElement>().Select(b => b.Bough.ComputeGlobalMatrix().Origin.y).OrderBy(y => y).ToArray();
            Assert.Equal(new[] { 3.0, 6.0 }, ys.Select(y => Math.Round(y, 6)).ToArray());
            Assert.Equal(0.0, bar.Bough.ComputeGlobalMatrix().Origin.y, 6);
        }

        // Offsets typed into the move dialog stay through a later layout pass (as on a resize).
        [Fact]
        public void MoveDialogKeepsTypedOffsetsOnLayout()
        {
            using (DlgTranslations dlg = new DlgTranslations())
            {
                foreach (Brivelin.AECPlus.Tools.BatiNumericBox box in dlg.Controls.OfType<Brivelin.AECPlus.Tools.BatiNumericBox>())
                    box.Value = 2.0;

                dlg.PerformLayout();

                Assert.Equal(new[] { 2.0, 2.0, 2.0 }, new[] { dlg.RelMovements.x, dlg.RelMovements.y, dlg.RelMovements.z });
            }
        }
    }
}
