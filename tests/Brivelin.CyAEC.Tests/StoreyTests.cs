/*
 * Checks adding storeys to a building. A new storey above starts at the top of the one below, and
 * one inserted between two pushes the upper one up by its own height. Transferring all objects
 * copies the walls and so the room, and a saved and reopened document keeps the added storey with
 * the same guid and level. Storeys are added through StoryTransferProperties, and each test works
 * on the current building of a fresh document.
 */
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Serialization;
using Brivelin.PrilaZo.IO;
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
            // The helper relies on AddStory making the new storey current; the assert stops the
            // test if the add is refused.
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
            // For example, a first storey at level 0 with height 2.75 puts the second at 2.75.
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

            // Added above the first again, so the new storey goes to index 1 and the earlier top
            // storey moves to index 2, raised by the new storey's height.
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

            // Transfer All must bring all four walls of the rectangle, each standing on the new
            // storey's level.
            BaseObjectCollList walls = AECManager.GetEnvironment(doc).GetObjects(ObjectSearchScope.GivenObject, second, typeof(BaseWall));
            Assert.Equal(4, walls.Count);
            foreach (BaseWall wall in walls)
                Assert.Equal(second.Level, wall.LowerLevel, 9);
            // the copies close a room there as the walls below do
            Assert.Equal(1, second.Rooms.Count);
            Assert.Equal(first.Rooms[0].GetArea(), second.Rooms[0].GetArea(), 6);
        }

        [Fact]
        public void AStoreyWithoutWallsHasAnOutlineLengthOfZero()
        {
            Document doc = Aec.NewDocument();

            // Even with no walls the length result holds one polygon, of length zero.
            Assert.Equal(0, Aec.FirstStorey(doc).GetLengthResult().Polygons[0].Length, 9);
        }

        [Fact]
        public void AnAddedStoreySavedAndOpenedAgainIsStillThere()
        {
            Document doc = Aec.NewDocument();
            BBuilding building = AECManager.GetEnvironment(doc).CurrentBuilding;
            BStory second = AddStorey(building, building.CurrentStory, true, StoryTransferProperties.ObjectTransferType.None);
            string file = System.IO.Path.Combine(aec.Folder, "storeys.cyp");
            // The first registered writer for the document file type writes the file into the
            // fixture's folder.
            IDocumentWriter writer = (IDocumentWriter)IOManager.IORegistry[CyFileType.Document].Writers[0];
            Assert.True(writer.Write(doc, file, false));
            Assert.True(Application.DocManager.CloseDocument(null, doc));

            // The document is reopened from its file name; the newly opened one is the last in the
            // document list, and its first view is activated before its building is read.
            Application.DocManager.OpenDocument(doc.DocumentFileName);
            Document loaded = (Document)Application.DocList[Application.DocList.Count - 1];
            Application.OnMdiChildActivate(loaded.Views[0]);

            BBuilding again = AECManager.GetEnvironment(loaded).CurrentBuilding;
            Assert.Equal(2, again.Stories.Count);
            // The equal guid shows that the storey read back is the one that was saved, not a new
            // one.
            Assert.Equal(second.ObjectGuid, again.Stories[1].ObjectGuid);
            Assert.Equal(second.Level, again.Stories[1].Level, 9);
            Assert.True(Application.DocManager.CloseDocument(null, loaded));
        }
    }
}
