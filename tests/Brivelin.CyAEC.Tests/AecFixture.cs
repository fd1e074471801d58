using Brivelin.CyCore.Tests;
using Xunit;

namespace Brivelin.CyAEC.Tests
{
    /// <summary>
    /// Starts the core as CyCore's tests do, then the AEC library as the program does
    /// (the settings read and the scene started as the main window does, then AECManager.Initialize after the core's start).
    /// </summary>
    public class AecFixture : CoreFixture
    {
        public AecFixture()
        {
            // the program's settings on the catalog the 018 project ships into the output folder
            System.Environment.CurrentDirectory = System.AppDomain.CurrentDomain.BaseDirectory;
            Brivelin.PrilaZo.GlobalConfig.ReadExeConfigFile();
            Brivelin.MeltaBex.Public.SceneManager.StartupInitialize();
            AECManager.Initialize();
        }
    }

    [CollectionDefinition("aec")]
    public class AecCollection : ICollectionFixture<AecFixture>
    {
    }
}
