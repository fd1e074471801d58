using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Base of the generated geometry nodes (box, cone, ellipsoid, torus): a cached geometry node
	/// whose mesh L builds from the node's own parameters; P marks it stale and rebuilds it after a
	/// parameter changed. Vertices given from outside (for example by a loader) are ignored.
	/// </summary>
	internal abstract class YY : CachedGeometryNode
	{
		protected YY(ISceneNodeFactory factory) : base(factory)
		{
		}

		/// <summary>
		/// Overrides add their vertices and faces; the geometry is cleared before.
		/// </summary>
		protected virtual void L()
		{
		}

		protected override void GenerateGeometry()
		{
			L();
		}

		/// <summary>
		/// Rebuilds the mesh when rebuild is set.
		/// </summary>
		protected void P(bool rebuild)
		{
			GeometryCorrect = rebuild;
			UpdateCachedGeometry();
		}
	}
}
