/*
 * Checks that a catalog whose root is a fresh temporary folder lists, in its objects category, the
 * Chairs sub-folder of Objects and neither the text file nor the image file placed beside it. The
 * test builds the folder tree and copies a shipped image into it. It then sets the root and reads
 * the item texts of the last ListView among the catalog's direct controls. The whole tree is
 * deleted afterwards.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Brivelin.CyCatalog;
using Brivelin.PrilaZo.IO;
using Xunit;

public class CatalogFolderTests
{
    [Fact]
    public void ObjectsFolderListsItsFoldersAndOnlyFilesOfTheObjectTypes()
    {
        IOManager.Initialize();
        // The Guid in "N" form (32 hex digits, no dashes) gives each run its own folder, so
        // nothing left by another run is listed.
        string root = Path.Combine(Path.GetTempPath(), "CyCatalogFolder" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(Path.Combine(root, "Objects", "Chairs"));
        File.WriteAllText(Path.Combine(root, "Objects", "note.txt"), "not an object");
        // The image comes from the Catalog folder beside the test assembly, so that folder must be
        // in the build output.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Catalog", "Image", "brick.png"), Path.Combine(root, "Objects", "brick.png"));
        try
        {
            using (Catalog catalog = new Catalog())
            {
                catalog.RootDirectory = root;
                ListView list = catalog.Controls.OfType<ListView>().Last();
                string[] shown = list.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
                // The objects category starts in Objects: the sub-folder is listed, the text and
                // image files are not object files.
                Assert.Equal(new[] { "Chairs" }, shown);
            }
        }
        finally
        {
            // The recursive delete removes Chairs and both files too, and runs even when the
            // assertion fails.
            Directory.Delete(root, true);
        }
    }
}
