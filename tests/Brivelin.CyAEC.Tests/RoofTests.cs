/*
 * Tests roofs built by InsertRoof, a hip roof of the default style over a 10 by 8 rectangle at a
 * storey's level. At 45 degrees over a width of 8, the ridge stands half the width up, at 4, and
 * runs along the long side from x 4 to x 6 at y 4. A 0.5 m overhang at 45 degrees puts the eaves
 * 0.5 below the storey level. Further tests raise the roof on an upper storey, insert a dormer,
 * delete a roof window, clone a style, and save and open a roof.
 */
using System.Linq;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Serialization;
using Brivelin.PrilaZo.IO;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Xunit;

namespace Brivelin.CyAEC.Tests
{
    [Collection("aec")]
    public class RoofTests
    {
        private readonly AecFixture aec;

        public RoofTests(AecFixture aec)
        {
            this.aec = aec;
        }

        /// <summary>A roof of the default style (45 degrees, 0.5 m overhang) over the rectangle (0,0)-(10,8), built and inserted as the roof tool does.</summary>
        private static BaseRoof InsertRoof(Document doc, BStory story)
        {
            Poly3 outline = new Poly3();
            outline.Points.Add(new Vector3(0, 0, story.Level));
            outline.Points.Add(new Vector3(10, 0, story.Level));
            outline.Points.Add(new Vector3(10, 8, story.Level));
            outline.Points.Add(new Vector3(0, 8, story.Level));
            BaseRoof roof = new BaseRoof(doc, story, outline, new RoofStyleProperties());
            // Rebuild must succeed before the roof is inserted; the test fails here if the
            // geometry cannot be built.
            Assert.True(roof.Rebuild());
            doc.Insert(roof, story.CurrentFoil, Document.UndoMode.CreateItem);
            return roof;
        }

        [Fact]
        public void AHipRoofOverARectangleRisesToARidgeAlongTheLongSide()
        {
            Document doc = Aec.NewDocument();
            BaseRoof roof = InsertRoof(doc, Aec.FirstStorey(doc));

            // A hip roof over a rectangle has four surfaces: two trapezoids along the long sides
            // and two triangles at the ends.
            Poly3[] surfaces = roof.Roof.GetRoofPolygons().Cast<Poly3>().ToArray();
            Assert.Equal(4, surfaces.Length);
            // eaves 0.5 out and 0.5 down; the ridge half the width up, from x 4 to 6
            Assert.Equal(-0.5, roof.Roof.Min.z, 9);
            Assert.Equal(4.0, roof.Roof.Max.z, 9);
            // Collects every surface point at the ridge height within 1e-9. Both ridge ends must
            // be among them.
            Vector3[] ridge = surfaces.SelectMany(s => s.Points.Cast<Vector3>()).Where(p => System.Math.Abs(p.z - 4.0) < 1e-9).ToArray();
            Assert.Contains(ridge, p => System.Math.Abs(p.x - 4) < 1e-9 && System.Math.Abs(p.y - 4) < 1e-9);
            Assert.Contains(ridge, p => System.Math.Abs(p.x - 6) < 1e-9 && System.Math.Abs(p.y - 4) < 1e-9);
            Assert.NotEmpty(roof.Solids);
        }

        [Fact]
        public void ARoofOnAnUpperStoreyStandsAtThatStoreysLevel()
        {
            Document doc = Aec.NewDocument();
            BBuilding building = AECManager.GetEnvironment(doc).CurrentBuilding;
            // A storey added above the current one with no objects carried over. The test then
            // reads the new storey as the building's current one.
            StoryTransferProperties props = new StoryTransferProperties(building.CurrentStory);
            props.Above = true;
            props.ObjectTransfer = StoryTransferProperties.ObjectTransferType.None;
            building.AddStory(props);
            BStory upper = building.CurrentStory;

            BaseRoof roof = InsertRoof(doc, upper);

            // The highest point over all solids' face polygons, which should be the ridge 4 m
            // above the upper storey's level.
            double top = roof.Solids.Cast<Solid>().Max(s => s.FacesPolys().GetBBox().max.z);
            Assert.Equal(upper.Level + 4.0, top, 6);
        }
    
        [Fact]
        public void ADormerInsertedIntoARoofSectionLeavesTheRoofsSurfacesWhole()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseRoof roof = InsertRoof(doc, story);
            RoofSection section = (RoofSection)roof.RoofProps.RoofSections[0];
            // the dormer tool's property list: the dormer's, then a wall's and a layout's for each wall
            BasePropertiesCollList props = new BasePropertiesCollList();
            props.Add(new DormerBaseProperties(eDormerTypes.Gable));
            // The order is the dormer's properties, then a wall property for each of Front, Left
            // and Right, then a layout property for each in the same order.
            foreach (WallLocation location in new[] { WallLocation.Front, WallLocation.Left, WallLocation.Right })
                props.Add(new BaseWallProperties(typeof(BaseDormer), (int)location, true));
            foreach (WallLocation location in new[] { WallLocation.Front, WallLocation.Left, WallLocation.Right })
                props.Add(new BaseLayoutProperties(typeof(BaseDormer), (int)location, true));
            // Placed at (5, 2) in the first roof section.
            BaseDormer dormer = new BaseDormer(doc, eDormerTypes.Gable, section, new Vector2(5, 2), false, props);

            // The dormer is fitted into its section before being inserted into the document.
            Assert.True(dormer.InsertIntoRoof(section, true));
            doc.Insert(dormer, story.CurrentFoil, Document.UndoMode.CreateItem);

            Assert.True(roof.Roof.HasDormer);
            Assert.Contains(dormer, roof.Children.Cast<object>());
            // the dormer's sections are no part of the roof's outline: the hip roof stays as it was
            Assert.Equal(4, roof.Roof.GetRoofPolygons().Count);
            Assert.Equal(-0.5, roof.Roof.Min.z, 9);
            Assert.Equal(4.0, roof.Roof.Max.z, 9);
        }
    
        [Fact]
        public void ASelectedRoofWindowIsDeleted()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseRoof roof = InsertRoof(doc, story);
            Transform3D place = new Transform3D();
            // Placed at (5, 2), facing -y, and added to the roof as a child before insertion, as
            // for openings in walls.
            place.Move(new Vector3(5, 2, 0));
            BaseRoofWindow window = new BaseRoofWindow(doc, roof, place, Vector3.negativeUnitY, new System.Collections.ArrayList { new BaseRoofWindowProperties() }, false);
            roof.AddChildElement(window, false);
            doc.Insert(window, story.CurrentFoil, Document.UndoMode.CreateItem);

            doc.SelectObject(window, true);
            // Deleted through the document's selection, as a user would delete it.
            doc.DeleteSelectedObjects();

            Assert.Null(doc.FindBaseObjectByGuid(window.ObjectGuid));
            // The window is gone from the document and from the roof's children alike.
            Assert.DoesNotContain(window, roof.Children.Cast<object>());
        }

        [Fact]
        public void EditingTheCladdingOfACopiedRoofStyleLeavesTheOriginalAsItWas()
        {
            RoofStyleProperties style = new RoofStyleProperties();
            double thickness = style.CladdingProps.CladdingThickness;

            RoofStyleProperties copy = (RoofStyleProperties)style.Clone();
            copy.CladdingProps.CladdingThickness = thickness + 0.1;
            // The original's thickness is unchanged, so the clone does not share its cladding
            // properties with the original.
            Assert.Equal(thickness, style.CladdingProps.CladdingThickness, 9);
        }

        [Fact]
        public void ARoofSavedAndOpenedAgainHasItsSurfaces()
        {
            Document doc = Aec.NewDocument();
            BaseRoof roof = InsertRoof(doc, Aec.FirstStorey(doc));
            string file = System.IO.Path.Combine(aec.Folder, "roof.cyp");
            IDocumentWriter writer = (IDocumentWriter)IOManager.IORegistry[CyFileType.Document].Writers[0];
            Assert.True(writer.Write(doc, file, false));
            Assert.True(Application.DocManager.CloseDocument(null, doc));

            Application.DocManager.OpenDocument(doc.DocumentFileName);
            Document loaded = (Document)Application.DocList[Application.DocList.Count - 1];
            // Activated as for a new document before the roof is looked up.
            Application.OnMdiChildActivate(loaded.Views[0]);

            BaseRoof again = (BaseRoof)loaded.FindBaseObjectByGuid(roof.ObjectGuid);
            Assert.NotNull(again);
            // the loader rebuilds the roof's geometry
            Assert.Equal(4, again.Roof.GetRoofPolygons().Count);
            Assert.Equal(4.0, again.Roof.Max.z, 9);
            // The rebuilt geometry also yields solids again, not only the surfaces.
            Assert.NotEmpty(again.Solids);
            Assert.True(Application.DocManager.CloseDocument(null, loaded));
        }
    }
}
