/*
 * Checks how file names are matched to loaders by extension through the static I/O registry.
 * Initialize builds a register per file type. A loader added to a register is picked up once
 * UpdateSupportedFileTypes has run. Unmatched names give null or CyFileType.Unknown.
 */
using System;
using Brivelin.PrilaZo.IO;
using Xunit;

public class IOManagerTests
{
    /// <summary>
    /// A minimal loader that announces one file type, "*.pat", so the pattern register has an
    /// extension to match.
    /// </summary>
    class PatternLoader : ILoader
    {
        readonly FileTypeDescriptionList types = new FileTypeDescriptionList();
        public PatternLoader() { types.Add(new FileTypeDescription("Patterns", "*.pat")); }
        public string Name { get { return "Pattern"; } }
        public FileTypeDescriptionList SupportedFileTypes { get { return types; } }
    }

    [Fact]
    public void RegisteredLoadersAreFoundByExtension()
    {
        IOManager.Initialize();
        Assert.True(IOManager.IsInitialized);
        Assert.NotNull(IOManager.IORegistry[CyFileType.Material]);
        // Unknown has no register, so the indexer gives null for it.
        Assert.Null(IOManager.IORegistry[CyFileType.Unknown]);

        // The lookup ignores the folder part and spaces in the name, and it ignores the case of
        // the extension.
        Assert.IsType<TextLoader>(IOManager.FindLoaderByExtension(@"notes\read me.TXT"));

        IORegister patterns = IOManager.IORegistry[CyFileType.Pattern];
        PatternLoader loader = new PatternLoader();
        // The registry is static and shared between tests, so the loader is added only while the
        // register is empty. The asserts then use Loaders[0], which is whichever loader got there
        // first.
        if (patterns.Loaders.Count == 0) patterns.Loaders.Add(loader);
        IOManager.UpdateSupportedFileTypes();
        Assert.Same(patterns.Loaders[0], IOManager.FindLoaderByExtension("hatch.pat"));
        Assert.Same(patterns, IOManager.FindRegisterByExtension("hatch.pat"));
        Assert.Equal(CyFileType.Pattern, IOManager.GetTypeOfFile("hatch.pat"));
        Assert.Equal(CyFileType.Text, IOManager.GetTypeOfFile("a.txt"));
    }

    [Fact]
    public void UnknownExtensionsFindNothing()
    {
        IOManager.Initialize();
        IOManager.UpdateSupportedFileTypes();
        Assert.Null(IOManager.FindLoaderByExtension("model.xyz"));
        // A name without a dot has no extension and matches nothing; an empty name also gives
        // Unknown.
        Assert.Null(IOManager.FindLoaderByExtension("noextension"));
        Assert.Null(IOManager.FindRegisterByExtension("model.xyz"));
        Assert.Equal(CyFileType.Unknown, IOManager.GetTypeOfFile("model.xyz"));
        Assert.Equal(CyFileType.Unknown, IOManager.GetTypeOfFile(""));
    }
}
