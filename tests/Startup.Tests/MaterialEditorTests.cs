using System;
using System.Reflection;
using System.Windows.Forms;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Materials;
using Brivelin.CyCore.Tests;
using Infragistics.Win.UltraWinTree;
using Xunit;

namespace Startup.Tests
{
    /// <summary>
    /// The material database editor the launcher runs (EditMaterialDatabaseDialog), driven through its
    /// own handlers and buttons on the database AECManager loaded.
    /// </summary>
    [Collection("startup")]
    public class MaterialEditorTests
    {
        private readonly StartupFixture startup;

        public MaterialEditorTests(StartupFixture startup)
        {
            this.startup = startup;
            AECManager.MaterialDatabase.ReadDatabase();
        }

        static AECMaterialDataBaseControl Tab(EditMaterialDatabaseDialog dialog, string field)
        {
            return (AECMaterialDataBaseControl)typeof(EditMaterialDatabaseDialog)
                .GetField(field, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(dialog);
        }

        static void Handler(AECMaterialDataBaseControl tab, string name)
        {
            typeof(AECMaterialDataBaseControl).GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(tab, new object[] { tab, EventArgs.Empty });
        }

        static void Press(Form form, string button)
        {
            ((Button)form.Controls.Find(button, true)[0]).PerformClick();
        }

        static UltraTreeNode NodeOf(UltraTreeNode parent, object tag)
        {
            foreach (UltraTreeNode node in parent.Nodes)
            {
                if (node.Tag == tag)
                    return node;
                UltraTreeNode found = NodeOf(node, tag);
                if (found != null)
                    return found;
            }
            return null;
        }

        static AECMaterial Material(string name, double thermalConductivity)
        {
            AECMaterial material = new AECMaterial(name, false);
            AECMaterialData data = new AECMaterialData(name);
            data.ThermalConductivity = thermalConductivity;
            material.ApplyDataToObject(data, null);
            return material;
        }

        /// <summary>
        /// Types the text into the named box of the next modal dialog (the material's data page:
        /// "xi", its name) and presses the dialog's OK, as a user does.
        /// </summary>
        static Timer Fill(string box, string name)
        {
            Timer timer = new Timer();
            timer.Interval = 100;
            timer.Tick += delegate
            {
                foreach (Form form in System.Windows.Forms.Application.OpenForms)
                {
                    Control[] text = form.Controls.Find(box, true);
                    if (form.Modal && text.Length > 0)
                    {
                        timer.Stop();
                        text[0].Text = name;
                        Press(form, "btnOK");
                        return;
                    }
                }
            };
            timer.Start();
            return timer;
        }

        /// <summary>
        /// New material on the user tab's data page with a typed name, then the editor's OK: a
        /// fresh load of the database shows it in the user root.
        /// </summary>
        [Fact]
        public void SavedNewMaterialShowsInAFreshLoad()
        {
            EditMaterialDatabaseDialog dialog = new EditMaterialDatabaseDialog();
            dialog.Show();
            AECMaterialDataBaseControl user = Tab(dialog, "mFieldTrainMaterialControl");
            user.DatabaseTree.ActiveNode = user.DatabaseTree.Nodes[0];
            using (Fill("xi", "Kalksandstein"))
                Handler(user, "OnNewCategory_Click");
            Assert.Equal("Kalksandstein", user.DatabaseTree.Nodes[0].Nodes[user.DatabaseTree.Nodes[0].Nodes.Count - 1].Text);

            Press(dialog, "btnOK");
            Assert.True(dialog.IsDisposed);

            AECMaterialDatabase fresh = new AECMaterialDatabase();
            fresh.ReadDatabase();
            AECMaterial saved = fresh.FindMaterial("Kalksandstein");
            Assert.NotNull(saved);
            Assert.True(fresh.Root.Children[0].Materials.Contains(saved));
        }

        /// <summary>
        /// A backslash in a name, or a user and an administrator material of one name (the user
        /// prefix is not kept in a material's name): the validation fails, OK shows the code's
        /// message, keeps the dialog open and writes nothing.
        /// </summary>
        [Theory]
        [InlineData(@"Zie\gel", false)]
        [InlineData("Doppel", true)]
        public void InvalidNamesKeepTheDialogOpenAndWriteNothing(string name, bool alsoInAdministratorTree)
        {
            AECMaterialDatabase db = AECManager.MaterialDatabase;
            Assert.True(db.UserValidation(false));
            db.Root.Children[0].Materials.Add(new AECMaterial(name, false));
            if (alsoInAdministratorTree)
            {
                AECMaterialCategory category = new AECMaterialCategory("Masonry");
                category.Materials.Add(new AECMaterial(name, false));
                db.Root.Children.Add(category);
            }
            Assert.False(db.UserValidation(false));
            string before = startup.Snapshot();

            EditMaterialDatabaseDialog dialog = new EditMaterialDatabaseDialog();
            dialog.Show();
            using (BoxCloser boxes = new BoxCloser())
            {
                boxes.Answer = DialogResult.OK;
                Press(dialog, "btnOK");
                Assert.NotEmpty(boxes.Texts);
            }
            Assert.False(dialog.IsDisposed);
            Assert.Equal(before, startup.Snapshot());
            Press(dialog, "btnCancel");
        }

        /// <summary>Cancel closes the editor and writes nothing of what was changed.</summary>
        [Fact]
        public void CancelWritesNothing()
        {
            string before = startup.Snapshot();
            EditMaterialDatabaseDialog dialog = new EditMaterialDatabaseDialog();
            dialog.Show();
            AECMaterialDataBaseControl user = Tab(dialog, "mFieldTrainMaterialControl");
            user.DatabaseTree.ActiveNode = user.DatabaseTree.Nodes[0];
            using (Fill("xi", "Porenbeton"))
                Handler(user, "OnNewCategory_Click");
            Assert.NotNull(AECManager.MaterialDatabase.FindMaterial("Porenbeton"));

            Press(dialog, "btnCancel");
            Assert.True(dialog.IsDisposed);
            Assert.Equal(before, startup.Snapshot());
            AECMaterialDatabase fresh = new AECMaterialDatabase();
            fresh.ReadDatabase();
            Assert.Null(fresh.FindMaterial("Porenbeton"));
        }

        /// <summary>
        /// A copy on the administrator tab is handed to the user tab and pastes into a user
        /// category under the user prefix with the source's values; a copy on the user tab is not
        /// handed back.
        /// </summary>
        [Fact]
        public void AdministratorCopyPastesIntoAUserCategory()
        {
            AECMaterialDatabase db = AECManager.MaterialDatabase;
            AECMaterialCategory category = new AECMaterialCategory("Masonry");
            AECMaterial brick = Material("Vollziegel", 0.81);
            category.Materials.Add(brick);
            db.Root.Children.Add(category);
            AECMaterial userMaterial = new AECMaterial("Lehm", false);
            db.Root.Children[0].Materials.Add(userMaterial);

            EditMaterialDatabaseDialog dialog = new EditMaterialDatabaseDialog();
            dialog.Show();
            AECMaterialDataBaseControl user = Tab(dialog, "mFieldTrainMaterialControl");
            AECMaterialDataBaseControl admin = Tab(dialog, "mMachineTrainMaterialControl");

            admin.DatabaseTree.ActiveNode = NodeOf(admin.DatabaseTree.Nodes[0], brick);
            Handler(admin, "OnCopyMaterial");
            Assert.NotNull(user.CopyMaterial);

            UltraTreeNode userRoot = user.DatabaseTree.Nodes[0];
            int count = userRoot.Nodes.Count;
            user.DatabaseTree.ActiveNode = userRoot;
            Handler(user, "OnPasteMaterial");
            Assert.Equal(count + 1, userRoot.Nodes.Count);
            UltraTreeNode pasted = userRoot.Nodes[count];
            Assert.StartsWith(AECMaterialDatabase.USER_PREFIX, pasted.Key);
            Assert.Equal(AECMaterialDatabase.StripPrefix(pasted.Key), pasted.Text);
            AECMaterial copy = (AECMaterial)pasted.Tag;
            Assert.True(db.Root.Children[0].Materials.Contains(copy));
            Assert.Equal(0.81, copy.ThermalConductivity);

            AECMaterial adminClipboard = admin.CopyMaterial;
            user.DatabaseTree.ActiveNode = NodeOf(userRoot, userMaterial);
            Handler(user, "OnCopyMaterial");
            Assert.Same(adminClipboard, admin.CopyMaterial);
            Press(dialog, "btnCancel");
        }

        /// <summary>
        /// A visualisation file chosen in the file dialog is kept relative to the material paths,
        /// by which the material and the material check find it again; removing it empties it.
        /// </summary>
        [Fact]
        public void VisualisationFileIsSetRelativeToTheMaterialPathsAndRemoved()
        {
            AECMaterial material = new AECMaterial("Beton", false);
            AECManager.MaterialDatabase.Root.Children[0].Materials.Add(material);
            EditMaterialDatabaseDialog dialog = new EditMaterialDatabaseDialog();
            dialog.Show();
            AECMaterialDataBaseControl user = Tab(dialog, "mFieldTrainMaterialControl");
            user.DatabaseTree.ActiveNode = NodeOf(user.DatabaseTree.Nodes[0], material);

            string file = System.IO.Path.Combine(Brivelin.PrilaZo.GlobalConfig.CatalogPath, "Materials", "Texture", "concrete.png");
            using (Fill("fileNameCombo", file))
                Handler(user, "OnVisuFile_Click");
            Assert.False(System.IO.Path.IsPathRooted(material.VisuMaterialFile));
            Assert.Equal(System.IO.Path.GetFullPath(file), System.IO.Path.GetFullPath(
                Brivelin.PrilaZo.IO.IOManager.IORegistry[Brivelin.PrilaZo.IO.CyFileType.Material].DefaultPaths.GetAbsolutePath(material.VisuMaterialFile)));

            using (BoxCloser boxes = new BoxCloser())
            {
                boxes.Answer = DialogResult.Yes;
                Handler(user, "OnRemoveVisuFile_Click");
            }
            Assert.Equal(string.Empty, material.VisuMaterialFile);
            Press(dialog, "btnCancel");
        }

        /// <summary>
        /// A visual material chosen by its absolute path under the catalog (as the file dialog gives
        /// it after its up entry) is kept relative to the material paths; OK writes it, and a fresh
        /// load of the database loads it.
        /// </summary>
        [Fact]
        public void VisualMaterialChosenByItsAbsolutePathIsKeptRelativeAndLoadsAgain()
        {
            AECMaterial material = new AECMaterial("Daemmung", false);
            AECManager.MaterialDatabase.Root.Children[0].Materials.Add(material);
            EditMaterialDatabaseDialog dialog = new EditMaterialDatabaseDialog();
            dialog.Show();
            AECMaterialDataBaseControl user = Tab(dialog, "mFieldTrainMaterialControl");
            user.DatabaseTree.ActiveNode = NodeOf(user.DatabaseTree.Nodes[0], material);

            string file = System.IO.Path.GetFullPath(System.IO.Path.Combine(Brivelin.PrilaZo.GlobalConfig.CatalogPath, "Materials", "Insulation.cym"));
            using (Fill("fileNameCombo", file))
                Handler(user, "OnVisuFile_Click");
            Assert.Equal(System.IO.Path.Combine("*", "Insulation.cym"), material.VisuMaterialFile);
            Press(dialog, "btnOK");

            AECMaterialDatabase fresh = new AECMaterialDatabase();
            fresh.ReadDatabase();
            Assert.Equal("Insulation", fresh.FindMaterial("Daemmung").VisuMaterial.Name);
        }
    }
}
