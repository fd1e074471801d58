/*
 * Checks the AEC side of a document's life. A fresh document gets an environment with one
 * building, one storey at the building's base level, and a terrain whose object is registered in
 * the document. A document holding four walls is written with the first registered document
 * writer, closed and opened again, and still has the same wall outline and one room.
 */
using System.IO;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.Serialization;
using Brivelin.PrilaZo.IO;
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
            // The terrain's object is looked up by its guid, so this holds only if the document
            // hands back that very instance.
            Assert.Same(env.Terrain.TerrainObject, doc.FindBaseObjectByGuid(env.Terrain.TerrainObject.ObjectGuid));
        }
    
        [Fact]
        public void AnAecDocumentSavedAndOpenedAgainHasItsWallsAndRoom()
        {
            Document doc = Aec.NewDocument();
            BaseWall[] walls = Aec.InsertRectangle(doc, Aec.FirstStorey(doc), 4, 3);
            string file = Path.Combine(aec.Folder, "house.cyp");
            IDocumentWriter writer = (IDocumentWriter)IOManager.IORegistry[CyFileType.Document].Writers[0];
            Assert.True(writer.Write(doc, file, false));
            Assert.True(Application.DocManager.CloseDocument(null, doc));

            Application.DocManager.OpenDocument(doc.DocumentFileName);
            Document loaded = (Document)Application.DocList[Application.DocList.Count - 1];
            // Activated as Aec.NewDocument does for a new document, before the storey and its
            // rooms are read.
            Application.OnMdiChildActivate(loaded.Views[0]);

            BStory story = AECManager.GetEnvironment(loaded).CurrentBuilding.CurrentStory;
            // The guid survives the write and the read, so the loaded wall is found under the one
            // it had before.
            BaseWall first = (BaseWall)loaded.FindBaseObjectByGuid(walls[0].ObjectGuid);
            Assert.NotNull(first);
            // the joined outline comes back with the wall
            Assert.Equal(walls[0].TopViewEdgesIntersected.Area, first.TopViewEdgesIntersected.Area, 9);
            Assert.Equal(1, story.Rooms.Count);
            // Centre lines on 4 by 3 with walls 0.365 thick leave 0.1825 on the inner side of each
            // line, so the room is 3.635 by 2.635, about 9.578 square metres, checked to six
            // decimals.
            Assert.Equal((4 - 0.365) * (3 - 0.365), story.Rooms[0].GetArea(), 6);
            Assert.True(Application.DocManager.CloseDocument(null, loaded));
        }
    }
}
