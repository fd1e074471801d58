using Brivelin.CyCore.Tests;
using Xunit;

namespace Brivelin.CyAEC.Tests
{
    /// <summary>
    /// Starts the core as CyCore's tests do, then the AEC library as the program does
    /// (AECManager.Initialize after the core's start).
    /// </summary>
    public class AecFixture : CoreFixture
    {
        public AecFixture()
        {
            AECManager.Initialize();
        }
    }

    [CollectionDefinition("aec")]
    public class AecCollection : ICollectionFixture<AecFixture>
    {
    }
}
