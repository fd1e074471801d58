/*
 * Writes options into a CyConfig kept under the temporary path, persists it and reads it back by
 * path, checking categories, nested category paths, numbers, text, booleans, rectangles and empty
 * arrays. A missing file throws when given by path but yields an empty, unsaved configuration when
 * given by name, and ToXml is checked for non-ASCII text.
 */
using System;
using System.Drawing;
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
            // A backslash in the category name makes a nested category, which FindCategory later
            // finds under the item name as ItemName\Display\Colors.
            config[@"Display\Colors", "Grid"] = 42;
            config[@"Display\Colors", "Name"] = "blue";
            config["Paths", "Snap"] = true;
            config.Categories["Paths", false].WriteEntry("Scale", 1.5);
            Assert.True(config.PersistChanges());
            Assert.False(config.HasUnpersistedChanges);

            CyConfig read = new CyConfig(config.Path);
            Assert.StartsWith(name, read.ItemName);
            // The third index argument serves as the fallback value for the read.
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
        // A configuration created by name with no file behind it counts as having changes not yet
        // persisted.
        Assert.True(empty.HasUnpersistedChanges);
        Assert.Null(empty.FindCategory("Display"));
    }

    [Fact]
    public void RectangleFAndEmptyArrayOptionsAreReadBack()
    {
        string name = "PrilaZoConfig" + Guid.NewGuid().ToString("N");
        CyConfig config = new CyConfig(name, false, CyConfigStorageType.TempPath);
        try
        {
            config["Shapes", "Frame"] = new RectangleF(1.5f, 20, 300, 40.25f);
            config["Shapes", "Marks"] = new int[0];
            config["Shapes", "Widths"] = new double[0];
            Assert.True(config.PersistChanges());

            CyConfig read = new CyConfig(config.Path);
            Assert.Equal(new RectangleF(1.5f, 20, 300, 40.25f), read["Shapes", "Frame", RectangleF.Empty]);
            // Empty arrays come back as empty arrays of their element type, not as the null
            // default.
            Assert.Equal(new int[0], read["Shapes", "Marks", null]);
            Assert.Equal(new double[0], read["Shapes", "Widths", null]);
        }
        finally
        {
            File.Delete(config.Path);
        }
    }

    [Fact]
    public void ToXmlKeepsNonAsciiText()
    {
        CyConfig config = new CyConfig("PrilaZoNoSuchConfig", false, CyConfigStorageType.TempPath);
        config["Display", "Name"] = "Grün";
        string xml = config.ToXml();
        Assert.StartsWith("<?xml", xml);
        // The umlaut must appear as the literal character, not as an escaped reference.
        Assert.Contains(">Grün<", xml);
    }
}
