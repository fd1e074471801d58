using Brivelin.PrilaZo;

using Brivelin.CyMath;

using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Base class for omni directional lights.
	/// </summary>
	internal class OmniLight : LightNode
    {
		/// <summary>
		/// Internal constructor.
		/// </summary>
		/// <param name="myF">Scene-node factory.</param>
		public OmniLight(ISceneNodeFactory myF) : base(myF)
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
			if (!(sourceNode is OmniLight))
			{
				// Only an omni light is accepted as the copy source.
				throw new
					BaseInvalidOperationException("sourceNode");
			}

			// call base method
			base.CopyFrom(sourceNode, cloneMaterials, cloneTextures);
		}
		
		/// <summary>
		/// Gets a value indicating whether this instance has a position.
		/// </summary>
		/// <remarks>
		/// <value>
		/// <c>true</c> if position; otherwise, <c>false</c>.
		/// </value>
		/// </remarks>
		public override bool HasPosition
		{
			get
			{
				// Omni lights use a position and distance attenuation, but no direction.
				return true;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance 
		/// has a distance attenuation.
		/// </summary>
		/// <remarks>
		/// <para>
		/// <value>
		/// <c>true</c> if distance attenuation; 
		/// otherwise, <c>false</c>.
		/// </value>
		/// </para>
		/// <para>
		/// Not supported by all kinds of light node in all 
		/// 3D-Engines. 
		/// </para>
		/// </remarks>
		public override bool HasDistanceAttenuation
		{
			get
			{
				// Together with HasPosition, marks the attenuation factors as meaningful for this
				// kind.
				return true;
			}
		}

	}
}
