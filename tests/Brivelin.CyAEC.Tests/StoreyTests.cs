using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Xunit;

namespace Brivelin.CyAEC.Tests
{
    [Collection("aec")]
    public class StoreyTests
    {
        private readonly AecFixture aec;

        public StoreyTests(AecFixture aec)
        {
            this.aec = aec;
        }

        /// <summary>Adds a storey beside the given one as the document tree's "add storey" does (defaults of the dialog).</summary>
        private static BStory AddStorey(BBuilding building, BStory source, bool above, StoryTransferProperties.ObjectTransferType transfer)
        {
            StoryTransferProperties props = new StoryTransferProperties(source);
            props.Above = above;
            props.ObjectTransfer = transfer;
            Assert.True(building.AddStory(props));
            return building.CurrentStory;
        }

        [Fact]
        public void AStoreyAddedAboveStandsOnTheOneBelow()
        {
            Document doc = Aec.NewDocument();
            BBuilding building = AECManager.GetEnvironment(doc).CurrentBuilding;
            BStory first = building.CurrentStory;

            BStory second = AddStorey(building, first, true, StoryTransferProperties.ObjectTransferType.None);

            Assert.Equal(2, building.Stories.Count);
            Assert.Same(second, building.Stories[1]);
            Assert.Equal(first.Level + first.Height, second.Level, 9);
        }

        [Fact]
        public void AStoreyAddedBetweenTwoMovesTheUpperOneUp()
        {
            Document doc = Aec.NewDocument();
            BBuilding building = AECManager.GetEnvironment(doc).CurrentBuilding;
            BStory first = building.CurrentStory;
            BStory top = AddStorey(building, first, true, StoryTransferProperties.ObjectTransferType.None);
            double topLevel = top.Level;

            BStory middle = AddStorey(building, first, true, StoryTransferProperties.ObjectTransferType.None);

            Assert.Equal(new[] { first, middle, top }, new[] { building.Stories[0], building.Stories[1], building.Stories[2] });
            Assert.Equal(first.Level + first.Height, middle.Level, 9);
            Assert.Equal(topLevel + middle.Height, top.Level, 9);
        }

        [Fact]
        public void AStoreyAddedAboveTakesCopiesOfTheWallsAtItsLevel()
        {
            Document doc = Aec.NewDocument();
            BBuilding building = AECManager.GetEnvironment(doc).CurrentBuilding;
            BStory first = building.CurrentStory;
            Aec.InsertRectangle(doc, first, 4, 3);

            BStory second = AddStorey(building, first, true, StoryTransferProperties.ObjectTransferType.All);

            BaseObjectCollList walls = AECManager.GetEnvironment(doc).GetObjects(ObjectSearchScope.GivenObject, second, typeof(BaseWall));
            Assert.Equal(4, walls.Count);
            foreach (BaseWall wall in walls)
                Assert.Equal(second.Level, wall.LowerLevel, 9);
        }
    }
}
