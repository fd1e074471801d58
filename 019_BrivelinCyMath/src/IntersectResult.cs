namespace Brivelin.CyMath {
	/// <summary>
	/// This structure contains basic information about a single object intersection for a ray.
	/// </summary>
	public struct IntersectResult {
		public bool Hit;

		public double Distance;

		/// <summary>
		/// Pairs the hit flag with the distance along the ray.
		/// </summary>
		public IntersectResult(bool hit, double distance) {
			Hit = hit;
			Distance = distance;
		}
	}
}
