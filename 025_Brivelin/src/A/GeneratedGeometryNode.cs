using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Base of the generated geometry nodes (box, cone, ellipsoid, torus): a cached geometry node
	/// whose mesh BuildMesh builds from the node's own parameters; RebuildMesh marks it stale and rebuilds it after a
	/// parameter changed. Vertices given from outside (for example by a loader) are ignored.
	/// </summary>
	internal abstract class GeneratedGeometryNode : CachedGeometryNode
	{
		protected GeneratedGeometryNode(ISceneNodeFactory factory) : base(factory)
		{
		}

		/// <summary>
		/// Overrides add their vertices and faces; the geometry is cleared before.
		/// </summary>
		protected virtual void BuildMesh()
		{
		}

		protected override void GenerateGeometry()
		{
			BuildMesh();
		}

		/// <summary>
		/// Rebuilds the mesh when rebuild is set.
		/// </summary>
		protected void RebuildMesh(bool rebuild)
		{
			GeometryCorrect = rebuild;
			UpdateCachedGeometry();
		}
	}
}
