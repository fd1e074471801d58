/*
 * Drives the catalog and its dialogs against the catalog shipped beside the test assembly, after
 * starting the parts of the program they need in the main program's order. Most tests first set
 * the current directory to the assembly folder, because shipped paths such as
 * Catalog\Objects\Box.c1obj are relative. The editing tests work on a temporary copy of the
 * shipped Box made by ShippedBoxCopy and delete it in finally. Dialogs are shown, driven by
 * setting controls found by name and calling PerformClick, and judged by reading the written file
 * back or by comparing state before and after.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Brivelin.CyCatalog;
using Brivelin.CyCatalog.ChunkData;
using Brivelin.MeltaBex.Files;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Xunit;

public class ShippedCatalogTests
{
    [Fact]
    public void CatalogMadeAsTheMainProgramListsTheObjectsOfTheShippedRoot()
    {
        // Relative paths from the configuration and the shipped catalog resolve against this
        // directory.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory;
        IOManager.Initialize();
        GlobalConfig.ReadExeConfigFile();
        SceneManager.StartupInitialize();
        // The file types are updated last, after the scene manager is started; the registry lookup
        // below needs an entry for CyFileType.Object.
        IOManager.UpdateSupportedFileTypes();
        using (Catalog catalog = new Catalog())
        {
            // As MDIParent's InitializeComponent, then InitializeCatalogDirectories once the file types are known.
            ((ISupportInitialize)catalog).BeginInit();
            ((ISupportInitialize)catalog).EndInit();
            catalog.RootDirectory = GlobalConfig.CatalogPath;
            // The objects folder is taken from the object type's first default path, resolved
            // under the catalog root, rather than written out.
            catalog.ObjectsDirectory = IOManager.IORegistry[CyFileType.Object].DefaultPaths.GetDefaultPathListItem().GetSubPath(GlobalConfig.CatalogPath);

            // Single with Visible requires exactly one shown ListView; none, or a second visible
            // one, throws.
            ListView list = catalog.Controls.OfType<ListView>().Single(l => l.Visible);
            Assert.Equal(new[] { "Box" }, list.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray());
        }
    }

    [Fact]
    public void ItemInfoTypedInChunkEditDialogIsInTheObjectFileAfterOk()
    {
        // The dialog writes to a temporary copy, so the shipped file stays as it is.
        string file = ShippedBoxCopy();
        try
        {
            // As the catalog's Edit Info: the info page, Add, a company typed, OK.
            using (ChunkEditDialog dialog = new ChunkEditDialog(file))
            {
                // Show makes the controls visible; Button.PerformClick does nothing on a button
                // that cannot be selected, which includes one that is not visible.
                dialog.Show();
                ((ComboBox)dialog.Controls.Find("mDataComboBox", true)[0]).SelectedIndex = 1;
                ((ComboBox)dialog.Controls.Find("mOperationComboBox", true)[0]).SelectedIndex = (int)ChunkDataOperationType.Add;
                dialog.Controls.Find("_txtbCompany", true)[0].Text = "Acme";
                ((Button)dialog.Controls.Find("btnOK", true)[0]).PerformClick();
            }

            // The copy is loaded again from disk, so the check sees what OK wrote and not the
            // dialog's memory.
            ISceneNode node = SceneManager.LoadSceneNode(file);
            FileChunk[] chunks = new FileChunk[node.NonVisualChunks.Count];
            node.NonVisualChunks.CopyTo(chunks, 0);
            // Single throws if the file has no info chunk or more than one.
            FileChunk info = chunks.Single(c => c.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_INFO);
            // The decoded chunk's Product member must hold the text typed into the company box.
            Assert.Equal("Acme", CygFile.DecodeInfoChunk(info).Product);
        }
        finally
        {
            File.Delete(file);
        }
    }

    [Fact]
    public void CenterViewInChunkEditDialogLeavesTheObjectUnturned()
    {
        string file = ShippedBoxCopy();
        try
        {
            // As the catalog's Edit Info: the center view button only shows the whole object.
            using (ChunkEditDialog dialog = new ChunkEditDialog(file))
            {
                dialog.Show();
                // The node is taken before the click, so the same instance is compared before and
                // after.
                ISceneNode node = ((Brivelin.Preview.BrivelinPreview)dialog.Controls.Find("mPreview", true)[0]).CurrentObject;
                // The matrix is compared through its text form, so any change that shows in
                // ToString fails the test.
                string before = node.TransformControl.GetTransform().Matrix.ToString();
                ((Button)dialog.Controls.Find("mCenterViewButton", true)[0]).PerformClick();
                Assert.Equal(before, node.TransformControl.GetTransform().Matrix.ToString());
            }
        }
        finally
        {
            File.Delete(file);
        }
    }

    [Fact]
    public void SnapPointsOfAnObjectWrittenAndReadAgainTwiceAreTheSaved()
    {
        string file = ShippedBoxCopy();
        try
        {
            // As the catalog's Edit Info (Snaps): the dialog's point list, then OK, which writes the object.
            Func<bool, string[]> snaps = ok =>
            {
                // Each call opens a new dialog on the file, reads the point list texts and, when
                // asked, clicks OK to write. The points returned are the ones read before OK.
                using (SnapEditDialog dialog = new SnapEditDialog(file))
                {
                    dialog.Show();
                    string[] points = ((ListBox)dialog.Controls.Find("pointList", true)[0]).Items.Cast<string>().ToArray();
                    if (ok) ((Button)dialog.Controls.Find("btnOK", true)[0]).PerformClick();
                    return points;
                }
            };
            // The first two calls each read and then write. The third reads only, and must match
            // what the first read.
            string[] saved = snaps(true);
            snaps(true);
            Assert.Equal(saved, snaps(false));
        }
        finally
        {
            File.Delete(file);
        }
    }

    /// <summary>
    /// Dialog data whose copies always report Validated as false, and whose CopyValuesTo does
    /// nothing; it makes the texture dialog refuse OK.
    /// </summary>
    private class DataNotValidated : Brivelin.CyGUI.Base.CyDialogData
    {
        public override void CopyValuesTo(Brivelin.CyGUI.Base.CyDialogData destination) { }
        public override object Clone() { return new DataNotValidated { Validated = false }; }
    }

    [Fact]
    public void TextureInfoWhoseOkIsRefusedAndThenCancelledReportsNoChange()
    {
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory;
        IOManager.Initialize();
        bool changed = false;
        using (InfoTexture dialog = new InfoTexture(Path.Combine("Catalog", "Image", "brick.png"), "brick", null))
        using (Timer user = new Timer { Interval = 50 })
        {
            dialog.ImageDataChanged += delegate { changed = true; };
            int clicks = 0;
            user.Tick += delegate
            {
                // Ticks before the dialog is shown, or after it closes, are ignored and do not
                // count.
                if (!dialog.Visible) return;
                // OK, which the unvalidated data refuses, then Cancel.
                dialog.DialogResult = clicks++ == 0 ? DialogResult.OK : DialogResult.Cancel;
            };
            user.Start();
            // Cancel comes back only if the first result, OK, was refused and the dialog stayed
            // open for the second tick.
            Assert.Equal(DialogResult.Cancel, dialog.ShowDialog(new DataNotValidated()));
            // Exactly two ticks acted: the dialog stayed open after OK and closed on Cancel.
            Assert.Equal(2, clicks);
        }
        // The refused OK and the Cancel together must not raise ImageDataChanged.
        Assert.False(changed);
    }

    [Fact]
    public void ProducerDialogShowsEachControlWithinItsGroupAndTheGroupsWithinTheDialog()
    {
        var producer = new Brivelin.CyGUI.Controls.CatalogTreeView.CatalogTreeNodeProducer { Country = "Germany" };
        using (var dialog = new Brivelin.CyCatalog.ProducerCatalog.ProducerDataDlg(producer))
        {
            // With false, Find searches only the dialog's direct children; the logo group is
            // checked before the general group.
            foreach (Control group in dialog.Controls.Find("m_ctlLogoGroupBox", false).Concat(dialog.Controls.Find("m_ctlGeneralGroupBox", false)))
            {
                // A group's Bounds are in the dialog's client coordinates, and a child's Bounds in
                // its group's client coordinates, so each Contains compares like with like. The
                // name serves as the failure message.
                Assert.True(dialog.ClientRectangle.Contains(group.Bounds), group.Name);
                foreach (Control control in group.Controls)
                    Assert.True(group.ClientRectangle.Contains(control.Bounds), control.Name);
            }
        }
    }

    // As the main program's start, then a copy of the shipped Box to edit.
    private static string ShippedBoxCopy()
    {
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory;
        IOManager.Initialize();
        GlobalConfig.ReadExeConfigFile();
        SceneManager.StartupInitialize();
        // The unique name keeps parallel tests apart and keeps the .c1obj ending of the shipped
        // object file.
        string file = Path.Combine(Path.GetTempPath(), "Box" + Guid.NewGuid().ToString("N") + ".c1obj");
        File.Copy(Path.Combine("Catalog", "Objects", "Box.c1obj"), file);
        return file;
    }

    /// <summary>
    /// Walks the tree depth first: each child comes before its own descendants, recursively.
    /// </summary>
    private static IEnumerable<Control> Descendants(Control c) { return c.Controls.Cast<Control>().SelectMany(d => new[] { d }.Concat(Descendants(d))); }

    [Fact]
    public void DatabaseTypeListPickRunsTheBranchOfThePickedItem()
    {
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory;
        IOManager.Initialize();
        GlobalConfig.ReadExeConfigFile();
        using (Form form = new Form())
        using (Catalog catalog = new Catalog())
        {
            // The catalog is put in a shown form so its controls get handles and handle events
            // such as the pick below.
            form.Controls.Add(catalog);
            form.Show();
            catalog.ActiveCategory = ActiveCategory.DataBase;
            Application.DoEvents();	// the toolbar's rebuild
            // Single requires exactly one combo box across every tool strip inside the catalog.
            ToolStripComboBox types = Descendants(catalog).OfType<ToolStrip>().SelectMany(s => s.Items.OfType<ToolStripComboBox>()).Single();
            TreeView tree = Descendants(catalog).OfType<TreeView>().Single();	// the database tree, empty until a type is picked

            // Setting SelectedIndex raises the change event at once, which runs the branch for
            // that item and fills the tree.
            types.SelectedIndex = 1;	// Categories: the architects of the shipped database
            Assert.NotEmpty(tree.Nodes);
        }
    }
}
