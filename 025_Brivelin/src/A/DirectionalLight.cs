using Brivelin.PrilaZo;

using Brivelin.CyMath;

using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Base class for directional lights.
	/// </summary>
	internal class DirectionalLight : LightNode
    {
		/// <summary>
		/// Internal constructor.
		/// </summary>
		/// <param name="myF">Scene-node factory.</param>
		public DirectionalLight(ISceneNodeFactory myF) : base(myF)
		{

		}

		/// <summary>
		/// Copies the property values from the given node instance.
		/// </summary>
		/// <param name="sourceNode">Source-node instance.</param>
		/// <param name="cloneMaterials">Clone contained materials too.</param>
		/// <param name="cloneTextures">Clone contained textures too.</param>
		public override void CopyFrom(ISceneNode sourceNode,
			bool cloneMaterials, bool cloneTextures)
		{
			// if source node don't match the type  
			if (!(sourceNode is DirectionalLight))
			{
				// Only a directional light is accepted as the copy source.
				throw new
					BaseInvalidOperationException("sourceNode");
			}

			// call base method
			base.CopyFrom(sourceNode, cloneMaterials, cloneTextures);
		}
		
		/// <summary>
		/// Gets a value indicating whether this instance has a direction.
		/// </summary>
		/// <remarks>
		/// <value>
		/// <c>true</c> if direction; otherwise, <c>false</c>.
		/// </value>
		/// </remarks>
		public override bool HasDirection
		{
			get
			{
				// Directional lights expose a direction only, with no position or cone.
				return true;
			}
		}
	
	}
}
