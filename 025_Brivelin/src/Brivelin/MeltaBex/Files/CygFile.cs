using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using Tao.OpenGl;

using ICSharpCode.SharpZipLib.Zip.Compression;
using ICSharpCode.SharpZipLib.Zip.Compression.Streams;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex.Collections;

using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.SceneGraph;

namespace Brivelin.MeltaBex.Files
{
	/// <summary>
	/// Summary description for CygFile.
	/// </summary>
	public class CygFile
	{
		#region Constants

		// CygGeoHead chunk flags...
		internal const uint CYG_GEO_DROP_FIXED =	(uint) (1U << 0);	// This geometry does not drop...
		internal const uint CYG_GEO_DROP_FLOOR =	(uint) (1U << 1);	// Walls that drop will drop to the floor...
		internal const uint CYG_GEO_DROP_CEILING =	(uint) (1U << 2);	// Walls that drop will drop to the ceiling...
		internal const uint CYG_GEO_DROP_ALL =		(uint) (1U << 3);	// Walls that drop will drop everywhere...

		// CygGeoData chunk flags...
		internal const ushort CYG_GEO_HIDDEN =		(ushort) (1 << 0);	// This geometry is not visible...

		// CygVertEntry flags...
		internal const byte CYG_VERT_QNORMAL1 =		(byte) (1 << 0);	// This vertex has a quad normal for face boundary 1...
		internal const byte CYG_VERT_QNORMAL2 =		(byte) (1 << 1);	// This vertex has a quad normal for face boundary 2...
		internal const byte CYG_VERT_QNORMAL3 =		(byte) (1 << 2);	// This vertex has a quad normal for face boundary 3...

		// CygVert flags (also used for the texpoints)...
		internal const byte CYG_VERT_HUGE1 =		(byte) (1 << 0);		// The first element was written before and is stored as an index...
		internal const byte CYG_VERT_HUGE2 =		(byte) (1 << 1);		// The index of the first element does not fit into a ushort...
		internal const byte CYG_VERT_HUGE3 =		(byte) (1 << 2);		// The second element was written before and is stored as an index...
		internal const byte CYG_VERT_HUGE4 =		(byte) (1 << 3);		// The index of the second element does not fit into a ushort...
		internal const byte CYG_VERT_HUGE5 =		(byte) (1 << 4);		// The third element was written before and is stored as an index...
		internal const byte CYG_VERT_HUGE6 =		(byte) (1 << 5);		// The index of the third element does not fit into a ushort...


		private const ushort NORM_X_SIGN =	0x8000;	// If set, the x component of the normal is stored negatively...
		private const ushort NORM_Y_SIGN =	0x4000;	// If set, the y component of the normal is stored negatively...
		private const ushort NORM_Z_SIGN =	0x2000;	// If set, the z component of the normal is stored negatively...
		private const ushort NORM_X_MASK =	0x1f80;	// Mask for the x component (top 6 bits)...
		private const ushort NORM_Y_MASK =	0x007f;	// Mask for the y component (bottom 7 bits)...

		// Light flags...
		internal const ushort CYG_LIGHT_ENABLED =			(ushort) (1 << 0);	// This light is enabled...
		internal const ushort CYG_LIGHT_HAS_AMBIENT =		(ushort) (1 << 1);	// This light has an ambient contribution to the lighting...
		internal const ushort CYG_LIGHT_HAS_POSITION =		(ushort) (1 << 2);	// This light has a position...
		internal const ushort CYG_LIGHT_HAS_DIRECTION =		(ushort) (1 << 3);	// This light has a direction (for directional ambient lighting)...
		internal const ushort CYG_LIGHT_HAS_DISTANCE =		(ushort) (1 << 4);	// This light has distance attenuation...
		internal const ushort CYG_LIGHT_HAS_CONE =			(ushort) (1 << 5);	// This light has spot lighting...
		internal const ushort CYG_LIGHT_HAS_DISC =			(ushort) (1 << 6);	// This light is a disc light with a radius...
		
		// Material flags...
		internal const ushort CYG_MAT_TWOSIDED =			(ushort) (1 << 0);	// This material is two sided...
		internal const ushort CYG_MAT_HAS_COLOR =			(ushort) (1 << 1);	// This material has a base color...
		internal const ushort CYG_MAT_HAS_SPECULAR =		(ushort) (1 << 2);	// This material has a specular map...
		internal const ushort CYG_MAT_HAS_REFLECTIVE =		(ushort) (1 << 3);	// This material has  reflective color for ray tracing...
		internal const ushort CYG_MAT_HAS_EMISSIVE =		(ushort) (1 << 4);	// This material has a emissive map...
		internal const ushort CYG_MAT_HAS_TRANSPARENCY =	(ushort) (1 << 5);	// This material has transparency...
		internal const ushort CYG_MAT_HAS_TEXTURE =			(ushort) (1 << 6);	// This material has texture...
		internal const ushort CYG_MAT_HAS_REFLECTION_MAP =	(ushort) (1 << 7);	// This material uses the texture map for cube reflection...
		internal const ushort CYG_MAT_HAS_TEXMOD =			(ushort) (1 << 8);	// Whether the texture should modulate with the material diffuse...
		internal const ushort CYG_MAT_HAS_NMAPTEXTURE =		(ushort) (1 << 9);	// This material has a normal map texture...


		#endregion
		#region Utilities

		/// <summary>
		/// Normalize the vector components to ushorts. This function uses a difference
		/// factor that I derived mathematically instead of normalizing the vector. This
		/// function is faster and produces the normal is space...
		/// </summary>
		/// <param name="x">input component...</param>
		/// <param name="y">input component...</param>
		/// <param name="z">input component...</param>
		internal static ushort NormalEncode(double x, double y, double z)
		{
			ushort normal = 0;
			if (x < 0)
			{
				normal |= 0x8000; x = -x;
			}
			if (y < 0)
			{
				normal |= 0x4000; y = -y;
			}
			if (z < 0)
			{
				normal |= 0x2000; z = -z;
			}
			double factor = 126.0 / (x + y + z);
			int i1 = (int) (x * factor);
			int i2 = (int) (y * factor);
			if (i1 >= 64)
			{
				i1 = 127 - i1;
				i2 = 127 - i2;
			}
			normal |= (ushort) (i1 << 7);
			normal |= (ushort) i2;
			return normal;
		}


		/// <summary>
		/// Decodes the vector from a ushort. This function brute forces the normalization
		/// of the decoded normal since its unlikely that the decoded normal will end up
		/// on the hull of the normal space...
		/// </summary>
		/// <param name="normal">input normal...</param>
		/// <param name="x">output x component...</param>
		/// <param name="y">output y component...</param>
		/// <param name="z">output z component...</param>
		internal static void NormalDecode(ushort normal, ref double x, ref double y, ref double z)
		{
			long i1 = (normal & NORM_X_MASK) >> 7;
			long i2 = (normal & NORM_Y_MASK);
			if (i1 + i2 >= 127)
			{
				i1 = 127 - i1;
				i2 = 127 - i2;
			}
			long i3 = 126 - i1 - i2;
			double mag = Math.Sqrt(i1 * i1 + i2 * i2 + i3 * i3);
			x = i1 / mag;
			y = i2 / mag;
			z = i3 / mag;
			if ((normal & NORM_X_SIGN) != 0)
				x = -x;
			if ((normal & NORM_Y_SIGN) != 0)
				y = -y;
			if ((normal & NORM_Z_SIGN) != 0)
				z = -z;
		}


		#endregion
		#region Helpers

		/// <summary>
		/// Finds the specified vector in the passed collection via linear
		/// search. This is necessary since there are duplicates that are
		/// not seen by binary search...
		/// </summary>
		/// <param name="coll">search collection...</param>
		/// <param name="v">vector to find...</param>
		/// <returns>The index of the vector or -1 when not found...</returns>
		internal static int FindVertex(Vector3List coll, Vector3 v)
		{
			for (int i = 0; i < coll.Count; ++i)
			{
				if (coll[i].NearEqual(v))
					return i;
			}
			return -1;
		}


		/// <summary>
		/// Finds the specified vector in the passed collection via linear
		/// search. This is necessary since there are duplicates that are
		/// not seen by binary search...
		/// </summary>
		/// <param name="coll">search collection...</param>
		/// <param name="v">vector to find...</param>
		/// <returns>The index of the vector or -1 when not found...</returns>
		internal static int FindTexcoord(Vector2List coll, Vector2 v)
		{
			for (int i = 0; i < coll.Count; ++i)
			{
				if (Vector2.NearEqual(coll[i], v))
					return i;
			}
			return -1;
		}


		#endregion
		#region Encoders

		/// <summary>
		/// Encodes the geometry header with the counts, bounds, parent transform and drop mode...
		/// </summary>
		/// <param name="theGeometry">geometry to encode...</param>
		/// <param name="cNodes">count of geometry...</param>
		/// <param name="cVisible">count of visible geometry...</param>
		/// <param name="cTriangles">count of triangles in this scene...</param>
		/// <param name="cVertices">count of vertices in this scene...</param>
		/// <param name="sName">name of this scene...</param>
		/// <param name="theGuid">guid of this scene...</param>
		/// <returns>null or the generated chunk...</returns>
		internal static FileChunk CreateGeoHeadChunk(ISceneNodeList theGeometry, int cNodes, int cVisible, int cTriangles, int cVertices, string sName, Guid theGuid)
		{
			FileChunk theChunk = null;
			try
			{
				// Allocate a chunk...
				theChunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_GEOHEAD);
				BinaryWriter bw = theChunk.OpenWrite();


				// Write the guid...
				bw.Write(theGuid.ToByteArray());

				// Write the name...
				bw.Write(sName);


				// CygESPadding here for genealogy...
				bw.Write((uint) 0);

				// Write the crap...
				bw.Write((UInt16) cTriangles);
				bw.Write((UInt16) cVertices);
				bw.Write((UInt16) cNodes);
				bw.Write((UInt16) cVisible);

				IBounds bndBounds = new BoundingBox();
				foreach (ISceneNode node in theGeometry)
					bndBounds.AddBounds(node.WorldBounds);
				Vector3 min = bndBounds.BoxMin;
				Vector3 max = bndBounds.BoxMax;
				bw.Write(min.x);
				bw.Write(min.y);
				bw.Write(min.z);
				bw.Write(max.x);
				bw.Write(max.y);
				bw.Write(max.z);

				Transform3D parent;
				if (theGeometry.Count == 1)
				{
					if (theGeometry[0].Parent != null)
						parent = theGeometry[0].Parent.WorldTransform;
					else
					{
						parent = new Transform3D();
						parent.Reset();
					}
				}
				else
				{
					parent = new Transform3D();
					parent.Reset();
				}


				// Get the transformation matrix from the parent (if there is one)...
				Matrix4 pm = parent.Matrix;
				for (int i = 0; i < 16; ++i)
					bw.Write(pm[i]);

				// Write drop height...
				bw.Write(theGeometry[0].DefaultZ);

				// Write drop and shadow flags...
				uint nFlags = 0;
				if (theGeometry[0].DropMode == DropMode.Fixed)
					nFlags |= CYG_GEO_DROP_FIXED;
				else if (theGeometry[0].DropMode == DropMode.Floor)
					nFlags |= CYG_GEO_DROP_FLOOR;
				else if (theGeometry[0].DropMode == DropMode.Ceiling)
					nFlags |= CYG_GEO_DROP_CEILING;
				else if (theGeometry[0].DropMode == DropMode.All)
					nFlags |= CYG_GEO_DROP_ALL;
				bw.Write(nFlags);

				// Close the chunk...
				theChunk.Close();

				// Save off...
				return theChunk;
			}
			catch
			{
				// Free it if necessary...
				if (theChunk != null)
				{
					theChunk.Close();
					theChunk.Dispose();
				}
				theChunk = null;

				// A terrible death...
				return null;
			}
		}

		internal static FileChunk CreateGeoDataChunk(ISceneNode geom)
		{
			FileChunk theChunk = null;
			try
			{
				// Allocate a chunk...
				theChunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_GEODATA);
				BinaryWriter bw = theChunk.OpenWrite();

				// Get the beginning offset...
				long off0 = bw.BaseStream.Position;

				// CygESPadding here so we can update the checksum later...
				bw.Write((ushort) 0);

				// Write the Name of this node...
				bw.Write(geom.NameGUID.ToByteArray());
				bw.Write(geom.Name);

				// Write the guid...
				bw.Write(geom.GUID.ToByteArray());

				// Write the name of the factory originating this node...
				bw.Write(geom.Factory.Name);

				// Write the local transformation matrix...
				Matrix4 m = geom.LocalTransform.Matrix;
				for (int i = 0; i < 16; ++i)
					bw.Write(m[i]);

				// Write the material...
				if (geom.Material != null)
					bw.Write(geom.Material.GUID.ToByteArray());
				else
					bw.Write(Guid.Empty.ToByteArray());


				// Get the display list...
				IDisplayList displayList = geom.DisplayList;

				// Write the displaylist...
				if (displayList != null)
					bw.Write((uint) displayList.FaceCount);
				else
					bw.Write((uint) 0);


				// Write the flags...
				ushort flags = 0;
				if (geom.Visible == false)
					flags |= CYG_GEO_HIDDEN;
				bw.Write(flags);
				

				// Write the parent guid...
				if (geom.Parent != null)
					bw.Write(geom.Parent.GUID.ToByteArray());
				else
					bw.Write(Guid.Empty.ToByteArray());


				// Write chunk data...
				long off1 = bw.BaseStream.Position;
				bw.Write((ushort) 0);
				int length = geom.WriteChunk(bw.BaseStream);
				if (length > 0)
				{
					bw.BaseStream.Position = off1;
					bw.Write((ushort) length);
					bw.BaseStream.Position += length;
				}


				// Unwind and patch up the checksum...
				off1 = bw.BaseStream.Position;
				bw.BaseStream.Position = off0;
				bw.Write((ushort) off1);
				bw.BaseStream.Position = off1;


				// Now write the actual geometry stuff...
				if (displayList != null)
				{
					// Allocate the vectors...
					Vector3List vertices = new Vector3List();
					Vector2List texcoords = new Vector2List();

					// Stream it for awhile...
					MemoryStream ms = new MemoryStream();
					Deflater def = new Deflater(Deflater.BEST_COMPRESSION);
					DeflaterOutputStream dos = new DeflaterOutputStream(ms, def);
					BinaryWriter vs = new BinaryWriter(dos, Encoding.Default);

					Vector3 v1 = new Vector3();
					Vector3 v2 = new Vector3();
					Vector3 v3 = new Vector3();
					Vector3 n1 = new Vector3();
					Vector3 n2 = new Vector3();
					Vector3 n3 = new Vector3();
					Vector3 n4 = new Vector3();
					Vector2 t1 = new Vector2();
					Vector2 t2 = new Vector2();
					Vector2 t3 = new Vector2();

					int i, j;

					// Create all the unique vertices and texcoords...
					for (i = 0; i < displayList.Vertices.Count; ++i)
					{
						// Get the vertex and texcoord...
						displayList.GetVertex(i, v1);
						displayList.GetTexcoord(i, t1);

						if (vertices.Count > 0)
						{
							j = vertices.BinarySearch(v1, v1);
							if (j < 0)
							{
								if (~j == vertices.Count)
									vertices.Add(v1.Clone() as Vector3);
								else
									vertices.Insert(~j, v1.Clone() as Vector3);
							}
						}
						else
							vertices.Add(v1.Clone() as Vector3);

						if (texcoords.Count > 0)
						{
							j = texcoords.BinarySearch(t1, t1);
							if (j < 0)
							{
								if (~j == texcoords.Count)
									texcoords.Add(t1.Clone() as Vector2);
								else
									texcoords.Insert(~j, t1.Clone() as Vector2);
							}
						}
						else
							texcoords.Add(t1.Clone() as Vector2);
					}

					// Create the index array...
					int nVert = 0;
					int nText = 0;

					int maxSize = displayList.FaceCount * 3;
					int[] indexv = new int[maxSize];
					int[] indext = new int[maxSize];
					for (i = 0; i < indexv.Length; ++i)
					{
						indexv[i] = -1;
						indext[i] = -1;
					}

					// Stream the faces...
					for (i = 0; i < displayList.FaceCount; ++i)
					{
						int k1 = 0;
						int k2 = 0;
						int k3 = 0;
						displayList.GetFace(i, ref k1, ref k2, ref k3);

						displayList.GetVertex(k1, v1);
						displayList.GetVertex(k2, v2);
						displayList.GetVertex(k3, v3);

						displayList.GetNormal(k1, n1);
						displayList.GetNormal(k2, n2);
						displayList.GetNormal(k3, n3);

						displayList.GetTexcoord(k1, t1);
						displayList.GetTexcoord(k2, t2);
						displayList.GetTexcoord(k3, t3);

						n4.CopyValuesFrom(displayList.FaceNormals[i]);

						// Compress all the normals...
						ushort wFaceNormal = CygFile.NormalEncode(n4.x, n4.y, n4.z);
						ushort wNormal1 = CygFile.NormalEncode(n1.x, n1.y, n1.z);
						ushort wNormal2 = CygFile.NormalEncode(n2.x, n2.y, n2.z);
						ushort wNormal3 = CygFile.NormalEncode(n3.x, n3.y, n3.z);

						// If no normals are combined then everything matches the face normals...
						byte cNormalFlags = 0;
						if (wNormal1 != wFaceNormal)
							cNormalFlags |= CYG_VERT_QNORMAL1;
						if (wNormal2 != wFaceNormal)
							cNormalFlags |= CYG_VERT_QNORMAL2;
						if (wNormal3 != wFaceNormal)
							cNormalFlags |= CYG_VERT_QNORMAL3;
							

						// Find the vertices...
						int i1 = vertices.BinarySearch(v1, v1);
						if (i1 < 0)
							i1 = FindVertex(vertices, v1);
						if (i1 < 0)
							i1 = vertices.Add(v1);

						int i2 = vertices.BinarySearch(v2, v2);
						if (i2 < 0)
							i2 = FindVertex(vertices, v2);
						if (i2 < 0)
							i2 = vertices.Add(v2);

						int i3 = vertices.BinarySearch(v3, v3);
						if (i3 < 0)
							i3 = FindVertex(vertices, v3);
						if (i3 < 0)
							i3 = vertices.Add(v3);


						// Generate the vertex flags...
						byte cFlags = 0;
						if (indexv[i1] >= 0)
							cFlags |= CYG_VERT_HUGE1;
						if (indexv[i1] >= 65536)
							cFlags |= CYG_VERT_HUGE2;

						if (indexv[i2] >= 0)
							cFlags |= CYG_VERT_HUGE3;
						if (indexv[i2] >= 65536)
							cFlags |= CYG_VERT_HUGE4;

						if (indexv[i3] >= 0)
							cFlags |= CYG_VERT_HUGE5;
						if (indexv[i3] >= 65536)
							cFlags |= CYG_VERT_HUGE6;

						// Find the texcoords...
						int i4 = texcoords.BinarySearch(t1, t1);
						if (i4 < 0)
							i4 = FindTexcoord(texcoords, t1);
						if (i4 < 0)
							i4 = texcoords.Add(t1);

						int i5 = texcoords.BinarySearch(t2, t2);
						if (i5 < 0)
							i5 = FindTexcoord(texcoords, t2);
						if (i5 < 0)
							i5 = texcoords.Add(t2);

						int i6 = texcoords.BinarySearch(t3, t3);
						if (i6 < 0)
							i6 = FindTexcoord(texcoords, t3);
						if (i6 < 0)
							i6 = texcoords.Add(t3);


						// Generate the texpoint flags...
						byte cPointFlags = 0;
						if (indext[i4] >= 0)
							cPointFlags |= CYG_VERT_HUGE1;
						if (indext[i4] >= 65536)
							cPointFlags |= CYG_VERT_HUGE2;

						if (indext[i5] >= 0)
							cPointFlags |= CYG_VERT_HUGE3;
						if (indext[i5] >= 65536)
							cPointFlags |= CYG_VERT_HUGE4;

						if (indext[i6] >= 0)
							cPointFlags |= CYG_VERT_HUGE5;
						if (indext[i6] >= 65536)
							cPointFlags |= CYG_VERT_HUGE6;


						// Write the triangle normal flags...
						vs.Write((byte) cNormalFlags);

						// Write the vertex flags...
						vs.Write((byte) cFlags);


						// Write the first vertex...
						if ((cFlags & CYG_VERT_HUGE1) != 0)
						{
							if ((cFlags & CYG_VERT_HUGE2) != 0)
								vs.Write((uint) indexv[i1]); // >= 65,536...
							else
								vs.Write((ushort) indexv[i1]); // < 65,536...
						}
						else
						{
							vs.Write((double) v1.x);
							vs.Write((double) v1.y);
							vs.Write((double) v1.z);
							indexv[i1] = nVert++;
						}

						// Write the second vertex...
						if ((cFlags & CYG_VERT_HUGE3) != 0)
						{
							if ((cFlags & CYG_VERT_HUGE4) != 0)
								vs.Write((uint) indexv[i2]); // >= 65,536...
							else
								vs.Write((ushort) indexv[i2]); // < 65,536...
						}
						else
						{
							vs.Write((double) v2.x);
							vs.Write((double) v2.y);
							vs.Write((double) v2.z);
							indexv[i2] = nVert++;
						}

						// Write the third vertex...
						if ((cFlags & CYG_VERT_HUGE5) != 0)
						{
							if ((cFlags & CYG_VERT_HUGE6) != 0)
								vs.Write((uint) indexv[i3]); // >= 65,536...
							else
								vs.Write((ushort) indexv[i3]); // < 65,536...
						}
						else
						{
							vs.Write((double) v3.x);
							vs.Write((double) v3.y);
							vs.Write((double) v3.z);
							indexv[i3] = nVert++;
						}


						// Output the combined normal flag...
						if ((cNormalFlags & CYG_VERT_QNORMAL1) != 0)
							vs.Write(wNormal1);

						// Output the combined normal flag...
						if ((cNormalFlags & CYG_VERT_QNORMAL2) != 0)
							vs.Write(wNormal2);

						// Output the combined normal flag...
						if ((cNormalFlags & CYG_VERT_QNORMAL3) != 0)
							vs.Write(wNormal3);


						// Output the texpoint flags...
						vs.Write((byte) cPointFlags);


						// Output the first texpoint...
						if ((cPointFlags & CYG_VERT_HUGE1) != 0)
						{
							if ((cPointFlags & CYG_VERT_HUGE2) != 0)
								vs.Write((uint) (indext[i4]));
							else
								vs.Write((ushort) (indext[i4]));
						}
						else
						{
							vs.Write((double) t1.x);
							vs.Write((double) t1.y);
							indext[i4] = nText++;
						}

						// Output the second texpoint...
						if ((cPointFlags & CYG_VERT_HUGE3) != 0)
						{
							if ((cPointFlags & CYG_VERT_HUGE4) != 0)
								vs.Write((uint) (indext[i5]));
							else
								vs.Write((ushort) (indext[i5]));
						}
						else
						{
							vs.Write((double) t2.x);
							vs.Write((double) t2.y);
							indext[i5] = nText++;
						}

						// Output the third texpoint...
						if ((cPointFlags & CYG_VERT_HUGE5) != 0)
						{
							if ((cPointFlags & CYG_VERT_HUGE6) != 0)
								vs.Write((uint) (indext[i6]));
							else
								vs.Write((ushort) (indext[i6]));
						}
						else
						{
							vs.Write((double) t3.x);
							vs.Write((double) t3.y);
							indext[i6] = nText++;
						}
					}

					// Close the deflater...
					dos.Finish();
					dos.Flush();
					bw.Write(ms.GetBuffer(), 0, (int) dos.Length);
					dos.Close();
					ms.Close();
				}

				// Close the chunk...
				theChunk.Close();

				// Save off...
				return theChunk;
			}
			catch
			{
				// Free it if necessary...
				if (theChunk != null)
				{
					theChunk.Close();
					theChunk.Dispose();
				}
				theChunk = null;

				// A terrible death...
				return null;
			}
        }


        #endregion
        #region Decoders

        /// <summary>
		/// Decodes a geometry chunk and gives you back the generated node. Note that the
		/// returned geometry will have a zero reference count so its up to the caller
		/// to care for it...
		/// </summary>
		/// <param name="theChunk">the chunk to decode...</param>
		/// <param name="objID">the object guid...</param>
		/// <param name="parentID">the parent guid...</param>
		/// <param name="stringID">the name guid...</param>
		/// <param name="matID">the material guid...</param>
		/// <param name="loadGuid">whether to load the chunked guids...</param>
		/// <returns>the new object node</returns>
		internal static ISceneNode DecodeGeoDataChunk(FileChunk theChunk, out Guid objID, out Guid parentID, out Guid stringID, out Guid matID, bool loadGuid)
		{
			ISceneNode geom = null;

			objID = Guid.Empty;
			parentID = Guid.Empty;
			stringID = Guid.Empty;
			matID = Guid.Empty;
			try
			{
				BinaryReader br = theChunk.OpenRead();
				try
				{
					// CygESPadding...
					uint checksum = br.ReadUInt16();

					// Read the name guid and the name of the object...
					stringID = new Guid(br.ReadBytes(16));
					string name = br.ReadString();

					objID = new Guid(br.ReadBytes(16));

					// Read the name of the factory originating this node...
					string factory = br.ReadString();


					// Fetch the local transformation matrix early...
					Matrix4 m = new Matrix4();
					for (int i = 0; i < 16; ++i)
						m[i] = br.ReadDouble();

					// Read the material...
					matID = new Guid(br.ReadBytes(16));

					// Read the display list indices...
					uint displaylist = br.ReadUInt32();


					// Create a geometry node with the factory name...
					geom = SceneManager.CreateSceneNode(factory);
					if (geom == null)
					{
						if (displaylist == 0)
							geom = SceneManager.CreateGroupNode();
						else
							geom = SceneManager.CreateGeometryNode();
						if (geom == null)
							throw new Exception();
					}

					// Nodes without a display list carry no material...
					if (geom.DisplayList == null)
						matID = Guid.Empty;

					geom.LocalTransform.Reset();
					geom.LocalTransform.Transform(m);

					// Fetch the geometry flags...
					ushort nFlags = br.ReadUInt16();
					if ((nFlags & CYG_GEO_HIDDEN) != 0)
						geom.Visible = false;


					// Read the parent id...
					parentID = new Guid(br.ReadBytes(16));

					// Find out if there is more...
					uint cbLeft = br.ReadUInt16();
					if (cbLeft != 0)
						geom.ReadChunk(br.BaseStream, (int) cbLeft);


					// Read the geometry...
					br.BaseStream.Position = checksum;
					long cbGeom = br.BaseStream.Length - checksum;

					if (cbGeom < 0)
						throw new Exception();

					if (cbGeom > 0)
					{
						IGeometryNode geoNode = (IGeometryNode) geom;

						// Allocate the vectors...
						Vector3List vertices = new Vector3List();
						Vector2List texcoords = new Vector2List();

						// Allocate a buffer and inflate it...
						byte[] b = br.ReadBytes((int) cbGeom);
						MemoryStream ms = new MemoryStream(b, false);
						Inflater inf = new Inflater(false);
						InflaterInputStream iis = new InflaterInputStream(ms, inf, (int) cbGeom);

						// Structure it...
						BinaryReader ds = new BinaryReader(iis, Encoding.Default);

						// Read the geometry...
						for (int i = 0; i < displaylist; ++i)
						{
							Vector3 v1 = new Vector3();
							Vector3 v2 = new Vector3();
							Vector3 v3 = new Vector3();
							Vector3 n1 = new Vector3();
							Vector3 n2 = new Vector3();
							Vector3 n3 = new Vector3();
							Vector3 n4 = new Vector3();
							Vector2 t1 = new Vector2();
							Vector2 t2 = new Vector2();
							Vector2 t3 = new Vector2();

							// Get the two flags...
							byte cNormalFlags = ds.ReadByte();
							byte cFlags = ds.ReadByte();

							// Read the vertices...
							if ((cFlags & 0x03) != 0)
							{
								// Find the vertex index...
								uint index;
								if ((cFlags & 0x02) != 0)
									index = ds.ReadUInt32();
								else
									index = ds.ReadUInt16();

								// Decode the vertex...
								v1.CopyValuesFrom(vertices[(int) index]);
							}
							else
							{
								// Read the vertex...
								v1.x = ds.ReadDouble();
								v1.y = ds.ReadDouble();
								v1.z = ds.ReadDouble();

								// Save it off...
								vertices.Add(v1);
							}

							// Read the vertices...
							if ((cFlags & 0x0C) != 0)
							{
								// Find the vertex index...
								uint index;
								if ((cFlags & 0x08) != 0)
									index = ds.ReadUInt32();
								else
									index = ds.ReadUInt16();

								// Decode the vertex...
								v2.CopyValuesFrom(vertices[(int) index]);
							}
							else
							{
								// Read the vertex...
								v2.x = ds.ReadDouble();
								v2.y = ds.ReadDouble();
								v2.z = ds.ReadDouble();

								// Save it off...
								vertices.Add(v2);
							}

							// Read the vertices...
							if ((cFlags & 0x30) != 0)
							{
								// Find the vertex index...
								uint index;
								if ((cFlags & 0x20) != 0)
									index = ds.ReadUInt32();
								else
									index = ds.ReadUInt16();

								// Decode the vertex...
								v3.CopyValuesFrom(vertices[(int) index]);
							}
							else
							{
								// Read the vertex...
								v3.x = ds.ReadDouble();
								v3.y = ds.ReadDouble();
								v3.z = ds.ReadDouble();

								// Save it off...
								vertices.Add(v3);
							}


							// Calculate the normal...
							n3.x = v2.x - v1.x;
							n3.y = v2.y - v1.y;
							n3.z = v2.z - v1.z;

							n4.x = v3.x - v1.x;
							n4.y = v3.y - v1.y;
							n4.z = v3.z - v1.z;

							n1.x = n3.y * n4.z - n4.y * n3.z;
							n1.y = n3.z * n4.x - n4.z * n3.x;
							n1.z = n3.x * n4.y - n4.x * n3.y;

							// Some extremely degenerate vertices slipped through this encoding and now
							// erroniously have a normal which is all zeros. In this case normalizing the
							// normal will cause a div by zero, so just set it to up...
							if (n1.Normalize() < double.Epsilon)
								n1.y = 1;

							n3 = new Vector3();
							n4 = new Vector3();


							// Decode the normal one...
							if ((cNormalFlags & CYG_VERT_QNORMAL1) != 0)
								CygFile.NormalDecode(ds.ReadUInt16(), ref n2.x, ref n2.y, ref n2.z);
							else
								n2 = n1;

							// Decode the normal two...
							if ((cNormalFlags & CYG_VERT_QNORMAL2) != 0)
								CygFile.NormalDecode(ds.ReadUInt16(), ref n3.x, ref n3.y, ref n3.z);
							else
								n3 = n1;

							// Decode the normal three...
							if ((cNormalFlags & CYG_VERT_QNORMAL3) != 0)
								CygFile.NormalDecode(ds.ReadUInt16(), ref n4.x, ref n4.y, ref n4.z);
							else
								n4 = n1;


							// Read the texpoints...
							byte cPointFlags = ds.ReadByte();
							if ((cPointFlags & 0x03) != 0)
							{
								// Find the texpoint index...
								uint index;
								if ((cPointFlags & 0x02) != 0)
									index = ds.ReadUInt32();
								else
									index = ds.ReadUInt16();

								// Decode the texpoint...
								t1.CopyValuesFrom(texcoords[(int) index]);
							}
							else
							{
								// Read the texpoint...
								t1.x = ds.ReadDouble();
								t1.y = ds.ReadDouble();

								// Save it off...
								texcoords.Add(t1);
							}

							// Read the texpoints...
							if ((cPointFlags & 0x0C) != 0)
							{
								// Find the texpoint index...
								uint index;
								if ((cPointFlags & 0x08) != 0)
									index = ds.ReadUInt32();
								else
									index = ds.ReadUInt16();

								// Decode the texpoint...
								t2.CopyValuesFrom(texcoords[(int) index]);
							}
							else
							{
								// Read the texpoint...
								t2.x = ds.ReadDouble();
								t2.y = ds.ReadDouble();

								// Save it off...
								texcoords.Add(t2);
							}

							// Read the texpoints...
							if ((cPointFlags & 0x30) != 0)
							{
								// Find the texpoint index...
								uint index;
								if ((cPointFlags & 0x20) != 0)
									index = ds.ReadUInt32();
								else
									index = ds.ReadUInt16();

								// Decode the texpoint...
								t3.CopyValuesFrom(texcoords[(int) index]);
							}
							else
							{
								// Read the texpoint...
								t3.x = ds.ReadDouble();
								t3.y = ds.ReadDouble();

								// Save it off...
								texcoords.Add(t3);
							}


							// Add the vertices...
							geoNode.AddVertex(v1, n2, t1);
							geoNode.AddVertex(v2, n3, t2);
							geoNode.AddVertex(v3, n4, t3);
							geoNode.AddFace();
						}
					}
				}
				finally
				{
					// Close the chunk...
					theChunk.Close();
				}

				// When loading the guids we set it here in case we failed...
				if (loadGuid)
					geom.GUID = objID;

				// Give him to the caller...
				return geom;
			}
			catch
			{
				// Destroy it if there...
				if (geom != null)
					SceneManager.DisposeSceneNode(geom);

				// Bad news...
				return null;
			}
		}


        #endregion
        #region Helpers

        /// <summary>
        /// Creates a chunk that embeds the specific snappointes into the file...
        /// </summary>
        /// <param name="geoms">subhierarchy of geometry nodes...</param>
        /// <param name="lights">subhierarchy of light nodes...</param>
        /// <returns>the created chunk or null</returns>
        internal static FileChunk CreateSnapPointChunk(SceneNodeList geoms, SceneNodeList lights)
		{
			int count = 0;

			// Count the snappoints...
			foreach (ISceneNode node in geoms)
			{
				if (node.HasSnapPoints)
					count += node.SnapPoints.Count;
			}
			foreach (ISceneNode node in lights)
			{
				if (node.HasSnapPoints)
					count += node.SnapPoints.Count;
			}

			// Do we actually have any snappoints...
			if (count == 0)
				return null;


			// Allocate a chunk...
			FileChunk theChunk = null;
			try
			{
				theChunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_SNAPPOINTS);
				BinaryWriter bw = theChunk.OpenWrite();


				// Write the snappoints of the geometry...
				foreach (ISceneNode node in geoms)
				{
					if (node.HasSnapPoints)
					{
						bw.Write(node.GUID.ToByteArray());
						bw.Write((uint) node.SnapPoints.Count);
						foreach (Vector3 v in node.SnapPoints)
						{
							bw.Write(v.x);
							bw.Write(v.y);
							bw.Write(v.z);
						}
					}
				}


                // Write the snappoints of the lights...
                foreach (ISceneNode node in lights)
                {
                    if (node.HasSnapPoints)
                    {
                        bw.Write(node.GUID.ToByteArray());
                        bw.Write((uint)node.SnapPoints.Count);
                        foreach (Vector3 v in node.SnapPoints)
                        {
                            bw.Write(v.x);
                            bw.Write(v.y);
                            bw.Write(v.z);
                        }
                    }
                }


                // Close the chunk...
                theChunk.Close();

				// Save off...
				return theChunk;
			}
			catch
			{
				// Free it if necessary...
				if (theChunk != null)
				{
					theChunk.Close();
					theChunk.Dispose();
				}
				theChunk = null;

				// A terrible death...
				return null;
			}
		}


		internal static Vector3List[] DecodeSnapPointChunk(FileChunk theChunk, int count, out Guid[] theNodes)
		{
			theNodes = null;

			if (theChunk.ChunkData == null || theChunk.ChunkData.Length == 0)
				return null;

			try
			{
				Vector3List[] theSnaps = new Vector3List[count];
				theNodes = new Guid[count];

				for (int i = 0; i < count; ++i)
				{
					theSnaps[i] = null;
					theNodes[i] = Guid.Empty;
				}


				// Get the reader...
				BinaryReader br = theChunk.OpenRead();
				try
				{
					// Read it in...
					int n = 0;
					while (br.BaseStream.Position < br.BaseStream.Length)
					{
						// First the guid of the node...
						theNodes[n] = new Guid(br.ReadBytes(16));

						// Allocate some space...
						theSnaps[n] = new Vector3List();

						// Now decode the points...
						uint cPoints = br.ReadUInt32();
						for (int i = 0; i < cPoints; ++i)
						{
							Vector3 v = new Vector3();
							v.x = br.ReadDouble();
							v.y = br.ReadDouble();
							v.z = br.ReadDouble();

							theSnaps[n].Add(v);
						}

						// Increment...
						++n;
					}
				}
				finally
				{
					// Close the chunk...
					theChunk.Close();
				}

				// Save off...
				return theSnaps;
			}
			catch
			{
				// A terrible death...
				theNodes = null;
				return null;
			}
		}


        #endregion
        #region Light Encoders

        public static FileChunk CreateLightChunk(ILightNode lt)
        {
            FileChunk theChunk = null;
            try
            {
                // Allocate a chunk...
                theChunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_LIGHT);
                BinaryWriter bw = theChunk.OpenWrite();


                // Write the guid...
                bw.Write(lt.GUID.ToByteArray());

                // Write the name of the instantiator of this node...
                bw.Write(lt.Factory.Name);

                // Write the name of the object...
                bw.Write(lt.NameGUID.ToByteArray());
                bw.Write(lt.Name);


                // Get the local transformation matrix...
                Matrix4 m = lt.LocalTransform.Matrix;
                for (int i = 0; i < 16; ++i)
                    bw.Write(m[i]);


                // Encode the light flags...
                ushort cFlags = 0;
                if (lt.Enabled == true)
                    cFlags |= CYG_LIGHT_ENABLED;
                if (lt.HasAmbient == true)
                    cFlags |= CYG_LIGHT_HAS_AMBIENT;
                if (lt.HasPosition == true)
                    cFlags |= CYG_LIGHT_HAS_POSITION;
                if (lt.HasDirection == true)
                    cFlags |= CYG_LIGHT_HAS_DIRECTION;
                if (lt.HasDistanceAttenuation == true)
                    cFlags |= CYG_LIGHT_HAS_DISTANCE;
                if (lt.HasCone == true)
                    cFlags |= CYG_LIGHT_HAS_CONE;
                if ((lt.HasPosition == true || lt.HasDirection == true)
                    && (lt.Radius > 0.01 || lt.ShadowSamples != 1))
                    cFlags |= CYG_LIGHT_HAS_DISC;



                // Write the basic light specification...
                bw.Write(cFlags);


                // Write the light colors...
                bw.Write((byte) (lt.LightColor.r * 0xFF));
                bw.Write((byte) (lt.LightColor.g * 0xFF));
                bw.Write((byte) (lt.LightColor.b * 0xFF));
                bw.Write((byte) (lt.Intensity * 0xFF));
                bw.Write((byte) (lt.AmbientIntensity * 0xFF));
                bw.Write((double) lt.Power);


                // Write the location of the light...
                bw.Write((double) lt.Position.x);
                bw.Write((double) lt.Position.y);
                bw.Write((double) lt.Position.z);

                // Write the direction of the light...
                bw.Write((double) lt.Direction.x);
                bw.Write((double) lt.Direction.y);
                bw.Write((double) lt.Direction.z);


                // Write the cutoff angle and exponent...
                bw.Write((double) Util.RadiansToDegrees(lt.CutoffAngle));
                bw.Write((double) lt.CutoffExponent);


                // Write the attenuation...
                bw.Write((double) lt.ConstantAttenuation);
                bw.Write((double) lt.LinearAttenuation);
                bw.Write((double) lt.QuadraticAttenuation);


                // Write the parent guid...
                if (lt.Parent != null)
                    bw.Write(lt.Parent.GUID.ToByteArray());
                else
                    bw.Write(Guid.Empty.ToByteArray());


                // Embed what else may need to be saved off...
                long off1 = bw.BaseStream.Position;
                bw.Write((ushort) 0);
                int length = lt.WriteChunk(bw.BaseStream);
                if (length > 0)
                {
                    bw.BaseStream.Position = off1;
                    bw.Write((ushort) length);
                    bw.BaseStream.Position += length;
                }


                // Encode a disc light...
                if ((cFlags & CYG_LIGHT_HAS_DISC) != 0)
                {
                    bw.Write((float) lt.Radius);
                    bw.Write((uint) lt.ShadowSamples);
                    bw.Write((bool) lt.CastsSmoothShadows);
                }


                // Close the chunk...
                theChunk.Close();

                // Save off...
                return theChunk;
            }
            catch
            {
                // Free it if necessary...
                if (theChunk != null)
                {
                    theChunk.Close();
                    theChunk.Dispose();
                }
                theChunk = null;

                // A terrible death...
                return null;
            }
        }


        #endregion
        #region Light Decoders

        public static ILightNode DecodeLightChunk(FileChunk theChunk, out Guid objID, out Guid nameID, out Guid parentID, bool loadGuid)
        {
            ILightNode theLight = null;

            objID = Guid.Empty;
            nameID = Guid.Empty;
            parentID = Guid.Empty;
            try
            {
                BinaryReader br = theChunk.OpenRead();
                try
                {
                    // Read the guid...
                    objID = new Guid(br.ReadBytes(16));

                    // Read the name of the instantiator of this node...
                    theLight = (ILightNode) SceneManager.CreateSceneNode(br.ReadString());
                    if (theLight == null)
                        theLight = (ILightNode) SceneManager.CreateSceneNode("SceneGraph.Lights.LightNode");
                    if (theLight == null)
                        throw new Exception();


                    // Read the name of the object...
                    nameID = new Guid(br.ReadBytes(16));
                    theLight.Name = br.ReadString();


                    // Get the local transformation matrix...
                    Matrix4 m = new Matrix4();
                    for (int i = 0; i < 16; ++i)
                        m[i] = br.ReadDouble();
                    theLight.LocalTransform.Reset();
                    theLight.LocalTransform.Transform(m);


                    // Decode the light flags...
                    uint cFlags = br.ReadUInt16();


                    // Read in if this light is enabled...
                    theLight.Enabled = ((cFlags & CYG_LIGHT_ENABLED) != 0);


                    // Decode the lights colors...
                    Color4 c = new Color4();
                    c.r = br.ReadByte() / 255d;
                    c.g = br.ReadByte() / 255d;
                    c.b = br.ReadByte() / 255d;
                    c.a = 0;
                    theLight.LightColor = c;
                    theLight.Intensity = br.ReadByte() / 255d;
                    double amb = br.ReadByte() / 255d;
                    if ((cFlags & CYG_LIGHT_HAS_AMBIENT) != 0)
                        theLight.AmbientIntensity = amb;
                    theLight.Power = br.ReadDouble();


                    // Read the location of the light...
                    Vector3 v = new Vector3();
                    v.x = br.ReadDouble();
                    v.y = br.ReadDouble();
                    v.z = br.ReadDouble();
                    if ((cFlags & CYG_LIGHT_HAS_POSITION) != 0)
                        theLight.Position = v;

                    // Read the direction of the light...
                    Vector3 d = new Vector3();
                    d.x = br.ReadDouble();
                    d.y = br.ReadDouble();
                    d.z = br.ReadDouble();
                    if ((cFlags & CYG_LIGHT_HAS_DIRECTION) != 0)
                        theLight.Direction = d;


                    // Read the cutoff angle and exponent...
                    double angle = br.ReadDouble();
                    double expo = br.ReadDouble();
                    if ((cFlags & CYG_LIGHT_HAS_CONE) != 0)
                    {
                        theLight.CutoffAngle = Util.DegreesToRadians(angle);
                        theLight.CutoffExponent = expo;
                    }

                    // Read the attenuation...
                    double a1 = br.ReadDouble();
                    double a2 = br.ReadDouble();
                    double a3 = br.ReadDouble();
                    if ((cFlags & CYG_LIGHT_HAS_DISTANCE) != 0)
                    {
                        theLight.ConstantAttenuation = a1;
                        theLight.LinearAttenuation = a2;
                        theLight.QuadraticAttenuation = a3;
                    }


                    // Read the parent id...
                    parentID = new Guid(br.ReadBytes(16));

                    // Find out if there is more...
                    uint cbLeft = br.ReadUInt16();
                    if (cbLeft != 0)
                        theLight.ReadChunk(br.BaseStream, (int) cbLeft);


                    // Decode the disc light...
                    if ((cFlags & CYG_LIGHT_HAS_DISC) != 0)
                    {
                        theLight.Radius = br.ReadSingle();
                        theLight.ShadowSamples = (int) br.ReadUInt32();
                        theLight.CastsSmoothShadows = br.ReadBoolean();
                    }
                }
                finally
                {
                    // Close the chunk...
                    theChunk.Close();
                }


                // When loading the guids we set it here in case we failed...
                if (loadGuid)
                    theLight.GUID = objID;

                // Give him to the caller...
                return theLight;
            }
            catch
            {
                // Destroy it if there...
                if (theLight != null)
                    SceneManager.DisposeSceneNode(theLight);

                // Bad news...
                nameID = Guid.Empty;
                parentID = Guid.Empty;
                return null;
            }
        }


        #endregion
        #region Material Encoders

        public static FileChunk CreateMaterialChunk(IMaterial mat)
        {
            FileChunk theChunk = null;
            try
            {
                // Allocate a chunk...
                theChunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_MATERIAL);
                BinaryWriter bw = theChunk.OpenWrite();


                // Write the guid...
                bw.Write(mat.GUID.ToByteArray());

                // Write the name of the instantiator of this node...
                bw.Write(mat.Factory.Name);

                // Write the name of the object...
                bw.Write(mat.NameGUID.ToByteArray());
                bw.Write(mat.Name);


                // Encode the flags for this material...
                ushort cFlags = 0;
                if (mat.TwoSided == true)
                    cFlags |= CYG_MAT_TWOSIDED;
                if (mat.HasColor == true)
                    cFlags |= CYG_MAT_HAS_COLOR;
                if (mat.HasSpecular == true)
                    cFlags |= CYG_MAT_HAS_SPECULAR;
                if (mat.IsReflective == true)
                    cFlags |= CYG_MAT_HAS_REFLECTIVE;
                if (mat.HasEmissive == true)
                    cFlags |= CYG_MAT_HAS_EMISSIVE;
                if (mat.HasTransparency == true)
                    cFlags |= CYG_MAT_HAS_TRANSPARENCY;
                if (mat.HasTexture == true)
					if (mat.BaseTexture != null)
						cFlags |= CYG_MAT_HAS_TEXTURE;
                if (mat.ReflectionMap == true)
                    cFlags |= CYG_MAT_HAS_REFLECTION_MAP;
				if (mat.TextureModulation == true)
					cFlags |= CYG_MAT_HAS_TEXMOD;
				if (mat.HasNormalMap == true)
					cFlags |= CYG_MAT_HAS_NMAPTEXTURE;



                // Write the basic material specification...
                bw.Write(cFlags);


                // Write the colors...
                bw.Write((byte) (mat.BaseColor.r * 0xFF));
                bw.Write((byte) (mat.BaseColor.g * 0xFF));
                bw.Write((byte) (mat.BaseColor.b * 0xFF));
                bw.Write((byte) (Math.Min(1, mat.DiffuseIntensity) * 0xFF));
				bw.Write((byte) (Math.Min(1, mat.DiffuseIntensity) * 0xFF));

                bw.Write((byte) (mat.SpecularColor.r * 0xFF));
                bw.Write((byte) (mat.SpecularColor.g * 0xFF));
                bw.Write((byte) (mat.SpecularColor.b * 0xFF));
                bw.Write((byte) (Math.Min(1, mat.SpecularIntensity) * 0xFF));
                bw.Write((byte) (mat.Shininess * 0xFF));

                bw.Write((byte) (mat.EmissiveColor.r * 0xFF));
                bw.Write((byte) (mat.EmissiveColor.g * 0xFF));
                bw.Write((byte) (mat.EmissiveColor.b * 0xFF));
                bw.Write((byte) (mat.EmissiveIntensity * 0xFF));

                bw.Write((byte) (mat.Transparency * 0xFF));
                bw.Write((double) mat.Refraction);


                // Write the base texture guid...
                if (mat.BaseTexture != null)
                    bw.Write(mat.BaseTexture.GUID.ToByteArray());
                else
					bw.Write(Guid.Empty.ToByteArray());

				// Write the base nmap texture guid...
				if (mat.NormalMap != null)
					bw.Write(mat.NormalMap.GUID.ToByteArray());
				else
					bw.Write(Guid.Empty.ToByteArray());

				bw.Write(mat.NormalMapGain);

                // Embed what else may need to be saved off...
                long off1 = bw.BaseStream.Position;
                bw.Write((ushort) 0);
                int length = mat.WriteChunk(bw.BaseStream);
                if (length > 0)
                {
                    bw.BaseStream.Position = off1;
                    bw.Write((ushort) length);
                    bw.BaseStream.Position += length;
                }


                // Close the chunk...
                theChunk.Close();

                // Save off...
                return theChunk;
            }
            catch
            {
                // Free it if necessary...
                if (theChunk != null)
                {
                    theChunk.Close();
                    theChunk.Dispose();
                }
                theChunk = null;

                // A terrible death...
                return null;
            }
        }


        #endregion
        #region Material Decoders

        /// <summary>
        /// Decodes a material chunk. The particular material is not guaranteed to come from
        /// the manager. However, the guids of the textures will have been allocated...
        /// </summary>
        /// <param name="theChunk">the chunk to decode...</param>
        /// <param name="matID">the material guid...</param>
        /// <param name="texID">the material texture guid...</param>
        /// <param name="nrmID">the material nmap texture guid...</param>
        /// <param name="stringID">the name guid...</param>
        /// <param name="loadGuid">whether to load the chunked guids...</param>
        /// <returns>the new material</returns>
        public static IMaterial DecodeMaterialChunk(FileChunk theChunk, out Guid matID, out Guid texID, out Guid nrmID, out Guid stringID, bool loadGuid)
		{
			IMaterial mat = null;

			matID = Guid.Empty;
			texID = Guid.Empty;
			nrmID = Guid.Empty;
			stringID = Guid.Empty;
			try
			{
				BinaryReader br = theChunk.OpenRead();


				// Read the guid...
				matID = new Guid(br.ReadBytes(16));

				// Look for an existing material with this guid...
				if (loadGuid == true)
				{
					mat = SceneManager.FindMaterial(matID);
                    if (mat != null)
                    {
                        matID = mat.GUID;
                        if (mat.BaseTexture != null)
                            texID = mat.BaseTexture.GUID;
						if (mat.NormalMap != null)
							nrmID = mat.NormalMap.GUID;
                        stringID = mat.NameGUID;
                        theChunk.Close();
                        return mat;
                    }
				}


				// Read the name of the instantiator of this node...
				mat = SceneManager.CreateMaterial(br.ReadString());
				if (mat == null)
				{
                    mat = SceneManager.CreateBaseMaterial();
                    if (mat == null)
                        throw new Exception();
                }


				// Read the name of the object...
				stringID = new Guid(br.ReadBytes(16));
				mat.Name = br.ReadString();



				// Decode the material flags...
				uint cFlags = br.ReadUInt16();

                // Two-sided...
                mat.TwoSided = ((cFlags & CYG_MAT_TWOSIDED) != 0);
                mat.IsReflective = ((cFlags & CYG_MAT_HAS_REFLECTIVE) != 0);
                mat.ReflectionMap = ((cFlags & CYG_MAT_HAS_REFLECTION_MAP) != 0);
				mat.TextureModulation = ((cFlags & CYG_MAT_HAS_TEXMOD) != 0);


                // Decode the colors...
                Color4 c = new Color4();
                c.r = br.ReadByte() / 255d;
                c.g = br.ReadByte() / 255d;
                c.b = br.ReadByte() / 255d;
                c.a = 1;

                mat.BaseColor = c;


				byte a = br.ReadByte();
				double DiffIntensity = br.ReadByte() / 255d;
				mat.DiffuseIntensity = DiffIntensity;


                c.r = br.ReadByte() / 255d;
                c.g = br.ReadByte() / 255d;
                c.b = br.ReadByte() / 255d;
                c.a = 1;
                mat.SpecularColor = c;
				double SpecIntensity = br.ReadByte() / 255d;
                double SpecShininess = br.ReadByte() / 255d;
				mat.SpecularIntensity = SpecIntensity;
				mat.Shininess = SpecShininess;


                c.r = br.ReadByte() / 255d;
                c.g = br.ReadByte() / 255d;
                c.b = br.ReadByte() / 255d;
                c.a = 1;
                mat.EmissiveColor = c;
				double EmitIntensity = br.ReadByte() / 255d;
				mat.EmissiveIntensity = EmitIntensity;


                double tr = br.ReadByte() / 255d;
                double re = br.ReadDouble();

				mat.Transparency = tr;
                mat.Refraction = re;


                // Read the base texture's guid...
				texID = new Guid(br.ReadBytes(16));

				// Read the normal map texture's guid...
				nrmID = new Guid(br.ReadBytes(16));

                if ((cFlags & CYG_MAT_HAS_TEXTURE) == 0)
                    texID = Guid.Empty;

				if ((cFlags & CYG_MAT_HAS_NMAPTEXTURE) == 0)
					nrmID = Guid.Empty;

				double NormalMapGain = br.ReadDouble();

				if ((cFlags & CYG_MAT_HAS_NMAPTEXTURE) != 0)
					mat.NormalMapGain = NormalMapGain;


				// Find out if there is more...
                uint cbLeft = br.ReadUInt16();
                if (cbLeft != 0)
                    mat.ReadChunk(br.BaseStream, (int) cbLeft);


				// Close out...
				theChunk.Close();


				// When loading the guids we set it here in case we failed...
				if (loadGuid)
					mat.GUID = matID;

				// Give him to the caller...
				return mat;
			}
			catch
			{
				// Destroy it if there...
				if (mat != null)
					mat.ReferenceCount--;
				theChunk.Close();

				// Bad news...
				matID = Guid.Empty;
                texID = Guid.Empty;
				nrmID = Guid.Empty;
				stringID = Guid.Empty;
				return null;
			}
		}


        #endregion
        #region Texture Processing

        /// <summary>
        /// Encodes the texture data into the specified chunk...
        /// </summary>
        /// <param name="tex">texture to encode...</param>
        /// <param name="includeTextures">absoluteness...</param>
        public static FileChunk CreateTextureChunk(ITexture tex, FileEmbeddingType includeTextures)
        {
            return CreateTextureChunk(tex, includeTextures, FileTypeCategoryType.Unknown);
        }


        /// <summary>
        /// Encodes the texture data into the specified chunk...
        /// </summary>
        /// <param name="tex">texture to encode...</param>
        /// <param name="includeTextures">absoluteness...</param>
        /// <param name="fileTypeCategory">the file type category...</param>
        public static FileChunk CreateTextureChunk(ITexture tex, FileEmbeddingType includeTextures, FileTypeCategoryType fileTypeCategory)
        {
            if (tex == null || tex.Pixels == null)
                return null;


			// Initially do not embed the texture data...
			bool bStream = false;
            if (includeTextures == FileEmbeddingType.Always)
                bStream = true;


			// Copy the texture name...
			string textureName = tex.Name;
			if (textureName == null)
				textureName = string.Empty;
			else if (textureName.Length > 0)
			{
				// Attempt to find the appropriate category for the file...
				try
				{
					string path = tex.Name;
					if (PathListItem.IsRelativePath(tex.Name) == true)
					{
                        if (fileTypeCategory == FileTypeCategoryType.Textures)
                            path = IOManager.IOCategories[FileTypeCategoryType.Textures].DefaultPaths.GetAbsolutePath(tex.Name);
                        else if (fileTypeCategory == FileTypeCategoryType.Materials)
                            path = IOManager.IOCategories[FileTypeCategoryType.Materials].DefaultPaths.GetAbsolutePath(tex.Name);
                        if (fileTypeCategory == FileTypeCategoryType.Unknown || path == null)
							path = IOManager.IORegistry[CyFileType.USER_DATA].DefaultPaths.GetAbsolutePath(tex.Name);
					}


					// See if the file exists...
					bool bExists = path != null && File.Exists(path);

					switch (includeTextures)
					{
						case FileEmbeddingType.Verify:
							if (bExists == false)
								return null;
							break;
						case FileEmbeddingType.OnlyIfNotFound:
						case FileEmbeddingType.OnlyIfNotLocal:
							if (bExists == false)
								bStream = true;
							break;
					}
				}
				catch (Exception error)
				{
					Logging.Log(null, "Failed to find the texture \"{0}\".", error.Message, LoggingType.Debug);
				}
			}
            string pixfmt = "RGB";
            if (tex.AlphaChannel == true && bStream == true)
                pixfmt = "RGBA";

			FileChunk theChunk = null;
            try
            {
                // Allocate the entry...
                theChunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_TEXTURE);
                BinaryWriter bw = theChunk.OpenWrite();


                // Write a GUID for this texture...
                bw.Write(tex.GUID.ToByteArray());

                // Write the name of the instantiator of this texture...
                bw.Write(tex.Factory.Name);


                // Embed what else may need to be saved off...
                long off1 = bw.BaseStream.Position;
                bw.Write((ushort) 0);
                int length = tex.WriteChunk(bw.BaseStream);
                if (length > 0)
                {
                    bw.BaseStream.Position = off1;
                    bw.Write((ushort) length);
                    bw.BaseStream.Position += length;
                }


                // Write the texture name...
                if (textureName != null)
                    bw.Write(textureName);
                else
                    bw.Write("");


                // Write the pixel separators...
                bw.Write((byte) pixfmt[0]);
                bw.Write((byte) pixfmt[1]);
                bw.Write((byte) pixfmt[2]);
                bw.Write((byte) (pixfmt.Length > 3 ? pixfmt[3] : 32));

				// Write the texture data if it is to be embedded...
				if (bStream)
				{
					MemoryStream tms = new MemoryStream();
					bool bStrm = SceneManager.WriteTexture(tex, tms, pixfmt);
					bw.Write(tms.GetBuffer(), 0, (int) tms.Length);
				}


				// Close the chunk...
				theChunk.Close();

				// Save off...
				return theChunk;
            }
            catch
            {
                // Free it if necessary...
                if (theChunk != null)
                {
                    theChunk.Close();
                    theChunk.Dispose();
                }
                theChunk = null;

                // A terrible death...
                return null;
            }
        }


        /// <summary>
        /// Texture decoder assumes that the texture will nicely match what the
        /// encoder stuck down for us in terms of pixel format...
        /// </summary>
        /// <param name="theChunk">the chunk to decode...</param>
        /// <returns>a new texture object or null...</returns>
        public static ITexture DecodeTextureChunk(FileChunk theChunk, out Guid texID, bool loadGuid)
        {
            ITexture tex = null;

			texID = Guid.Empty;
			try
			{
				// Create the decoder...
				BinaryReader br = theChunk.OpenRead();


				// Read the guid...
				texID = new Guid(br.ReadBytes(16));

				// Look for an existing texture with this guid...
				if (loadGuid == true)
				{
					tex = SceneManager.FindTexture(texID);
					if (tex != null)
					{
						texID = tex.GUID;
						theChunk.Close();
						return tex;
					}
				}


                // Read the name of the instantiator of this node...
                string factory = br.ReadString();
                uint checksum = br.ReadUInt16();
 
				long off0 = br.BaseStream.Position;
				if (checksum != 0)
					br.BaseStream.Position = off0 + checksum;


                // Read the name...
                string texname = br.ReadString();


                // Read the pixel separators...
                string sCode = "";
                for (int i = 0; i < 4; ++i)
                {
                    char separator = (char) br.ReadByte();
                    switch (separator)
                    {
                        case (char) 0:
                            continue;
                        case (char) 32:
                            continue;
                    }
                    sCode += separator.ToString();
                }


                // Attempt to find the file on disk and then load it...
                string path = texname;
                if (path != null && path.Length > 0)
                {
                    if (PathListItem.IsRelativePath(texname) == true)
                        path = IOManager.IORegistry[CyFileType.USER_DATA].DefaultPaths.GetAbsolutePath(texname);
					try
					{
						if (System.IO.File.Exists(path) == true)
							tex = SceneManager.LoadTexture(path);
					}
					catch
					{
						tex = null;
					}
                }


                // Read the texture stream...
                if (tex == null)
                {
                    long cStreamLen = br.BaseStream.Length - br.BaseStream.Position;
                    if (cStreamLen <= 0)
                        throw new Exception();

                    MemoryStream ms = new MemoryStream(br.ReadBytes((int) cStreamLen));
                    tex = SceneManager.LoadTexture(ms, sCode);
                    ms.Close();
                    if (tex == null)
                        throw new Exception();
                }
                else
                {
					long cStreamLen = br.BaseStream.Length - br.BaseStream.Position;
					if (cStreamLen > 0)
						br.ReadBytes((int) cStreamLen);
				}
                if (texname != null && texname.Length > 0)
                    tex.Name = texname;


                // Find out if there is more...
                if (checksum > 0)
                {
                    br.BaseStream.Position = off0;
                    tex.ReadChunk(br.BaseStream, (int) checksum);
                }


				// Close out...
				theChunk.Close();

				// When loading the guids we set it here in case we failed...
				if (loadGuid)
					tex.GUID = texID;
				else
					tex.GUID = Guid.NewGuid();

				// Give him to the caller...
				return tex;
			}
			catch
			{
				// Destroy it if there...
				if (tex != null)
					tex.ReferenceCount--;
				theChunk.Close();

				// Bad news...
				return null;
			}
		}


        /// <summary>
        /// Creates a new texture interpreter. This version keeps the guid stored
        /// in the chunk...
        /// </summary>
        /// <param name="theChunk">the texture chunk...</param>
        /// <returns>a new texture instance or null</returns>
        public static ITexture DecodeTextureChunk(FileChunk theChunk)
        {
            Guid texID;
            return DecodeTextureChunk(theChunk, out texID, true);
        }


        /// <summary>
        /// Creates a new texture interpreter. This version always generates a new
        /// guid for the texture...
        /// </summary>
        /// <param name="theChunk">the texture chunk...</param>
        /// <param name="texID">the texture resource guid...</param>
        /// <returns>a new texture instance or null</returns>
        public static ITexture DecodeTextureChunk(FileChunk theChunk, out Guid texID)
        {
            return DecodeTextureChunk(theChunk, out texID, false);
        }


        #endregion
        #region Info Parsers

        public static FileChunk CreateInfoChunk(CygFileInfo info)
        {
            if (info == null)
                return null;

            FileChunk theChunk = null;
            try
            {
                // Create the serialized chunk...
                MemoryStream chunk = new MemoryStream();

                // Create the writer...
                BinaryWriter bw = new BinaryWriter(chunk);
                

                // Initialize and serialize the data inside...
                MemoryStream ms = new MemoryStream();
                Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Serialize(ms, info);

                // Write it out...
                bw.Write((int) ms.Length);
                bw.Write(ms.GetBuffer(), 0, (int) ms.Length);
                ms.Close();


                // Update the chunk...
                theChunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_INFO, chunk.ToArray());
                chunk.Close();
            }
            catch (Exception error)
            {
                Logging.Log(null, "Failed to pack the object informational header due to \"{0}\".", error.Message, LoggingType.Debug);
            }
            return theChunk;
        }


        public static CygFileInfo DecodeInfoChunk(FileChunk theChunk)
        {
            try
            {
                // Create the reader...
                BinaryReader br = theChunk.OpenRead();
                
                
                // Read the serialized chunk into a new stream...
                int cbSize = br.ReadInt32();
                MemoryStream info = new MemoryStream(br.ReadBytes(cbSize));


                // Deserialize it...
                CygFileInfo stuff = (CygFileInfo) Brivelin.PrilaZo.Serialization.Util.CreateFormatter(new InfoChunkBinder()).Deserialize(info);
                info.Close();


                // Close the chunk...
                theChunk.Close();

                // Return the value...
                return stuff;
            }
            catch (Exception error)
            {
                Logging.Log(null, "Failed to load the object informational header due to \"{0}\".", error.Message, LoggingType.Debug);
                theChunk.Close();
                return null;
            }
        }


        /// <summary>
        /// Resolves types as the default formatter does, but admits only what an info chunk holds:
        /// the info with its object type, its per-language texts and its tooltip image. Any other
        /// type stops the read.
        /// </summary>
        private sealed class InfoChunkBinder : Brivelin.PrilaZo.Serialization.DefaultSerializationBinder
        {
            public override Type BindToType(string assemblyName, string typeName)
            {
                Type type = base.BindToType(assemblyName, typeName);
                if (type != null && (type == typeof(CygFileInfo) || type == typeof(CygObjectType) || type == typeof(Dictionary<int, string>)
                    || type == typeof(KeyValuePair<int, string>) || type == EqualityComparer<int>.Default.GetType() || typeof(Image).IsAssignableFrom(type)))
                {
                    return type;
                }
                throw new SerializationException(typeName + ", " + assemblyName);
            }
        }


        #endregion
	}
}
