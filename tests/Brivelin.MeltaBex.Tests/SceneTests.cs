/*
 * Tests the scene library end to end: nodes and materials written to .cyg files and read back,
 * material file naming, ray hits against a compiled box, orthographic pick rays, node references,
 * polygon tessellation, texture sampling and the decoding of a file's info chunk. The static
 * constructor sets up the IO manager and then the scene manager before any test creates nodes,
 * materials or textures through SceneManager. Files go to the temp folder under fresh GUID names
 * and are deleted in finally blocks, so a failing assertion leaves nothing behind.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Files;
using Brivelin.MeltaBex.Geometry;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Renderer;
using Brivelin.PrilaZo.IO;
using Xunit;

namespace Brivelin.MeltaBex.Tests
{
    public class SceneTests
    {
        /// <summary>
        /// Runs once, before the first test of the class, so every SceneManager call below finds
        /// the managers initialized.
        /// </summary>
        static SceneTests()
        {
            IOManager.Initialize();
            SceneManager.StartupInitialize();
        }

        // The box factory's name comes from the hidden-string table (stand-in: the id as text).
        static IGeometryNode NewBox()
        {
            return (IGeometryNode)SceneManager.CreateSceneNode("#241340");
        }

        static ISceneNode Load(string path)
        {
            // Reads a .cyg file through the loader interface and returns the root node it builds.
            return ((ISceneNodeLoader)new CygSceneNodeLoader()).Load(path);
        }

        /// <summary>
        /// Sums the triangle areas of a display list from x and y only (half the absolute z of the
        /// edge cross product), so it measures faces lying flat in a z plane; the triangle (0,0),
        /// (2,0), (0,1) gives |2*1 - 0*0| / 2 = 1.
        /// </summary>
        static double Area(IDisplayList list)
        {
            double area = 0;
            Vector3 a = new Vector3(), b = new Vector3(), c = new Vector3();
            for (int f = 0; f < list.FaceCount; f++)
            {
                int i0 = 0, i1 = 0, i2 = 0;
                // GetFace fills the three vertex indexes by ref, and GetVertex writes into the
                // vectors a, b and c, which are reused for every face.
                list.GetFace(f, ref i0, ref i1, ref i2);
                list.GetVertex(i0, a); list.GetVertex(i1, b); list.GetVertex(i2, c);
                area += Math.Abs((b.x - a.x) * (c.y - a.y) - (c.x - a.x) * (b.y - a.y)) / 2;
            }
            return area;
        }

        [Fact]
        public void SceneWrittenToCygLoadsBackWithItsNodesAndMaterial()
        {
            IGroupNode group = (IGroupNode)SceneManager.CreateSceneNode("GroupNode");
            IGeometryNode box = NewBox();
            // The material comes from the default material's own factory, so it is of the same
            // kind as the default.
            IMaterial red = SceneManager.CreateMaterial(SceneManager.DefaultMaterial.Factory.Name);
            red.BaseColor = new Color4(1.0, 0.0, 0.0);
            box.Material = red;
            group.AddChild(box);
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".cyg");
            try
            {
                Assert.True(((ISceneNodeWriter)new CYGObjectWriter()).Write(group, path));
                ISceneNode loaded = Load(path);

                Assert.NotNull(loaded);
                // The loaded root is accepted either as the geometry node itself or as a group
                // holding it as its first child.
                IGeometryNode geo = loaded as IGeometryNode ?? (IGeometryNode)loaded.GetChild(0);
                Assert.Equal(box.DisplayList.FaceCount, geo.DisplayList.FaceCount);
                Color4 c = geo.Material.BaseColor;
                // Comparing r, g and b as one array shows all three channels when any of them
                // differs.
                Assert.Equal(new[] { 1.0, 0.0, 0.0 }, new[] { c.r, c.g, c.b });
            }
            finally
            {
                File.Delete(path);
            }
        }

        [Fact]
        public void TexturedMaterialKeepsItsTextureThroughCyg()
        {
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".cyg");
            // The texture factory's name comes from the hidden-string table too.
            ITexture tex = SceneManager.CreateTexture("#17686");
            tex.CreateNew(4, 4);
            // The texture's name is the PNG path it is written to next, and the finally block
            // deletes that same file.
            tex.Name = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".png");
            try
            {
                Assert.True(SceneManager.WriteTexture(tex, tex.Name));
                IGroupNode group = (IGroupNode)SceneManager.CreateSceneNode("GroupNode");
                IGeometryNode box = NewBox();
                IMaterial mat = SceneManager.CreateMaterial(SceneManager.DefaultMaterial.Factory.Name);
                mat.BaseTexture = tex;
                box.Material = mat;
                group.AddChild(box);

                Assert.True(((ISceneNodeWriter)new CYGObjectWriter()).Write(group, path));
                ISceneNode loaded = Load(path);
                IGeometryNode geo = loaded as IGeometryNode ?? (IGeometryNode)loaded.GetChild(0);
                // Only the presence of a base texture after reloading is checked, not its pixels.
                Assert.NotNull(geo.Material.BaseTexture);
            }
            finally
            {
                File.Delete(tex.Name);
                File.Delete(path);
            }
        }

        [Fact]
        public void MaterialWrittenUnderANameWithoutExtensionGetsTheMaterialExtension()
        {
            BaseMaterialWriter writer = new BaseMaterialWriter();
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            // ValidateFileExtension yields the path with the material extension added, which is
            // where Write is expected to put the file.
            string named = writer.ValidateFileExtension(path);
            try
            {
                Assert.True(((IMaterialWriter)writer).Write(SceneManager.DefaultMaterial, path));
                // Writing under the bare path creates the file only under the extended name.
                Assert.False(File.Exists(path));
                Assert.True(File.Exists(named));
            }
            finally
            {
                // Both names are deleted because either may exist if an assertion fails first.
                File.Delete(path);
                File.Delete(named);
            }
        }

        [Fact]
        public void CorruptCygFileTakesTheLoadersErrorPath()
        {
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".cyg");
            // The file's whole content is twelve bytes counting 1 to 12.
            File.WriteAllBytes(path, new byte[] { 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12 });
            try
            {
                ISceneNode loaded = null;
                Exception error = Record.Exception(() => loaded = Load(path));
                // Either a thrown exception or a null result counts as the error path; only a node
                // returned without an exception fails.
                Assert.True(error != null || loaded == null);
            }
            finally
            {
                File.Delete(path);
            }
        }

        [Fact]
        public void RayAgainstBoxHitsItsNearestFace()
        {
            IGeometryNode box = NewBox();
            DisplayListList lists = new DisplayListList();
            lists.Add(box.DisplayList);
            TriRayAccelerator acc = new TriRayAccelerator();
            acc.Compile(lists, 1);

            TriRayAccelerator.IntersectionResult hit = new TriRayAccelerator.IntersectionResult();
            // A ray from z = 5 straight down at x 0.1, y 0.2 reports its first hit at z = 0.5, the
            // box's upper face.
            Assert.True(acc.Intersection(new Ray(0.1, 0.2, 5, 0, 0, -1), ref hit, 0));
            Assert.Equal(0.5, hit.pos_z, 4);
            // At x = 3, y = 3 the same downward ray passes beside the box and reports no hit.
            Assert.False(acc.Intersection(new Ray(3, 3, 5, 0, 0, -1), ref hit, 0));
        }

        [Fact]
        public void OrthographicPickRayPointsTowardTheTarget()
        {
            IRenderer renderer = SceneManager.CreateRenderer("CyRenderingVRay");
            renderer.Resize(100, 100);
            ICameraNode camera = SceneManager.CreateCameraNode();
            camera.Target = new Vector3(0, 0, 0);
            camera.Position = new Vector3(0, 6, 0);
            camera.Ortho = true;

            // Pixel (50, 50) is the middle of the 100 x 100 view; with the camera at y = 6 looking
            // at the origin, the ray must head toward smaller y.
            Ray ray = renderer.GetRay(50, 50, camera);
            Assert.True(ray.direction.y < 0);
        }

        [Fact]
        public void ReferenceSetToAReferenceOfItsOwnTargetKeepsTheTarget()
        {
            IGeometryNode box = NewBox();
            ISceneNodeReference outer = SceneManager.CreateSceneNodeReference(box);
            ISceneNodeReference inner = SceneManager.CreateSceneNodeReference(box);

            // Assigning a reference that points at box makes outer resolve to box itself, not to
            // the inner reference.
            outer.ReferencedNode = inner;
            Assert.Same(box, outer.ReferencedNode);
            // Box is still found by its GUID, so re-pointing outer left it registered.
            Assert.Same(box, SceneManager.FindSceneNode(box.GUID));
        }

        [Fact]
        public void ClearingOneOfTwoReferencesSharingATargetKeepsTheTarget()
        {
            IGeometryNode box = NewBox();
            ISceneNodeReference first = SceneManager.CreateSceneNodeReference(box);
            ISceneNodeReference second = SceneManager.CreateSceneNodeReference(box);

            // Clearing one reference leaves the other pointing at box and box still registered.
            first.ReferencedNode = null;
            Assert.Same(box, second.ReferencedNode);
            Assert.Same(box, SceneManager.FindSceneNode(box.GUID));
        }

        [Fact]
        public void ACloneOfAReferenceSharesItsTarget()
        {
            IGeometryNode box = NewBox();
            ISceneNodeReference reference = SceneManager.CreateSceneNodeReference(box);

            ISceneNodeReference copy = (ISceneNodeReference)reference.Clone(false, false);
            // The clone points at the very same box instance.
            Assert.Same(box, copy.ReferencedNode);
        }

        [Fact]
        public void NodeMadeUnderTheDirectionalLightNameHasADirection()
        {
            ILightNode light = (ILightNode)SceneManager.CreateSceneNode("DirectionalLight");
            Assert.True(light.HasDirection);
            // Passes as long as copying the created light into a node from CreateDirectionalLight
            // throws nothing.
            SceneManager.CreateDirectionalLight().CopyFrom(light, false, false);
        }

        [Fact]
        public void LShapedPolygonTessellatesIntoTrianglesCoveringItsArea()
        {
            IGeometryNode node = (IGeometryNode)SceneManager.CreateSceneNode("BallNode");
            double[,] l = { { 0, 0 }, { 2, 0 }, { 2, 1 }, { 1, 1 }, { 1, 2 }, { 0, 2 } };
            for (int i = 0; i < 6; i++)
                node.AddVertex(l[i, 0], l[i, 1], 0, 0, 0, 1, 0, 0);
            // AddFace takes the six vertices added so far as one polygon: the L is the 2 x 2
            // square minus its 1 x 1 notch, area 3, and a simple hexagon splits into 6 - 2 = 4
            // triangles.
            node.AddFace();

            Assert.Equal(4, node.DisplayList.FaceCount);
            Assert.Equal(3.0, Area(node.DisplayList), 6);
        }

        [Fact]
        public void TwoPointPolygonDoesNotLeakIntoTheNextFace()
        {
            IGeometryNode node = (IGeometryNode)SceneManager.CreateSceneNode("BallNode");
            node.AddVertex(5, 5, 0, 0, 0, 1, 0, 0);
            node.AddVertex(6, 5, 0, 0, 0, 1, 0, 0);
            // Two points make no triangle; the later face still yields exactly 4 triangles of
            // total area 3, so those two points did not join it.
            node.AddFace();
            double[,] l = { { 0, 0 }, { 2, 0 }, { 2, 1 }, { 1, 1 }, { 1, 2 }, { 0, 2 } };
            for (int i = 0; i < 6; i++)
                node.AddVertex(l[i, 0], l[i, 1], 0, 0, 0, 1, 0, 0);
            node.AddFace();

            Assert.Equal(4, node.DisplayList.FaceCount);
            Assert.Equal(3.0, Area(node.DisplayList), 6);
        }

        [Fact]
        public void CrossingEdgesGiveNewVerticesBlendedNormalsAndTexCoords()
        {
            // A bow tie: its two edges cross at (1, 1), where GLU makes a new vertex.
            double[,] p = { { 0, 0 }, { 2, 2 }, { 2, 0 }, { 0, 2 } };
            Poly3 contour = new Poly3();
            VertexArray vertices = new VertexArray();
            for (int i = 0; i < 4; i++)
            {
                contour.Points.Add(new Vector3(p[i, 0], p[i, 1], 0));
                Vertex v = new Vertex();
                v.x = p[i, 0]; v.y = p[i, 1]; v.nz = 1; v.u = p[i, 0]; v.v = p[i, 1];
                vertices.Add(ref v);
            }

            VertexArray tris = VertexTesselator.Tesselate(new Poly3Ex(contour), vertices);

            // The crossing splits the bow tie into two triangles, 2 * 3 = 6 vertices.
            Assert.Equal(6, tris.Count);
            for (int i = 0; i < tris.Count; i++)
            {
                Vertex t = tris.GetItem(i);
                // Every input vertex has normal (0, 0, 1) and u = x, v = y, so the new vertex at
                // (1, 1) passes only if its normal and texture coordinates were blended to (0, 0,
                // 1) and u = 1, v = 1.
                Assert.Equal(new[] { 0.0, 0.0, 1.0 }, new[] { t.nx, t.ny, t.nz });
                Assert.Equal(t.x, t.u, 6);
                Assert.Equal(t.y, t.v, 6);
            }
        }

        [Fact]
        public void OpaqueIndexedImageTextureSamplesOpaque()
        {
            using (Bitmap image = new Bitmap(2, 2, PixelFormat.Format8bppIndexed))
            {
                // Palette returns a copy, so it is read, changed and assigned back; entry 0 gets
                // alpha 255, fully opaque.
                ColorPalette palette = image.Palette;
                palette.Entries[0] = Color.FromArgb(255, 200, 100, 50);
                image.Palette = palette;
                // The texture factory's name comes from the hidden-string table (stand-in: the id as text).
                ITexture texture = SceneManager.CreateTexture("#17686");
                texture.CreateFromImage(image);
                // Sampled as the raytracers do: filtered, a read as opacity.
                Color4 texel = new Color4(0, 0, 0, 0);
                texture.GetTexel(0.5, 0.5, true, texel);

                // Alpha 255 reads back as 1.0 in the sampled texel.
                Assert.Equal(1.0, texel.a, 6);
            }
        }

        [Serializable]
        public class Stranger
        {
            /// <summary>
            /// Static flag set only by the deserialization callback, used to detect whether a
            /// decoder ever built a Stranger.
            /// </summary>
            public static bool Made;

            [System.Runtime.Serialization.OnDeserialized]
            private void Deserialized(System.Runtime.Serialization.StreamingContext context) { Made = true; }
        }

        [Fact]
        public void InfoChunkReadsItsInfoBackAndMakesNoOtherType()
        {
            CygFileInfo info = new CygFileInfo(CygObjectType.Window);
            info.Product = "Acme";
            info.ToolTipImage = new Bitmap(2, 2);
            // Encodes the info into a chunk and decodes it again; the product text and the 2-pixel
            // tooltip width must survive.
            CygFileInfo read = CygFile.DecodeInfoChunk(CygFile.CreateInfoChunk(info));
            Assert.Equal("Acme", read.Product);
            Assert.Equal(2, read.ToolTipImage.Width);

            // the chunk's layout (length, formatter bytes) around another serializable object
            MemoryStream other = new MemoryStream();
            Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Serialize(other, new Stranger());
            MemoryStream content = new MemoryStream();
            BinaryWriter writer = new BinaryWriter(content);
            // BinaryWriter writes the length as a four-byte int, followed by the serialized bytes
            // themselves.
            writer.Write((int)other.Length);
            writer.Write(other.ToArray());
            Assert.Null(CygFile.DecodeInfoChunk(new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_INFO, content.ToArray())));
            // Made staying false shows the OnDeserialized callback never ran, so decoding the
            // foreign payload built no Stranger.
            Assert.False(Stranger.Made);
        }
    }
}
