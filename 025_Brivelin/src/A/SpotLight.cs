using Brivelin.PrilaZo;

using Brivelin.CyMath;

using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Base class for spot lights.
	/// </summary>
	internal class SpotLight : LightNode
    {
		/// <summary>
		/// Internal constructor.
		/// </summary>
		/// <param name="myF">Scene-node factory.</param>
		public SpotLight(ISceneNodeFactory myF) : base(myF)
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
			if (!(sourceNode is SpotLight))
			{
				// Only a spot light is accepted as the copy source.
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
				// Spot lights use position, direction, cone and attenuation together.
				return true;
			}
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
				return true;
			}
		}
		/// <summary>
		/// Gets a value indicating whether this instance has a cone.
		/// </summary>
		/// <remarks>
		/// <value>
		/// <c>true</c> if cone; otherwise, <c>false</c>.
		/// </value>
		/// </remarks>
		public override bool HasCone
		{
			get
			{
				// Spot lights are the only kind here that reports a cone, so the cutoff angle and
				// exponent matter only for them.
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
				// Spot lights apply the same attenuation factors as omni lights.
				return true;
			}
		}

	}
}
