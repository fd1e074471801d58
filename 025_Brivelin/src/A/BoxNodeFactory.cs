/*
 * Creates BoxNode instances, passing itself to each node as its factory, and reports a Name
 * obtained from LN.L with a fixed key.
 */
using Brivelin.MeltaBex.Public;

namespace A
{
	internal class BoxNodeFactory : SceneNodeCreator
	{
		#region Constructors
		public BoxNodeFactory()
		{
		}
		#endregion Constructors
		
		#region Properties
		public override string Name
		{
			get
			{
				return LN.L(241340);
			}
		}
		#endregion Properties
		
		#region Methods
		override public ISceneNode CreateNode()
		{
			return new BoxNode(this);
		}
		#endregion Methods
	}
}
