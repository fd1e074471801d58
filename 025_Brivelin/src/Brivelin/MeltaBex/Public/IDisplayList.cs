using Brivelin.MeltaBex.Geometry;
using Brivelin.CyMath;

namespace Brivelin.MeltaBex.Public
{
	// NOTE: display list assumes an indexed face set (IFS), with optional edge information, that is
	//    Face[n] -> { Vertex[v0], Vertex[v1], Vertex[v2] }
	//    Edge[m] -> { Vertex[e0], Vertex[e1] }
	//    with  0 <= n < FaceCount;
	//          0 <= m < EdgeCount;
	//          0 <= vx < VertexCount;
	//          0 <= ex < VertexCount
	public interface IDisplayList
	{
		/// <summary>
		/// Faces holds three vertex indexes per face, so its length is 3 * FaceCount; for example,
		/// 4 faces need 12 entries.
		/// </summary>
		int VertexCount { get; }
		VertexArray Vertices { get; }
		int FaceCount { get; }
		int[] Faces { get; }
		/// <summary>
		/// One normal for each face.
		/// </summary>
		Vector3[] FaceNormals { get; }
		int EdgeCount { get; }
		VertexEdge[] Edges { get; }
		IMaterial Material { get; set; }
		ISceneNode SceneNode { get; }
		/// <summary>
		/// Fill the object passed in rather than returning a new one, which avoids creating a
		/// vector for every query.
		/// </summary>
		void GetVertex(int index, Vector3 vtx);
		void GetNormal(int index, Vector3 nrm);
		void GetTexcoord(int index, Vector2 tex);
		/// <summary>
		/// Gives the three vertex indexes of the face at the given index.
		/// </summary>
		void GetFace(int index, ref int vtx0, ref int vtx1, ref int vtx2);
		void GetEdge(int index, ref VertexEdge edge);
		/// <summary>
		/// Hit point, normal and texture coordinate are written into pos, nrm and tex; face
		/// receives the index of the face that was hit.
		/// </summary>
		bool Intersection(Ray ray, Vector3 pos, Vector3 nrm, Vector2 tex, out int face);
		/// <summary>
		/// Only tests for a hit, without computing hit details.
		/// </summary>
		bool Intersects(Ray ray);
		/// <summary>
		/// Looks up the edge between the two vertices and returns its index.
		/// </summary>
		int FindEdge(int v1, int v2);
	}
}
