/*
 * Checks how walls on a storey form rooms and the objects derived from them. A closed ring of
 * walls yields one room whose area, volume, floor and automatic ceiling follow from the wall
 * outline, and an open ring yields none. A crossing wall splits the room, deleting or undoing a
 * wall removes it, and redo restores it. Each test builds its own document through the Aec helpers
 * and reads the results back from the storey's room list. The expected figures assume that walls
 * laid on a centre-line rectangle take T off each span, half on each side.
 */
using System.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Xunit;

namespace Brivelin.CyAEC.Tests
{
    /// <summary>
    /// xUnit runs the classes of the "aec" collection one after another and hands each the same
    /// fixture instance, so these tests never run in parallel on shared program state.
    /// </summary>
    [Collection("aec")]
    public class RoomTests
    {
        /// <summary>
        /// Wall thickness the expected areas are built from: a 4 by 3 centre-line rectangle leaves
        /// (4 - 0.365) * (3 - 0.365) = 3.635 * 2.635 = 9.578225 inside.
        /// </summary>
        private const double T = 0.365;
        private readonly AecFixture aec;

        public RoomTests(AecFixture aec)
        {
            this.aec = aec;
        }

        [Fact]
        public void FourWallsEncloseARoomOfTheInnerArea()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            Aec.InsertRectangle(doc, story, 4, 3);

            Assert.Equal(1, story.Rooms.Count);
            BRoom room = story.Rooms[0];
            double area = (4 - T) * (3 - T);
            Assert.Equal(area, room.GetArea(), 6);
            // The volume is expected to be the floor area times the full storey height, so
            // 9.578225 * story.Height here.
            Assert.Equal(area * story.Height, room.GetVolume(), 6);
            Assert.NotNull(room.Floor);
        }

        [Fact]
        public void ThreeWallsEncloseNoRoom()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            // Three sides of the 4 by 3 rectangle leave the side at x = 0 open, so no ring closes.
            Aec.InsertWall(doc, story, 0, 0, 4, 0);
            Aec.InsertWall(doc, story, 4, 0, 4, 3);
            Aec.InsertWall(doc, story, 4, 3, 0, 3);

            Assert.Equal(0, story.Rooms.Count);
        }

        [Fact]
        public void AWallAcrossTheRoomSplitsIt()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            Aec.InsertRectangle(doc, story, 6, 3);
            Aec.InsertWall(doc, story, 3, 0, 3, 3);

            Assert.Equal(2, story.Rooms.Count);
            // Each half spans 3 between centre lines and loses half the outer wall and half the
            // middle wall: 3 - 0.1825 - 0.1825 = 2.635, times the depth 2.635, gives 6.943225 for
            // both rooms.
            double half = (3 - T / 2 - T / 2) * (3 - T);
            Assert.Equal(half, story.Rooms[0].GetArea(), 6);
            Assert.Equal(half, story.Rooms[1].GetArea(), 6);
        }

        [Fact]
        public void RemovingAWallOpensTheRoom()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseWall[] walls = Aec.InsertRectangle(doc, story, 4, 3);
            Assert.Equal(1, story.Rooms.Count);

            // as the program deletes a selection
            BaseObjectCollList selection = new BaseObjectCollList();
            // Removing one side breaks the ring, so the room must disappear with it.
            selection.Add(walls[2]);
            doc.Remove(selection, Document.UndoMode.CreateItem);

            Assert.Equal(0, story.Rooms.Count);
        }
    
        [Fact]
        public void UndoingTheClosingWallTakesTheRoomAwayAndRedoBringsItBack()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            Aec.InsertWall(doc, story, 0, 0, 4, 0);
            Aec.InsertWall(doc, story, 4, 0, 4, 3);
            Aec.InsertWall(doc, story, 4, 3, 0, 3);
            // the last wall as the wall tool inserts it: one undo step
            ArrayList props = new ArrayList();
            props.Add(new BaseWallProperties(typeof(BaseWall), 0, true));
            props.Add(new BaseLayoutProperties(typeof(BaseWall), 0, true));
            BaseWall last = new BaseWall(doc, story, new Vector3(0, 3, 0), new Vector3(0, 0, 0), 0, 0, props);
            doc.Insert(last, story.CurrentFoil, "wall");
            Assert.Equal(1, story.Rooms.Count);

            // Undo must take out the wall inserted last, so that its guid no longer finds an
            // object, and the room with it. Redo puts the wall back, and the room is rebuilt with
            // the full inner area.
            doc.DocUndoManager.Undo();
            Assert.Null(doc.FindBaseObjectByGuid(last.ObjectGuid));
            Assert.Equal(0, story.Rooms.Count);

            doc.DocUndoManager.Redo();
            Assert.Equal(1, story.Rooms.Count);
            Assert.Equal((4 - T) * (3 - T), story.Rooms[0].GetArea(), 6);
        }

        [Fact]
        public void TheRoomsCeilingRestsOnItsWallsAtTheTopOfTheStorey()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseWall[] walls = Aec.InsertRectangle(doc, story, 4, 3);

            BaseObjectCollList ceilings = AECManager.GetEnvironment(doc).GetObjects(ObjectSearchScope.GivenObject, story, typeof(BaseCeiling));
            Assert.Equal(1, ceilings.Count);
            BaseCeiling ceiling = (BaseCeiling)ceilings[0];
            Assert.True(ceiling.Automatic);
            // the room's outline widened by the walls' bearing depth
            double bearing = walls[0].Props.BearingDepth;
            Assert.Equal((4 - T + 2 * bearing) * (3 - T + 2 * bearing), ceiling.Contour.Area, 6);
            // its top at the storey's top
            Assert.Equal(story.Level + story.Height, ceiling.Level + ceiling.Thickness, 6);
        }

        [Fact]
        public void TheRoomsCeilingIsMovedFromItsOwnLevel()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            Aec.InsertRectangle(doc, story, 4, 3);
            BaseCeiling ceiling = (BaseCeiling)AECManager.GetEnvironment(doc).GetObjects(ObjectSearchScope.GivenObject, story, typeof(BaseCeiling))[0];

            // the point the move tool takes the ceiling by
            Vector3 origin = ceiling.GetMutationOrigin(Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ);
            // The ceiling's level is its underside, since level plus thickness is the storey top.
            // The move origin is expected at that underside, and its x of 2 is half the 4 m side.
            Assert.Equal(story.Level + story.Height - ceiling.Thickness, origin.z, 6);
            Assert.Equal(2, origin.x, 6);
        }

        [Fact]
        public void AnUndoCopyOfARoomSolidRebuildsItsSolid()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            Aec.InsertRectangle(doc, story, 4, 3);
            RoomSolid solid = new RoomSolid(doc, story.Rooms[0]);

            // The undo copy must rebuild its geometry on its own, giving one solid for the single
            // room.
            RoomSolid copy = (RoomSolid)solid.CloneUndo();
            copy.ConstructSolidGeometry();
            Assert.Equal(1, copy.Solids.Count);
        }
    }
}
