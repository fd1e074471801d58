/*
 * Exercises the solid type through its public operations: box creation, in-place and copying
 * transforms, binary serialization, disposal, plane splitting, union, subtraction and dissection.
 * Most checks go through AssertBounds, which measures the bounding box of the solid's face
 * polygons. Volumes, areas and corners are all compared to six decimal places, so small floating
 * error from transforms and cuts still passes.
 */
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.MeltaBex.Public;
using Xunit;

namespace Brivelin.CySolid.Tests
{
    public class SolidTests
    {
        /// <summary>
        /// Takes the bounding box of every face polygon and compares its min corner with (x0, y0,
        /// z0) and its max corner with (x1, y1, z1), each coordinate to six decimals.
        /// </summary>
        static void AssertBounds(Solid solid, double x0, double y0, double z0, double x1, double y1, double z1)
        {
            BBox3 box = solid.FacesPolys().GetBBox();
            Assert.Equal(x0, box.min.x, 6); Assert.Equal(y0, box.min.y, 6); Assert.Equal(z0, box.min.z, 6);
            Assert.Equal(x1, box.max.x, 6); Assert.Equal(y1, box.max.y, 6); Assert.Equal(z1, box.max.z, 6);
        }

        [Fact]
        public void BoxHasSixFacesAndItsSize()
        {
            Solid box = Solid.CreateBox(new Vector3(1, 2, 3));
            Assert.Equal(6, box.FacesPolys().Count);
            AssertBounds(box, 0, 0, 0, 1, 2, 3);
            // A 1 x 2 x 3 box has volume 1 * 2 * 3 = 6 and surface 2 * (1*2 + 1*3 + 2*3) = 22.
            Assert.Equal(6, box.Volume(), 6);
            Assert.Equal(22, box.Area(), 6);
            Assert.True(box.IsPrimitve);
        }

        [Fact]
        public void TransformsMoveTheBounds()
        {
            Solid box = Solid.CreateBox(new Vector3(1, 1, 1));
            box.Translate(5, 0, 0);
            AssertBounds(box, 5, 0, 0, 6, 1, 1);
            // Translate moved box in place, while Transformed returns a moved copy; the copy's z
            // range becomes 2..3, and the check that follows shows box itself kept z 0..1.
            Solid moved = box.Transformed(Matrix4.Translation(0, 0, 2));
            AssertBounds(moved, 5, 0, 2, 6, 1, 3);
            AssertBounds(box, 5, 0, 0, 6, 1, 1);
        }

        [Fact]
        public void SerializedSolidReadsBackTheSame()
        {
            Solid box = Solid.CreateBox(new Vector3(1, 2, 3));
            box.Translate(1, 1, 1);
            var formatter = new BinaryFormatter();
            var stream = new MemoryStream();
            formatter.Serialize(stream, box);
            // Rewinds the stream so Deserialize reads from the first byte Serialize wrote rather
            // than from the end.
            stream.Position = 0;
            var copy = (Solid)formatter.Deserialize(stream);
            Assert.Equal(6, copy.FacesPolys().Count);
            Assert.Equal(box.Volume(), copy.Volume(), 6);
            // The translation survives the round trip: the 1 x 2 x 3 box moved by (1, 1, 1) spans
            // 1..2, 1..3, 1..4.
            AssertBounds(copy, 1, 1, 1, 2, 3, 4);
        }

        [Fact]
        public void DisposedSolidRaisesInvalidSolidException()
        {
            Solid solid = new Solid();
            solid.Dispose();
            // After Dispose, both building calls throw InvalidSolidException rather than acting on
            // the released solid.
            Assert.Throws<InvalidSolidException>(() => solid.Box(new Vector3(1, 1, 1)));
            Assert.Throws<InvalidSolidException>(() => solid.Construct(new Brivelin.CyMath.Collections.Poly3List()));
        }

        [Fact]
        public void SplitKeepsAboveOnThePlaneNormalSide()
        {
            Solid box = Solid.CreateBox(new Vector3(2, 2, 2));
            var plane = new Plane(Vector3.unitZ, 0.5);
            Solid above = new Solid(), below = new Solid();
            // The plane z = 0.5 with normal +Z cuts the 2 x 2 x 2 box: the normal side keeps 2 * 2
            // * 1.5 = 6, the other side 2 * 2 * 0.5 = 2.
            box.Split(plane, above, below, 3);
            Assert.Equal(6, above.Volume(), 6);
            Assert.Equal(2, below.Volume(), 6);
            AssertBounds(above, 0, 0, 0.5, 2, 2, 2);
            // The plane passed in still has D = 0.5 after the split.
            Assert.Equal(0.5, plane.D);
        }

        [Fact]
        public void UnionSplittFusesTouchingSolidsOnly()
        {
            Solid a = Solid.CreateBox(new Vector3(2, 2, 2));
            // The copy at x = 2 shares a face with a, while the one at x = 5 leaves a gap of 3.
            Solid touching = a.Translated(2, 0, 0);
            Solid apart = a.Translated(5, 0, 0);
            var fused = Solid.UnionSplitt(a, touching);
            Assert.Single(fused);
            // Two touching boxes of volume 8 fuse into one solid of 16, while separated ones come
            // back as two solids.
            Assert.Equal(16, fused[0].Volume(), 6);
            Assert.Equal(2, Solid.UnionSplitt(a, apart).Count);
            // Subtracting a copy shifted by 1 in x removes the overlap x 1..2, leaving a 1 x 2 x 2
            // piece of volume 4.
            Assert.Equal(4, (a - a.Translated(1, 0, 0)).Volume(), 6);
        }

        [Fact]
        public void DissectCutsAtEverySplitPositionOfAnAxis()
        {
            // Steps of height 1, 2 and 3 along X: the cuts at x = 1 and x = 2 leave only boxes,
            // so no piece needs a further pass, which MinDissectionVolume here would refuse.
            Solid stairs = Solid.CreateBox(new Vector3(1, 1, 1)) + Solid.CreateBox(new Vector3(1, 1, 2)).Translated(1, 0, 0)
                + Solid.CreateBox(new Vector3(1, 1, 3)).Translated(2, 0, 0);
            var parts = stairs.Dissect(new DissectionSettings { MinDissectionVolume = 4 });
            Assert.Equal(3, parts.Count);
            foreach (Solid part in parts) Assert.True(part.IsPrimitve);
        }
    }
}
