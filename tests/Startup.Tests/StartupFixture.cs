using System;
using System.IO;
using Brivelin.CyAEC;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;
using Xunit;

namespace Startup.Tests
{
    /// <summary>
    /// Runs the start steps of Launcher.Main in its order (the dialog itself is made by the tests),
    /// from the test's output folder as the run folder. The user database goes to the storage folder
    /// of the test's App.config below the temp folder, emptied before and after. The test host is not
    /// in the output folder, so the shipped database is not found beside it and the administrator tree
    /// starts empty; a save then writes it to the temp folder, which is removed again if it was not there.
    /// </summary>
    public class StartupFixture : IDisposable
    {
        public readonly string UserFolder;
        private readonly string[] tempBefore;

        public StartupFixture()
        {
            Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory;
            GlobalConfig.PreReadExeConfigFile();
            UserFolder = GlobalConfig.GetLocalStoragePath(CyConfigStorageType.TempPath, true);
            if (Directory.Exists(UserFolder))
                Directory.Delete(UserFolder, true);
            tempBefore = Directory.GetFiles(Path.GetTempPath());

            IOManager.Initialize();
            GlobalConfig.ReadExeConfigFile();
            Brivelin.CyCore.Application.Initialize();
            SceneManager.StartupInitialize();
            AECManager.Initialize();
            IOManager.UpdateSupportedFileTypes();
        }

        /// <summary>The user database file as written (empty while there is none).</summary>
        public string Snapshot()
        {
            string file = Path.Combine(UserFolder, Brivelin.CyAEC.ResourceHelper.GetString("UserMaterialDatabaseName") + CyConfig.DefaultConfigExtension);
            return File.Exists(file) ? File.ReadAllText(file) : string.Empty;
        }

        public void Dispose()
        {
            try
            {
                if (Directory.Exists(UserFolder))
                    Directory.Delete(UserFolder, true);
                string builtIn = Path.Combine(Path.GetTempPath(), Brivelin.CyAEC.ResourceHelper.GetString("BuiltInMaterialDatabaseName") + CyConfig.DefaultConfigExtension);
                if (Array.IndexOf(tempBefore, builtIn) < 0 && File.Exists(builtIn))
                    File.Delete(builtIn);
            }
            catch (IOException) { }
        }
    }

    [CollectionDefinition("startup")]
    public class StartupCollection : ICollectionFixture<StartupFixture>
    {
    }
}
