using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Creator class for <see cref="LightNode"/> nodes.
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
			// Registered as "DirectionalLight", although it creates a plain LightNode, which
			// reports HasDirection as false.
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
			// Builds the base light type rather than a DirectionalLight.
			return new LightNode(this);
		}
		#endregion
	}
}
