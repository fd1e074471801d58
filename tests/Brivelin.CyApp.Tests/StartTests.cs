/*
 * Covers branches of the program's start: the shipped plug-in list, a missing list file and a
 * working folder without catalog. Tests that move a file or change the working folder put it back
 * in finally and run the start step again, so the shared state is whole for later tests.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Brivelin.CyCore.PlugIn;
using Brivelin.PrilaZo;
using Xunit;
using Core = Brivelin.CyCore;

namespace Brivelin.CyApp.Tests
{
    /// <summary>The start path's branches: the plug-in list, the catalog folder.</summary>
    [Collection("app")]
    public class StartTests
    {
        private readonly AppFixture app;

        public StartTests(AppFixture app)
        {
            this.app = app;
        }

        [Fact]
        public void ThePlugInListLoadsEachPlugInThatIsBuilt()
        {
            // The load error count is taken first, so the check at the end shows that loading the
            // list added no errors.
            int errors = DalraVelHost.LoadExceptionStack.Exceptions.Count;
            var provider = new XmlFilePlugInProvider(app.ShippedList);
            provider.LoadPlugIns();
            var loaded = provider.LoadedPlugIns.Cast<PlugInData>().Select(d => d.PlugIn.GetType()).ToList();
            var named = XDocument.Load(app.ShippedList).Descendants("plugin").Select(p => (string)p.Attribute("type")).ToList();
            Assert.Equal(5, named.Count);
            // the diagnostics plug-in (003) is built; the list's others load once their types are built
            Assert.Contains(typeof(Brivelin.PlugIns.Diagnostics.Diagnostics), loaded);
            // Only list entries whose type resolves by name are expected, in list order. Entries
            // whose type is not built drop out of both sides, and the next assert shows they add
            // no load error either.
            Assert.Equal(named.Select(Type.GetType).Where(t => t != null), loaded);
            Assert.Equal(errors, DalraVelHost.LoadExceptionStack.Exceptions.Count);
        }

        [Fact]
        public void AMissingPlugInListStopsTheStartWithItsFileName()
        {
            string list = Path.Combine(GlobalConfig.AppPlugInPath, "PlugInLoadList");
            string aside = list + ".aside";
            // The file is moved aside rather than deleted, so finally can move it back.
            File.Move(list, aside);
            try
            {
                var missing = Assert.Throws<FileNotFoundException>(() => Core.Application.CollectPlugIns());
                Assert.Equal(list, missing.FileName);
            }
            finally
            {
                File.Move(aside, list);
                // The plug-ins are collected again once the list is back in place.
                Core.Application.CollectPlugIns();
            }
        }

        [Fact]
        public void NoCatalogFolderStopsTheStartWithTheProgramsOwnError()
        {
            string empty = Path.Combine(app.Folder, "no-catalog");
            Directory.CreateDirectory(empty);
            // With an empty folder as the working folder, reading the config must throw the
            // program's own exception, naming UserStartupPath and carrying a user message.
            Environment.CurrentDirectory = empty;
            try
            {
                var error = Assert.Throws<BaseUserException>(() => GlobalConfig.ReadExeConfigFile());
                Assert.Contains("UserStartupPath", error.Message);
                Assert.False(string.IsNullOrEmpty(error.LocalizedUserMessage));
            }
            finally
            {
                Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory;
                // Reading the config again from the base folder restores the global configuration
                // for the other tests.
                GlobalConfig.ReadExeConfigFile();
            }
        }
    }
}
