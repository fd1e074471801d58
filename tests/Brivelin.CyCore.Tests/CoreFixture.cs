using System;
using System.IO;
using Brivelin.CyCore.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    /// <summary>
    /// Starts the core as the program does: Initialize, CollectPlugIns, the core's base object
    /// types and properties, the main window (a TestHost) with the CYP loader and writer, the core
    /// tools and the plug-ins. The core keeps its state in statics, so all tests share one start.
    /// </summary>
    public class CoreFixture : IDisposable
    {
        public static readonly object Gate = new object();
        public TestHost Host = new TestHost();
        public string Folder = Path.Combine(Path.GetTempPath(), "cycore-tests-" + Guid.NewGuid().ToString("N"));

        public BoxCloser Boxes;
        private string madeFolder, madeList;

        public CoreFixture()
        {
            Directory.CreateDirectory(Folder);
            Boxes = new BoxCloser();
            // the plug-in list the program ships in its plug-in folder (here with no entry; the
            // folder is beside the test host, and what is made here goes again at the end)
            if (!Directory.Exists(GlobalConfig.AppPlugInPath))
                madeFolder = Directory.CreateDirectory(GlobalConfig.AppPlugInPath).FullName;
            string list = Path.Combine(GlobalConfig.AppPlugInPath, ResourceHelper.GetString("PlugInLoadList"));
            if (!File.Exists(list))
            {
                File.WriteAllText(list, "<plugins/>");
                madeList = list;
            }
            IOManager.Initialize();
            Application.Initialize();
            Application.CollectPlugIns();
            Application.RegisterCoreBaseObjectTypes();
            Application.RegisterCoreBaseProperties();
            Application.MDIParent = Host;
            IORegister documentRegister = IOManager.IORegistry[CyFileType.Document];
            documentRegister.Loaders.Add(new DocumentLoader());
            documentRegister.Writers.Add(new DocumentWriter());
            Application.InitializeCoreTools();
            Application.InitializePlugIns();
        }

        public void Dispose()
        {
            Application.FinalizePlugIns();
            try
            {
                Directory.Delete(Folder, true);
                if (madeList != null)
                    File.Delete(madeList);
                if (madeFolder != null)
                    Directory.Delete(madeFolder, true);
            }
            catch (IOException) { }
        }
    }

    [CollectionDefinition("core")]
    public class CoreCollection : ICollectionFixture<CoreFixture>
    {
    }
}
