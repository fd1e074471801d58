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

        internal static Document NewDocument()
        {
            Application.DocManager.NewDocument(false, null);
            return (Document)Application.DocList[Application.DocList.Count - 1];
        }

        [Fact]
        public void NewDocumentHasEnvironmentBuildingAndFirstStorey()
        {
            Document doc = NewDocument();
            BEnvironment env = AECManager.GetEnvironment(doc);
            Assert.NotNull(env);
            Assert.NotNull(env.CurrentBuilding);
            Assert.NotNull(env.CurrentBuilding.CurrentStory);
            Assert.Equal(1, env.CurrentBuilding.Stories.Count);
        }
    }
}
