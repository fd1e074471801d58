using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.SceneGraph;

namespace A
{
	/// <summary>
	/// Base of the generated geometry nodes (box, cone, ellipsoid, torus): L builds the mesh from
	/// the node's own parameters, P rebuilds it after a parameter changed.
	/// </summary>
	internal abstract class YY : ExplicitGeometry
	{
		protected YY(ISceneNodeFactory factory) : base(factory)
		{
			P(true);
		}

		/// <summary>
		/// Clears the mesh; overrides call this first, then add their vertices and faces.
		/// </summary>
		protected virtual void L()
		{
			ClearGeometry();
		}

		/// <summary>
		/// Rebuilds the mesh when rebuild is set, and invalidates the bounds.
		/// </summary>
		protected void P(bool rebuild)
		{
			if (!rebuild) return;
			L();
			InvalidateBounds(true);
		}
	}
}
