using System.Linq;
using Brivelin.CyAEC.Elements.Terrain;
using Brivelin.CyCore;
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
            Assert.Equal(rect.leftBottom.x + rect.Width, hill.HeightPoints.Max(v => v.Position.x), 9);
            Assert.Equal(rect.leftBottom.y + rect.Height, hill.HeightPoints.Max(v => v.Position.y), 9);
        }
    }
}
