using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Brivelin.CyCatalog;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Xunit;

public class ShippedCatalogTests
{
    [Fact]
    public void CatalogMadeAsTheMainProgramListsTheObjectsOfTheShippedRoot()
    {
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory;
        IOManager.Initialize();
        GlobalConfig.ReadExeConfigFile();
        SceneManager.StartupInitialize();
        IOManager.UpdateSupportedFileTypes();
        using (Catalog catalog = new Catalog())
        {
            // As MDIParent's InitializeComponent, then InitializeCatalogDirectories once the file types are known.
            ((ISupportInitialize)catalog).BeginInit();
            ((ISupportInitialize)catalog).EndInit();
            catalog.RootDirectory = GlobalConfig.CatalogPath;
            catalog.ObjectsDirectory = IOManager.IORegistry[CyFileType.Object].DefaultPaths.GetDefaultPathListItem().GetSubPath(GlobalConfig.CatalogPath);

            ListView list = catalog.Controls.OfType<ListView>().Single(l => l.Visible);
            Assert.Equal(new[] { "Box" }, list.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray());
        }
    }
}
