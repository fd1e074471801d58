using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Creator class for <see cref="AmbientLight"/> nodes.
	/// </summary>
	internal class AmbientLightCreator : SceneNodeCreator
    {
		/// <summary>
		/// Internal constructor.
		/// </summary>
		public AmbientLightCreator() : base()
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
				// Name under which this creator is registered; it builds AmbientLight nodes.
				return "AmbientLight";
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
			// The creator passes itself as the node's factory.
			return new AmbientLight(this);
		}
		#endregion
	}
}
