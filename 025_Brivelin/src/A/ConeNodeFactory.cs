/*
 * Creates ConeNode instances, passing itself to each node as its factory, and reports a Name
 * obtained from LN.L with a fixed key.
 */
using Brivelin.MeltaBex.Public;

namespace A
{
	internal class ConeNodeFactory : SceneNodeCreator
	{
		#region Constructors
		public ConeNodeFactory()
		{
		}
		#endregion Constructors
		
		#region Properties
		public override string Name
		{
			get
			{
				return LN.L(241355);
			}
		}
		#endregion Properties
		
		#region Methods
		override public ISceneNode CreateNode()
		{
			return new ConeNode(this);
		}
		#endregion Methods
	}
}
