using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Creator class for <see cref="OmniLight"/> nodes.
	/// </summary>
	internal class OmniLightCreator : SceneNodeCreator
    {
		/// <summary>
		/// Internal constructor.
		/// </summary>
		public OmniLightCreator() : base()
		{
		}

		#region ISceneNodeCreator Members
		/// <summary>
		/// Gets the name of this <see cref="ISceneNodeCreator"/>.
		/// </summary>
		public override string Name
		{
			get
			{
				// Registered as "PointLight" and creates OmniLight nodes.
				return "PointLight";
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
			return new OmniLight(this);
		}
		#endregion
	}
}
