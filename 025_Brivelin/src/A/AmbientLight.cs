using Brivelin.PrilaZo;

using Brivelin.CyMath;

using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Base class for ambient lights.
	/// </summary>
	internal class AmbientLight : LightNode
    {
		/// <summary>
		/// Internal constructor.
		/// </summary>
		/// <param name="myF">Scene-node factory.</param>
		public AmbientLight(ISceneNodeFactory myF)
			: base(myF)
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
			if (!(sourceNode is AmbientLight))
			{
				// Only another ambient light is accepted, so copying between different light kinds
				// raises instead of partly copying.
				throw new 
					BaseInvalidOperationException("sourceNode");
			}

			// call base method
			base.CopyFrom(sourceNode, cloneMaterials, cloneTextures);
		}
		
		/// <summary>
		/// Gets a value indicating whether this instance has 
		/// a ambient light color.
		/// </summary>
		/// <remarks>
		/// Returns a value indicating depending on the
		/// node type.
		/// </remarks>
		/// <value>
		/// <c>true</c> if a ambient light color, otherwise 
		/// <c>false.</c>
		/// </value>
		public override bool HasAmbient
		{
			get
			{
				// Only ambient lights report an ambient colour; the base light node reports false.
				return true;
			}
		}
		
	}
}
