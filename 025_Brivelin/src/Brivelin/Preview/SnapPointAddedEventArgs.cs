namespace Brivelin.Preview {
	using System;
	using Brivelin.CyMath;
	using Brivelin.MeltaBex.Public;

	/// <summary>
	/// A snap point added on a node, at a position local to that node.
	/// </summary>
	public class SnapPointAddedEventArgs : EventArgs, ISnapPointAddedEventArgs {
		private ISceneNode node;
		private Vector3 position;

		public SnapPointAddedEventArgs( ISceneNode node, Vector3 position ) {
			this.node = node;
			this.position = position;
		}
	}
}
