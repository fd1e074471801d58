/*
 * Tests openings cut into a 4 m wall running from (0,0) to (4,0). Each opening is placed at (2, 0,
 * 1.5), the wall's middle, facing -y. The opening is first added to the wall as a child, then
 * inserted into the document, as the tools do. The wall's solid volume is compared before and
 * after to check the cut. Other tests cover a window's mutability, copying a Construction, and the
 * opening chunk's round trip, including its refusal to build another type from a chunk.
 */
using System.IO;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.OpeningConstruction;
using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo.IO;
using Xunit;

namespace Brivelin.CyAEC.Tests
{
    [Collection("aec")]
    public class OpeningTests
    {
        private readonly AecFixture aec;

        public OpeningTests(AecFixture aec)
        {
            this.aec = aec;
        }

        [Fact]
        public void AHoleInAWallIsCutOutOfItAndFilledAgainWhenRemoved()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseWall wall = Aec.InsertWall(doc, story, 0, 0, 4, 0);
            // Taken before the opening exists, as the volume to compare against.
            double full = wall.Solids[0].Volume();
            // a hole of the default size (1 m by 1 m) in the middle of the wall, added as the tools add an element to its parent
            Transform3D place = new Transform3D();
            place.Move(new Vector3(2, 0, 1.5));
            // A null contour gives the default size, 1 m by 1 m.
            BaseHole hole = new BaseHole(doc, wall, (BaseOpeningElementContour)null, place, new Vector3(0, -1, 0), null, HoleType.Wall, false);
            wall.AddChildElement(hole, false);
            doc.Insert(hole, story.CurrentFoil, Document.UndoMode.CreateItem);

            Assert.Same(wall, hole.Parent);
            // The cut removes width by height by thickness. For the default hole that is 1 × 1 ×
            // 0.365 = 0.365 cubic metres.
            Assert.Equal(full - hole.Width * hole.Height * wall.Thickness, wall.Solids[0].Volume(), 6);

            BaseObjectCollList selection = new BaseObjectCollList();
            selection.Add(hole);
            // Removed through a selection list with an undo item, as a delete from the tools would
            // do.
            doc.Remove(selection, Document.UndoMode.CreateItem);

            Assert.Empty(wall.Openings);
            // The wall's volume is back to the full value, so the cut is undone along with the
            // link.
            Assert.Equal(full, wall.Solids[0].Volume(), 6);
        }

        [Fact]
        public void AWindowFromTheCatalogIsCutOutOfItsWall()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseWall wall = Aec.InsertWall(doc, story, 0, 0, 4, 0);
            double full = wall.Solids[0].Volume();
            // the window object the catalog ships, chosen as the property page's file browser sets it
            BaseWindowProperties props = new BaseWindowProperties();
            // The catalog path is built from the test's base directory, where the fixture also
            // sets the current directory.
            props.ObjectFile = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "Catalog/aec/Windows/Window.c1obj");
            Transform3D place = new Transform3D();
            place.Move(new Vector3(2, 0, 1.5));
            BaseWindow window = new BaseWindow(doc, wall, place, new Vector3(0, -1, 0), new System.Collections.ArrayList { props }, false);
            wall.AddChildElement(window, false);
            doc.Insert(window, story.CurrentFoil, Document.UndoMode.CreateItem);

            Assert.NotNull(window.ElementContour);
            Assert.True(wall.Openings.Contains(window));
            Assert.Equal(full - window.Width * window.Height * wall.Thickness, wall.Solids[0].Volume(), 6);
        }

        [Fact]
        public void AWindowCanBeMovedAndItsPropertiesEdited()
        {
            Document doc = Aec.NewDocument();
            BaseWall wall = Aec.InsertWall(doc, Aec.FirstStorey(doc), 0, 0, 4, 0);
            Transform3D place = new Transform3D();
            place.Move(new Vector3(2, 0, 1.5));
            BaseWindow window = new BaseWindow(doc, wall, place, new Vector3(0, -1, 0), new System.Collections.ArrayList { new BaseWindowProperties() }, false);

            // The window is only constructed, never inserted, so these checks rest on the object
            // itself.
            Assert.True(window.IsMutableBy(Modifications.Move));
            Assert.True(window.IsMutableBy(Modifications.AssignProperties));
        }

        [Fact]
        public void AConstructionCopiedOntoAnotherTakesItsKindAndSize()
        {
            // The true argument makes a door, as the IsDoor check on the copy shows; the copy
            // starts as false and must take the door kind from CopyValuesFrom.
            Construction door = new Construction(true);
            door.Width = 0.9;
            door.Height = 2.1;
            Construction copy = new Construction(false);

            copy.CopyValuesFrom(door);

            Assert.True(copy.IsDoor);
            Assert.Equal(0.9, copy.Width);
            Assert.Equal(2.1, copy.Height);
        }

        [System.Serializable]
        public class Stranger
        {
            /// <summary>
            /// Static, so any deserialization of a Stranger, anywhere in the process, sets it.
            /// </summary>
            public static bool Made;

            [System.Runtime.Serialization.OnDeserialized]
            private void Deserialized(System.Runtime.Serialization.StreamingContext context) { Made = true; }
        }

        [Fact]
        public void AnOpeningChunkReadsItsContoursBackAndMakesNoOtherType()
        {
            BaseOpeningContour contour = new BaseOpeningContour();
            contour.AddRect(1, 2);
            contour.Depth = 0.3;
            BaseOpeningContourList contours = new BaseOpeningContourList();
            contours.Add(contour);
            // AddRect(1, 2) gives a 1 by 2 rectangle, so the read polygon's area is 2.
            BaseOpeningContourList read = BaseOpening.ReadOpeningChunk(BaseOpening.WriteOpeningChunk(contours));
            Assert.Equal(2, read[0].GetPolygon().Area, 6);
            Assert.Equal(0.3, read[0].Depth);

            // the chunk's layout (type name, length, formatter bytes) around another serializable object
            MemoryStream other = new MemoryStream();
            Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Serialize(other, new Stranger());
            MemoryStream content = new MemoryStream();
            BinaryWriter writer = new BinaryWriter(content);
            // BinaryWriter writes the string length-prefixed, followed by the int length and the
            // formatter bytes, matching the chunk layout with a Stranger in place of a contour
            // list.
            writer.Write(typeof(BaseOpeningContourList).AssemblyQualifiedName);
            writer.Write((int)other.Length);
            writer.Write(other.ToArray());
            Assert.Null(BaseOpening.ReadOpeningChunk(new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_OPENING, content.ToArray())));
            // Still false, so the Stranger bytes were never deserialized while the chunk was
            // rejected.
            Assert.False(Stranger.Made);
        }
    }
}
