using Brivelin.CyMath;

namespace Brivelin.AECPlus.BatiRoof
{
	/// <summary>
	/// Geometry helpers of the roof edge list.
	/// </summary>
	public static class ToolMath
	{
		/// <summary>
		/// The angle in radians (0 to PI) between two planes given by their normals.
		/// </summary>
		public static double BatiRoof_GetAnglePlanePlane(Vector3 normal1, Vector3 normal2)
		{
			return normal1.GetAngleTo(normal2);
		}
	}
}
