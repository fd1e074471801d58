using System.Linq;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Energy.Enev;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyMath.Geo2D;
using Xunit;

namespace Brivelin.CyAEC.Tests
{
    [Collection("aec")]
    public class WallTests
    {
        private const double Half = 0.365 / 2;
        private readonly AecFixture aec;

        public WallTests(AecFixture aec)
        {
            this.aec = aec;
        }

        private static System.Guid[] Joined(BaseWall wall)
        {
            return wall.intersectedWalls.Cast<IntersectionWall>().Select(i => i.WallGuid).ToArray();
        }

        private static bool HasPoint(Poly2 poly, double x, double y)
        {
            for (int i = 0; i < poly.PointCount; i++)
                if (System.Math.Abs(poly[i].x - x) < 1e-9 && System.Math.Abs(poly[i].y - y) < 1e-9)
                    return true;
            return false;
        }

        [Fact]
        public void TwoWallsMeetingAtACornerAreJoinedByAMitre()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseWall a = Aec.InsertWall(doc, story, 0, 0, 4, 0);
            BaseWall b = Aec.InsertWall(doc, story, 4, 0, 4, 3);

            Assert.Contains(b.ObjectGuid, Joined(a));
            Assert.Contains(a.ObjectGuid, Joined(b));
            // both outlines run to the outer and the inner corner: they meet on the mitre
            foreach (BaseWall wall in new[] { a, b })
            {
                Assert.True(HasPoint(wall.TopViewEdgesIntersected, 4 + Half, -Half));
                Assert.True(HasPoint(wall.TopViewEdgesIntersected, 4 - Half, Half));
            }
            // the wall's own outline stays as drawn
            Assert.True(HasPoint(a.TopViewEdges, 4, -Half));
        }

        [Fact]
        public void WallsMeetingAtAnAngleAreMitredOnTheBisector()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseWall a = Aec.InsertWall(doc, story, 0, 0, 4, 0);
            // 45 degrees off a's direction, drawn from the far end towards the joint
            BaseWall b = Aec.InsertWall(doc, story, 6, 2, 4, 0);

            // the mitre runs half the turn (22.5 degrees) off the perpendicular
            double reach = Half * System.Math.Tan(System.Math.PI / 8);
            foreach (BaseWall wall in new[] { a, b })
            {
                Assert.True(HasPoint(wall.TopViewEdgesIntersected, 4 + reach, -Half));
                Assert.True(HasPoint(wall.TopViewEdgesIntersected, 4 - reach, Half));
            }
            // what the mitre adds on one face it takes on the other
            Assert.Equal(System.Math.Sqrt(8) * 0.365 * b.Height, b.Solids[0].Volume(), 6);
        }

        [Fact]
        public void AWallThatMeetsNoOtherKeepsItsOutline()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseWall a = Aec.InsertWall(doc, story, 0, 0, 4, 0);
            BaseWall b = Aec.InsertWall(doc, story, 0, 5, 4, 5);

            Assert.Empty(a.intersectedWalls);
            Assert.Empty(b.intersectedWalls);
            Assert.Equal(4, a.TopViewEdgesIntersected.PointCount);
            Assert.True(HasPoint(a.TopViewEdgesIntersected, 4, -Half));
            Assert.True(HasPoint(a.TopViewEdgesIntersected, 4, Half));
        }

        [Fact]
        public void AWallEndingOnAnotherStopsAtItsFace()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseWall a = Aec.InsertWall(doc, story, 0, 0, 4, 0);
            BaseWall b = Aec.InsertWall(doc, story, 2, 0, 2, 3);

            Assert.Contains(a.ObjectGuid, Joined(b));
            // the butting wall starts at the through wall's face, not on its centre line
            Assert.True(HasPoint(b.TopViewEdgesIntersected, 2 + Half, Half));
            Assert.True(HasPoint(b.TopViewEdgesIntersected, 2 - Half, Half));
            Assert.False(HasPoint(b.TopViewEdgesIntersected, 2 + Half, 0));
        }

        [Fact]
        public void AWallGoingOnInLineAsAThinnerWallKeepsItsStraightFaces()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseWall a = Aec.InsertWall(doc, story, 0, 0, 4, 0);
            Aec.InsertWall(doc, story, 4, 0, 8, 0, 0.24);
            Aec.InsertWall(doc, story, 4, 0, 4, 3, 0.24);

            // the thicker wall's face runs on to the joint and steps in there, it is not skewed onto the thinner one
            Assert.True(HasPoint(a.TopViewEdgesIntersected, 4, -Half));
            Assert.Equal(a.TopViewEdgesIntersected[0].y, a.TopViewEdgesIntersected[1].y, 9);
        }

        [Fact]
        public void AThicknessChangedAboutTheCentreLineKeepsTheWallInPlace()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseWall a = Aec.InsertWall(doc, story, 0, 0, 4, 0);

            // no face chosen in the thickness options: the change is shared out about the centre line
            a.Props.Thickness = 0.24;
            AECManager.ChangeElement(a, false);

            Assert.Equal(0, a.CenterLine.p1.y, 9);
            Assert.True(HasPoint(a.TopViewEdgesIntersected, 4, 0.12));
        }

        [Fact]
        public void AJoinedWallsSolidFillsItsMitredOutline()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseWall a = Aec.InsertWall(doc, story, 0, 0, 4, 0);
            Assert.Equal(4 * 0.365 * a.Height, a.Solids[0].Volume(), 6);

            Aec.InsertWall(doc, story, 4, 0, 4, 3);

            // the mitre adds as much on the outer face as it takes on the inner one
            Assert.Equal(1, a.Solids.Count);
            Assert.Equal(4 * 0.365 * a.Height, a.Solids[0].Volume(), 6);
            Assert.Equal(4 + Half, a.Solids[0].FacesPolys().GetBBox().max.x, 6);
        }

        [Fact]
        public void AnOuterFaceSegmentHasTheAreaOfTheJoinedFace()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseWall[] walls = Aec.InsertRectangle(doc, story, 4, 3);

            // the outer face of the first wall runs from corner to corner of the outer outline
            Assert.Equal((4 + 2 * Half) * walls[0].Height, walls[0].GetWallSegmentArea(walls[0].WallSides[0].Segments[0], false, false), 6);
            // the storey's outline: the outer faces all round
            Assert.Equal(2 * (4 + 3 + 4 * Half) * walls[0].Height, story.GetOutlineArea(), 6);
        }

        [Fact]
        public void ALayoutReadBackGivesEachLayerItsOwnMaterial()
        {
            // a light-weight wall's three layers, stored as a document stores them
            BaseLayoutProperties layout = new BaseLayoutProperties(typeof(BaseWall), (int)WallType.LightWeight, true);
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Serialize(stream, layout);
            stream.Position = 0;
            BaseLayoutProperties read = (BaseLayoutProperties)Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Deserialize(stream);

            Assert.Equal(3, read.Layers.Count);
            for (int i = 0; i < read.Layers.Count; i++)
                Assert.Same(read.Materials[i], read.Layers[i].Material);
        }

        [Fact]
        public void TheWallDialogsPreviewWallCanBeDisposed()
        {
            Aec.NewDocument();
            BaseWallProperties props = new BaseWallProperties(typeof(BaseWall), 0, true);
            // as the wall dialog builds its preview: a wall with no document
            props.CreatePreviewObject();

            Assert.Null(Record.Exception(() => ((BaseWall)props.PreviewObject).Dispose()));
        }

        [Fact]
        public void EachLayerOfAWallLayoutKeepsItsMaterialInTheEnergyStructure()
        {
            BaseLayoutProperties layout = new BaseLayoutProperties(typeof(BaseWall), 0, false);
            layout.Layers.Add(new BaseLayer(false, "plaster", 0.015, Brivelin.CyGUI.Drawing.LineProperties.Default));
            layout.Materials.Add(new AECMaterial("brick", false));
            layout.Materials.Add(new AECMaterial("plaster", false));
            EnevSuperstructureProperties enev = new EnevSuperstructureProperties(typeof(BaseWall), 0);

            Assert.True(enev.CreateFromBaseLayoutProperties(layout));

            var layers = enev.Data.SectionList[0].LayerList;
            Assert.Equal(new[] { "brick", "plaster" }, layers.Select(l => l.Material.MatName));
        }
    }
}
