namespace Brivelin.Preview {
	using Brivelin.CyMath;
	using Brivelin.MeltaBex.Public;

	/// <summary>
	/// What a pick in the preview found: the node hit (null for none) and the world position.
	/// </summary>
	public interface IObjectPickedEventArgs {
		ISceneNode SubNode { get; }
		Vector3 Position { get; }
	}
}
