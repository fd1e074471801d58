using Brivelin.CyMath;

namespace Brivelin.CyCore.Graphics2D
{
	/// <summary>
	/// Summary description for IGrapics2DElement.
	/// </summary>
	public interface IGrapics2DElement
	{
		/// <summary>
		/// Rotates by angle around center within the view plane.
		/// </summary>
		void RotateInViewPlane(Vector3 center, double angle);
	}
}
