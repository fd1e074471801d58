using Brivelin.MeltaBex.Public;

namespace A
{
	/// <summary>
	/// Base of the node creators: a scene node factory whose Name and CreateNode each creator
	/// overrides.
	/// </summary>
	internal abstract class SceneNodeCreator : SceneNodeFactory
	{
	}
}
