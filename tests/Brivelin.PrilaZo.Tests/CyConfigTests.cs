using System;
using System.IO;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Xunit;

public class CyConfigTests
{
    [Fact]
    public void CategoriesAndOptionsAreWrittenAndReadBack()
    {
        string name = "PrilaZoConfig" + Guid.NewGuid().ToString("N");
        CyConfig config = new CyConfig(name, false, CyConfigStorageType.TempPath);
        try
        {
            Assert.Empty(config.Categories);
            config[@"Display\Colors", "Grid"] = 42;
            config[@"Display\Colors", "Name"] = "blue";
            config["Paths", "Snap"] = true;
            config.Categories["Paths", false].WriteEntry("Scale", 1.5);
            Assert.True(config.PersistChanges());
            Assert.False(config.HasUnpersistedChanges);

            CyConfig read = new CyConfig(config.Path);
            Assert.StartsWith(name, read.ItemName);
            Assert.Equal(42, read[@"Display\Colors", "Grid", 0]);
            Assert.Equal("blue", read[@"Display\Colors", "Name", ""]);
            Assert.Equal(true, read["Paths", "Snap", false]);
            Assert.NotNull(read.FindCategory(read.ItemName + @"\Display\Colors"));
            Assert.Equal(1.5, read["Paths", "Scale", 0.0]);
        }
        finally
        {
            File.Delete(config.Path);
        }
    }

    [Fact]
    public void MissingFileIsRejectedByPathButEmptyByName()
    {
        string missing = Path.Combine(Path.GetTempPath(), "PrilaZoNoSuchConfig.xml");
        Assert.Throws<BaseArgumentException>(() => new CyConfig(missing));

        CyConfig empty = new CyConfig("PrilaZoNoSuchConfig", false, CyConfigStorageType.TempPath);
        Assert.Empty(empty.Categories);
        Assert.True(empty.HasUnpersistedChanges);
        Assert.Null(empty.FindCategory("Display"));
    }
}
