/*
 * Checks terrain forms and elements: a hill's height points reach the far corner of its rectangle,
 * terrain areas and beds report resource keys as type names, and a height line's points rise
 * evenly along its segments.
 */
using System.Linq;
using Brivelin.CyAEC.Elements.Terrain;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Xunit;

namespace Brivelin.CyAEC.Tests
{
    [Collection("aec")]
    public class TerrainTests
    {
        private readonly AecFixture aec;

        public TerrainTests(AecFixture aec)
        {
            this.aec = aec;
        }

        [Fact]
        public void AHillCoversItsWholeRectangle()
        {
            Document doc = Aec.NewDocument();
            TerrainFormHill hill = new TerrainFormHill(doc, new TerrainFormHillProperties());

            Rect2 rect = hill.Props.Rect;
            // The largest x and y of the height points must equal the right and top edges of the
            // rectangle, so the points cover it out to the far corner.
            Assert.Equal(rect.leftBottom.x + rect.Width, hill.HeightPoints.Max(v => v.Position.x), 9);
            Assert.Equal(rect.leftBottom.y + rect.Height, hill.HeightPoints.Max(v => v.Position.y), 9);
        }

        [Fact]
        public void ATerrainAreaIsNamedAsATerrainArea()
        {
            Document doc = Aec.NewDocument();
            BaseTerrainArea area = new BaseTerrainArea(doc);

            Assert.Equal("strTerrainArea", area.GetTypeName(Brivelin.CyGUI.Base.TypeNameCase.CamelCase));
        }

        [Fact]
        public void ABedIsNamedAsATerrainElement()
        {
            Document doc = Aec.NewDocument();
            TerrainElementBed bed = new TerrainElementBed(doc, new TerrainElementBedProperties());

            Assert.Equal("strTerrainElement", bed.GetTypeName(Brivelin.CyGUI.Base.TypeNameCase.CamelCase));
        }

        /// <summary>A height line through evenly rising points rises on its last segment as on its first, one step higher.</summary>
        [Fact]
        public void AStraightHeightLineRisesAlikeOnItsLastSegment()
        {
            Document doc = Aec.NewDocument();
            Vector3List points = new Vector3List { new Vector3(0, 0, 0), new Vector3(1, 0, 1), new Vector3(2, 0, 2) };
            TerrainFormHeightLine line = new TerrainFormHeightLine(doc, new TerrainFormHeightLineProperties(points));

            Vertex3List heights = line.HeightPoints;

            // The 20 height points fall into two runs of 10, one per segment. Each point of the
            // second run must lie 1 higher than its counterpart in the first, as the input rises 1
            // per segment, from 0 to 1 to 2.
            Assert.Equal(20, heights.Count);
            for (int i = 0; i < 10; i++)
                Assert.Equal(heights[i].Position.z + 1, heights[i + 10].Position.z, 9);
        }
    }
}
