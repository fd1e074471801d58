using System;
using System.Windows.Forms;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Geo2D = Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath.Geo3D
{
	/// <summary>
	/// A class  of 3d Brivelin.CyMath.Geo3D.Ellipse3 object classes.
	/// </summary>
	[Serializable()]
	public class Ellipse3 : IGeo3D
	{
		#region Defines
		/// <summary>
		/// Default number of segments for discretization of the Ellipse3
		/// </summary>
		public const int DefaultDiscretizationSegments = 32;
		#endregion

		#region Field

		/// <summary>
		/// Center point of ellipse
		/// </summary>
		private Vector3 center;
		/// <summary>
		/// Radius of ellipse. Radius X corresponds to the X-axis for angle = 0
		/// </summary>
		private double radiusX;
		/// <summary>
		/// Radius of ellipse. Radius Y corresponds to the Y-axis for angle = 0
		/// </summary>
		private double radiusY;

		/// <summary>
		/// Rotation of the x axis around the normal
		/// </summary>
		private double angle;
		/// <summary>
		/// Normal
		/// </summary>
		private Vector3 normal;

		#endregion

		#region Construction
		/// <summary>
		/// Default Constructor
		/// </summary>
		public Ellipse3()
		{
			// The default ellipse has zero radii and a degenerate shape until radii are set.
			this.center = new Vector3(0, 0, 0);
			this.radiusX = 0;
			this.radiusY = 0;
			this.angle = 0;
			// This stores a copy of the shared unit Z instance, like the Circle3
			// default constructor.
			this.normal = (Vector3)Vector3.unitZ.Clone();
		} // Ellipse3()

		/// <summary>
		/// Initializing Constructor.
		/// </summary>
		/// <param name="center">center</param>
		/// <param name="r1">radius X</param>
		/// <param name="r2">radius Y</param>
		/// <param name="normal">normal. Must be normalized.</param>
		public Ellipse3(
			Vector3 center,
			double r1,
			double r2,
			Vector3 normal)
		{
			this.center = (Vector3)center.Clone();
			this.radiusX = Util.Abs(r1);
			this.radiusY = Util.Abs(r2);
			this.angle = 0;
			this.normal = (Vector3)normal.Clone();
		} // Ellipse3(center, radius1, radius2, normal)

		/// <summary>
		/// Initializing Constructor.
		/// </summary>
		/// <param name="center">center</param>
		/// <param name="r1">radius X</param>
		/// <param name="r2">radius Y</param>
		/// <param name="normal">normal. Must be normalized.</param>
		/// <param name="phi">angle</param>
		public Ellipse3(
			Vector3 center,
			double r1,
			double r2,
			Vector3 normal,
			double phi)
		{
			this.center = (Vector3)center.Clone();
			this.radiusX = Util.Abs(r1);
			this.radiusY = Util.Abs(r2);
			this.angle = phi;
			this.normal = (Vector3)normal.Clone();

		} // Ellipse3(center, radius1, radius2, normal, angle)

		/// <summary>
		/// Initializing Constructor.
		/// </summary>
		/// <param name="center">center</param>
		/// <param name="r1">radius X</param>
		/// <param name="r2">radius Y</param>
		/// <param name="plane">plane. The normal from plane is used</param>
		public Ellipse3(
			Vector3 center,
			double r1,
			double r2,
			Plane plane)
		{
			this.center = (Vector3)center.Clone();
			this.radiusX = Util.Abs(r1);
			this.radiusY = Util.Abs(r2);
			this.angle = 0.0;
			this.normal = (Vector3)plane.Normal.Clone();
		} // Ellipse3(center, radius1, radius2, plane)

		/// <summary>
		/// Initializing Constructor.
		/// </summary>
		/// <param name="center">center</param>
		/// <param name="v1">vector 1</param>
		/// <param name="v2">vector 2</param>
		public Ellipse3(
			Vector3 center,
			Vector3 v1,
			Vector3 v2)
		{
			this.center = (Vector3)center.Clone();
			// Radii are the distances from the center to each point; the points are not checked to
			// be perpendicular.
			this.radiusX = center.GetDistanceTo(v1);
			this.radiusY = center.GetDistanceTo(v2);
			this.angle = 0.0;

			// create the normal by forming the cross product
			Plane plane = new Plane(center, v1, v2);
			// The normal comes from the plane through the three points, so collinear points give
			// no usable plane.
			this.normal = (Vector3)plane.Normal.Clone();
		} // Ellipse3(center, v1, v2)
		#region Serialization
		/// <summary>
		/// Initializing Constructor - used for deserialization
		/// </summary>
		/// <param name="info">Serialization info</param>
		/// <param name="context">Serialization context</param>
		protected Ellipse3(
			SerializationInfo info,
			StreamingContext context)
		{
			this.center = (Vector3) info.GetValue(A.QW.L(3502), typeof(Vector3));
			this.radiusX = (double) info.GetValue(A.QW.L(3515), typeof(double));
			this.radiusY = (double) info.GetValue(A.QW.L(3530), typeof(double));
			this.angle = (double) info.GetValue(A.QW.L(3545), typeof(double));
			this.normal = (Vector3) info.GetValue(A.QW.L(3556), typeof(Vector3));
		} // Ellipse3(info, context)

		#endregion
		#endregion

		#region ITransformable Members
		/// <summary>
		/// Transforms the points.
		/// </summary>
		public void Transform(Matrix4 mat)
		{
			// Only the center is transformed; radii, angle and normal are unchanged.
			this.center.Transform(mat);
		} // Transform(matrix)

		/// <summary>
		/// Translates the points.
		/// </summary>
		public void Translate(Vector3 translation)
		{
			this.center.Translate(translation);
		} // Translate(translation)

		/// <summary>
		/// Rotates about a line by a angle.
		/// </summary>
		/// <param name="center">center of circle</param>
		/// <param name="axis">axis of rotation</param>
		/// <param name="angle">angle (in radian)</param>
		public void Rotate(Vector3 center, Vector3 axis, double angle)
		{
			double sinAngle = Util.Sin(angle);
			double cosAngle = Util.Cos(angle);

			this.center.Rotate(center, axis, sinAngle, cosAngle);

			// The normal is rotated only when not already along the axis, and it is not
			// renormalized.
			if (!this.normal.NearEqual(axis))
			{
				this.normal.Rotate(Vector3.zeroVector, axis, sinAngle, cosAngle);
			}

		} // Rotate(center, axis, angle)
		#endregion

		#region IBoundable Members
		/// <summary>
		/// Returns a boundable 3d box of the object.
		/// </summary>
		/// <returns>Returns a boundable 3d box of the object</returns>
		public BBox3 GetBBox()
		{
			// Bounds come from the default 32-segment polygon, so they are sampled rather than
			// exact.
			return this.Discretize().GetBBox();
		} // GetBBox()

		#endregion

		#region ICloneable Members

		/// <summary>
		/// Makes a deep copy of this object.
		/// </summary>
		/// <returns>Returns a deep copy of this object</returns>
		public object Clone()
		{
			return new Ellipse3(
				this.center,
				this.radiusX,
				this.radiusY,
				this.normal,
				this.angle);
		} // Clone()

		#endregion

		#region ISerializable Members

		/// <summary>
		/// Implements interface method <see cref="ISerializable" />
		/// </summary>
		/// <param name="info">Serialization info</param>
		/// <param name="context">Serialization context</param>
		public virtual void GetObjectData(
			SerializationInfo info,
			StreamingContext context)
		{
			info.AddValue(A.QW.L(3502), this.center);
			info.AddValue(A.QW.L(3515), this.radiusX);
			info.AddValue(A.QW.L(3530), this.radiusY);
			info.AddValue(A.QW.L(3545), this.angle);
			info.AddValue(A.QW.L(3556), this.normal);
		} // GetObjectData(info, context)

		#endregion

		/// <summary>
		/// Discretization of ellipse
		/// </summary>
		/// <param name="numberOfSegments">number of segments</param>
		/// <returns>discretized points of the ellipse</returns>
		public Poly3 Discretize(int numberOfSegments)
		{
			Plane plane = new Plane(this.normal, 0.0);
			// The ellipse is built around the origin in the plane through the origin; the inverse
			// matrix maps the points back and they are then moved to the center.
			Matrix4 p2d = plane.CreateInverseMatrix();

			Geo2D.Ellipse2 e2 = new Geo2D.Ellipse2(
				new Vector2(0, 0),
				this.radiusX,
				this.radiusY,
				this.angle);
			Poly3 d = new Poly3(e2.Discretize(numberOfSegments));
			d.Transform(p2d.Inverse());
			d.Translate(this.center);
			return d;
		} // Discretize(numberOfSegments)

		public Poly3 Discretize()
		{
			return this.Discretize(DefaultDiscretizationSegments);
		} // Discretize()
		public void CopyValuesTo(Ellipse3 destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException(A.QW.L(359));
			}

			if (object.ReferenceEquals(destination, this) == true) return;

			// Vectors are copied into the destination's existing instances.
			center.CopyValuesTo(destination.center);
			destination.radiusX = radiusX;
			destination.radiusY = radiusY;
			destination.angle = angle;
			normal.CopyValuesTo(destination.normal);
		} // CopyValuesTo(destination)


		/// <summary>
		/// Copies all values from another <see cref="Ellipse3" />.
		/// </summary>
		/// <param name="source">Ellipse to copy from</param>
		/// <remarks>Allows inheriters to override this method</remarks>
		public virtual void CopyValuesFrom(Ellipse3 source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException(A.QW.L(382));
			}

			if (object.ReferenceEquals(source, this) == true) return;

			source.CopyValuesTo(this);
		} // CopyValuesFrom(source)
		#region Properties

		/// <summary>
		/// Center point of ellipse
		/// </summary>
		public Vector3 Center
		{
			get { return this.center; }
			// Setters store the given vector reference without cloning.
			set { this.center = value; }
		} // Center

		/// <summary>
		/// Radius of ellipse. Radius X corresponds to the X-axis for angle = 0
		/// </summary>
		public double RadiusX
		{
			get { return this.radiusX; }
			set { this.radiusX = Util.Abs(value); }
		} // RadiusX

		/// <summary>
		/// Radius of ellipse. Radius Y corresponds to the Y-axis for angle = 0
		/// </summary>
		public double RadiusY
		{
			get { return this.radiusY; }
			set { this.radiusY = Util.Abs(value); }
		} // RadiusY

		/// <summary>
		/// Rotation of the x axis around the normal
		/// </summary>
		public double Angle
		{
			get { return this.angle; }
			set { this.angle = value; }
		} // Angle

		/// <summary>
		/// Normal
		/// </summary>
		public Vector3 Normal
		{
			get { return this.normal; }
			set { this.normal = value; }
		} // Normal

		#endregion

	} // class Ellipse3
} // namespace Brivelin.CyMath.Geo3D
