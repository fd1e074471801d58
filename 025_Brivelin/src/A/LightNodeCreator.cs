using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Creator class for <see cref="DirectionalLight"/> nodes under the directional light name.
	/// </summary>
	internal class LightNodeCreator : SceneNodeCreator
    {
		/// <summary>
		/// Internal constructor.
		/// </summary>
		public LightNodeCreator() : base()
		{
		}

		#region ISceneNodeCreator Members
		/// <summary>
		/// Gets the name of this <see cref="ISceneNodeCreator"/>.
		/// </summary>
		public override string Name
		{
			// Registered as "DirectionalLight" and creates DirectionalLight nodes.
			get
			{
				return "DirectionalLight";
			}
		}
		
		/// <summary>
		/// Creates a <see cref="ISceneNode"/> instance with the properties
		/// supported by type. 
		/// </summary>
		/// <returns>A <see cref="ISceneNode"/> instance with the given 
		/// <c>type</c>, otherwise <c>null</c> if not supported.
		///</returns>
		public override ISceneNode CreateNode()
		{
			// Passes this creator as the node's factory.
			return new DirectionalLight(this);
		}
		#endregion
	}
}
