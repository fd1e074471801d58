/*
 * Declares a COM-visible, cloneable bounding volume exposed both as a box (BoxMin, BoxMax) and as
 * a sphere (SphereCenter, SphereRadius). The Add methods feed in points, boxes, spheres or other
 * bounds. The Intersects methods test those same four shapes plus a Ray.
 */
using System;
using System.Runtime.InteropServices;
using Brivelin.CyMath;

namespace Brivelin.MeltaBex.Public
{
	/// <summary>
	/// The Guid is the interface's COM identity, and InterfaceIsDual lets callers bind through the
	/// vtable or through IDispatch; changing the Guid breaks clients built against it.
	/// </summary>
	[Guid("8A2C9B87-5CD1-4fcc-A1AE-CF30BE170EEB")]
	[InterfaceType(ComInterfaceType.InterfaceIsDual)]
	[ComVisible(true)]
	public interface IBounds : ICloneable
	{
		void CopyValuesFrom(IBounds bounds);
		void CopyValuesTo(IBounds bounds);
		bool Empty { get; }
		Vector3 BoxMin { get; }
		Vector3 BoxMax { get; }
		Vector3 SphereCenter { get; }
		double SphereRadius { get; }
		void Reset();

		void AddPoint(double x, double y, double z);
		void AddBox(double minX, double minY, double minZ, double maxX, double maxY, double maxZ);
		void AddSphere(double centerX, double centerY, double centerZ, double radius);
		void AddBounds(IBounds bounds);

		bool IntersectsPoint(double x, double y, double z);
		bool IntersectsBox(double minX, double minY, double minZ, double maxX, double maxY, double maxZ);
		bool IntersectsSphere(double centerX, double centerY, double centerZ, double radius);
		bool IntersectsBounds(IBounds bounds);
		bool IntersectsRay(Ray r);

		void Transform(Transform3D trans);
		void InverseTransform(Transform3D trans);

		/// <summary>
		/// Overloads differ only by parameter type; when exported to COM, every overload after the
		/// first gets a decorated name, so their declaration order matters to COM callers.
		/// </summary>
		void Transform(Matrix4 trans);
		void InverseTransform(Matrix4 trans);
	}
}
