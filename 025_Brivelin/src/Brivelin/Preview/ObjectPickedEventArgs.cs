namespace Brivelin.Preview {
	using System;
	using Brivelin.CyMath;
	using Brivelin.MeltaBex.Public;

	/// <summary>
	/// Arguments of the preview's pick, click and move events.
	/// </summary>
	public class ObjectPickedEventArgs : EventArgs, IObjectPickedEventArgs {
		private ISceneNode subNode;
		private Vector3 position;
		private bool snapped;
		private bool callbackFollows;

		/// <param name="callbackFollows">True when a COM callback receives the same arguments
		/// after the .NET handlers.</param>
		public ObjectPickedEventArgs( ISceneNode node, Vector3 position, bool snapped,
			bool callbackFollows ) {
			this.subNode = node;
			this.position = position;
			this.snapped = snapped;
			this.callbackFollows = callbackFollows;
		}

		public ISceneNode SubNode {
			get { return subNode; }
		}

		public Vector3 Position {
			get { return position; }
		}
	}
}
