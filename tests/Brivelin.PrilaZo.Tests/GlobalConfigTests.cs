/*
 * Checks how the executable's configuration is read. Single values fall back to a passed default,
 * and a pre-read picks a temporary storage folder. The full read resolves a catalog folder against
 * the current directory and fills the material register's default paths from it. The second test
 * points the process-wide current directory at an empty unique folder and restores it afterward.
 */
using System;
using System.IO;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;
using Xunit;

public class GlobalConfigTests
{
    [Fact]
    public void ExeConfigValuesFallBackToDefaultsAndSetTheStorageFolder()
    {
        // The expected name differs from the default passed in, so it has to come from the
        // configuration; the second key expects its default back.
        Assert.Equal("Materials.sqlite", GlobalConfig.GetExeConfigValue("DefaultDatabaseFilename", "Datastore.sqlite"));
        Assert.Equal("Objects", GlobalConfig.GetExeConfigValue("DefaultCatObjectPathList", "Objects"));

        GlobalConfig.PreReadExeConfigFile();
        Assert.Equal(CyConfigStorageType.TempPath, GlobalConfig.StorageType);
        Assert.Equal(Path.Combine(Path.GetTempPath(), "PrilaZoTests"), GlobalConfig.GetLocalStoragePath(true));
    }

    [Fact]
    public void ReadExeConfigFileSetsCatalogPathsOrStopsWithoutCatalog()
    {
        // The full read fills the default paths of the registers, so the registry has to exist
        // before it.
        IOManager.Initialize();
        string oldDir = Environment.CurrentDirectory;
        // A new GUID-named folder gives a current directory with no catalog in it.
        string work = Path.Combine(Path.GetTempPath(), "PrilaZoCwd" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(work);
        try
        {
            Environment.CurrentDirectory = work;
            // No catalog folder: the start stops.
            Assert.Throws<BaseUserException>(() => GlobalConfig.ReadExeConfigFile());

            Directory.CreateDirectory("PrilaZoTestCatalog");
            GlobalConfig.ReadExeConfigFile();
            // The relative root is made absolute against the current folder.
            string catalog = Path.Combine(Environment.CurrentDirectory, "PrilaZoTestCatalog");
            Assert.Equal(Path.Combine(catalog, "Materials.sqlite"), GlobalConfig.DatabasePath);
            PathList materials = IOManager.IORegistry[CyFileType.Material].DefaultPaths;
            // The material list starts with the catalog's Materials subfolder and ends with the
            // database file itself.
            Assert.Equal(Path.Combine(catalog, "Materials"), materials[0].Path);
            Assert.Equal(GlobalConfig.DatabasePath, materials[materials.Count - 1].Path);
            Assert.StartsWith(Path.Combine(Path.GetTempPath(), "PrilaZoTests"), materials.UserPath);
            // The read creates the user folder as well as naming it.
            Assert.True(Directory.Exists(materials.UserPath));
        }
        finally
        {
            // The current directory is restored before the work folder is deleted, since Windows
            // cannot delete a folder that is still a process's current directory.
            Environment.CurrentDirectory = oldDir;
            Directory.Delete(work, true);
            Directory.Delete(Path.Combine(Path.GetTempPath(), "PrilaZoTests"), true);
        }
    }
}
