using Brivelin.PrilaZo;

using Brivelin.CyMath;

using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Creator class for <see cref="CameraNode"/> nodes.
	/// </summary>
	internal class CameraNodeCreator : SceneNodeCreator
    {
		/// <summary>
		/// Internal constructor.
		/// </summary>
		public CameraNodeCreator() : base()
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
				// Registered name of the creator for camera nodes.
				return "Camera";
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
			return new CameraNode(this);
		}
		#endregion
	}
}
