namespace Brivelin.Preview {
	using System;
	using Brivelin.CyMath;
	using Brivelin.MeltaBex.Public;

	/// <summary>
	/// A measurement picked between two points, each on a node.
	/// </summary>
	public class MeasurementAddedEventArgs : EventArgs, IMeasurementAddedEventArgs {
		private ISceneNode node1;
		private Vector3 position1;
		private ISceneNode node2;
		private Vector3 position2;

		public MeasurementAddedEventArgs( ISceneNode node1, Vector3 position1,
			ISceneNode node2, Vector3 position2 ) {
			this.node1 = node1;
			this.position1 = position1;
			this.node2 = node2;
			this.position2 = position2;
		}
	}
}
