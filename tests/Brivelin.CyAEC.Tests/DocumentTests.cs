using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Xunit;

namespace Brivelin.CyAEC.Tests
{
    [Collection("aec")]
    public class DocumentTests
    {
        private readonly AecFixture aec;

        public DocumentTests(AecFixture aec)
        {
            this.aec = aec;
        }

        [Fact]
        public void NewDocumentHasEnvironmentBuildingFirstStoreyAndTerrain()
        {
            Document doc = Aec.NewDocument();
            BEnvironment env = AECManager.GetEnvironment(doc);
            Assert.NotNull(env);
            Assert.NotNull(env.CurrentBuilding);
            Assert.Single(env.Buildings);
            Assert.NotNull(env.CurrentBuilding.CurrentStory);
            Assert.Equal(1, env.CurrentBuilding.Stories.Count);
            Assert.Equal(env.CurrentBuilding.Props.BaseLevel, env.CurrentBuilding.CurrentStory.Level);
            // the terrain and its object are in the document
            Assert.NotNull(env.Terrain);
            Assert.Same(env.Terrain.TerrainObject, doc.FindBaseObjectByGuid(env.Terrain.TerrainObject.ObjectGuid));
        }
    }
}
