using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex.Geometry;

namespace Brivelin.MeltaBex
{
	/// <summary>
	/// Divides a polygon (with holes) into triangles through the VertexTesselator (GLU); null
	/// where the polygon has fewer than three points.
	/// </summary>
	public sealed class Tesselator
	{
		private Tesselator()
		{
		}

		public static Triangle3List Tesselate(Poly3 poly)
		{
			return Tesselate(new Poly3Ex(poly));
		}

		/// <summary>The triangles of a plan polygon (tesselated at z = 0).</summary>
		public static Triangle2List Tesselate(Brivelin.CyMath.Geo2D.Poly2 poly)
		{
			Triangle3List tris = Tesselate(new Poly3(poly, 0));
			if (tris == null)
				return null;
			Triangle2List result = new Triangle2List();
			foreach (Triangle3 t in tris)
				result.Add(new Brivelin.CyMath.Geo2D.Triangle2(new Vector2(t.p1.x, t.p1.y), new Vector2(t.p2.x, t.p2.y), new Vector2(t.p3.x, t.p3.y)));
			return result;
		}

		public static Triangle3List Tesselate(Poly3Ex poly)
		{
			VertexArray vertices = new VertexArray();
			for (int c = 0; c < poly.ContourCount; c++)
			{
				foreach (Vector3 p in poly.Contours[c].Points)
				{
					Vertex vertex = new Vertex();
					vertex.x = p.x;
					vertex.y = p.y;
					vertex.z = p.z;
					vertices.Add(ref vertex);
				}
			}
			VertexArray tris = VertexTesselator.Tesselate(poly, vertices);
			if (tris == null)
				return null;
			Triangle3List result = new Triangle3List();
			for (int i = 0; i + 2 < tris.Count; i += 3)
			{
				Vertex a = tris.GetItem(i), b = tris.GetItem(i + 1), c = tris.GetItem(i + 2);
				result.Add(new Triangle3(new Vector3(a.x, a.y, a.z), new Vector3(b.x, b.y, b.z), new Vector3(c.x, c.y, c.z)));
			}
			return result;
		}
	}
}
