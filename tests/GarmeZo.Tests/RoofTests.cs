using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using GarmeZo;
using Xunit;

namespace GarmeZo.Tests
{
    public class RoofTests
    {
        // Eaves lie tan(pitch) * overhang below the crease origin; a verge (pitch pi/2) ignores
        // the overhang. Hand values: 45 deg, 0.5 -> 3 - 0.5; 30 deg, 1.2 -> 3 - 0.69282.
        [Fact]
        public void EavesHeightFollowsPitchAndOverhang()
        {
            GarmeZoCrease crease = new GarmeZoCrease();
            crease.Pos = new Vector2(0.0, 3.0);
            Assert.Equal(0.5, crease.Overhang);
            Assert.Equal(Math.PI / 4.0, crease.Pitch);
            Assert.Equal(2.5, crease.EavesHeight, 9);

            crease.Pitch = Math.PI / 6.0;
            crease.Overhang = 1.2;
            Assert.Equal(3.0 - 0.692820323, crease.EavesHeight, 6);

            crease.Pitch = Math.PI / 2.0;
            Assert.True(crease.IsVerge);
            Assert.Equal(3.0, crease.EavesHeight, 9);
        }

        // A hip roof over a 10 x 6 rectangle: one section per wall edge, one crease and one
        // surface each. The roof hands back its surfaces section by section, every surface leads
        // back to its roof, and a dormer section makes the roof report a dormer.
        [Fact]
        public void HipRoofOverRectangleCollectsSurfacesAndDormers()
        {
            Vector3[] c = { new Vector3(0, 0, 0), new Vector3(10, 0, 0), new Vector3(10, 6, 0), new Vector3(0, 6, 0) };
            GarmeZoStyle roof = new GarmeZoStyle();
            for (int i = 0; i < 4; i++)
            {
                GarmeZoSection section = new GarmeZoSection(new Line3(c[i], c[(i + 1) % 4]));
                GarmeZoCrease crease = new GarmeZoCrease();
                section.AddCrease(crease);
                GarmeZoSurface surface = new GarmeZoSurface();
                surface.ExternalIndex = i;
                crease.AddSurface(surface);
                roof.AddSection(section);
            }
            Assert.False(roof.HasDormer);

            var surfaces = roof.GetRoofPolygons();
            Assert.Equal(4, surfaces.Count);
            for (int i = 0; i < 4; i++)
            {
                GarmeZoSurface s = (GarmeZoSurface)surfaces[i];
                Assert.Equal(i, s.ExternalIndex);
                Assert.Same(roof, s.Crease.ParentSection.ParentRoof);
                Assert.False(s.IsHole);
            }
            Assert.Null(roof.GetSection(0).GetCrease(0).GetSurface(1));

            roof.AddSection(new C1DormerSection(new Line3(c[0], c[1]), roof.GetSection(0), 1));
            Assert.True(roof.HasDormer);
            Assert.Same(roof.GetSection(0), roof.GetSection(4).ParentSection);
        }
    }
}
