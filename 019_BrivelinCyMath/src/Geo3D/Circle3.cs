using System;
using System.Windows.Forms;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Geo2D=Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath.Geo3D
{
	/// <summary>
	/// A class  of 3d Brivelin.CyMath.Geo3D.Circle3 object classes.
	/// </summary>
	[Serializable()]
	public class Circle3 : IGeo3D
	{
		#region Flags
		/// <summary>
		/// Flags used for user validation
		/// </summary>
		[Flags()]
		public enum UserValidationFlags
		{
			None = 0,
			ZeroSize = 1
		} // UserValidationFlags

		/// <summary>
		/// Default flags used for user values
		/// </summary>
		public const UserValidationFlags defaultUserValidationFlags
			= UserValidationFlags.ZeroSize;

		/// <summary>
		/// All flags to check user values
		/// </summary>
		public const UserValidationFlags allUserValidationFlags
			= UserValidationFlags.ZeroSize;
		#endregion
		#region Defines
		/// <summary>
		/// Default number of segments for discretization of circle
		/// </summary>
		public const int DefaultDiscretizationSegments = 32;
		#endregion
		#region Fields

		/// <summary>
		/// Center of circle
		/// </summary>
		private Vector3 center;
		/// <summary>
		/// Radius
		/// </summary>
		private double radius;

		/// <summary>
		/// The normal
		/// </summary>
		private Vector3 normal;
		#endregion
		#region Construction
		/// <summary>
		/// Default Constructor
		/// </summary>
		public Circle3()
		{
			this.center = new Vector3(0, 0, 0);
			this.radius = 0;
			// The default circle has zero radius and fails zero-size validation.
			this.normal = new Vector3(Vector3.unitZ);
		} // Circle3()

		/// <summary>
		/// Initializing Constructor.
		/// </summary>
		/// <param name="center">Center of circle</param>
		/// <param name="radius">Radius</param>
		/// <param name="normal">normal</param>
		public Circle3(
			Vector3 center,
			double radius,
			Vector3 normal)
		{
			// Center and normal are cloned so later changes to the arguments do not affect this
			// circle.
			this.center = (Vector3)center.Clone();
			this.radius = Util.Abs(radius);
			this.normal = (Vector3)normal.Clone();
		} // Circle3(center, radius, normal)

		/// <summary>
		/// Initializing Constructor.
		/// </summary>
		/// <param name="center">Center of circle</param>
		/// <param name="radius">Radius</param>
		/// <param name="plane">plane. The normal from plane is used</param>
		public Circle3(
			Vector3 center,
			double radius,
			Plane plane)
		{
			this.center = (Vector3)center.Clone();
			this.radius = Util.Abs(radius);
			this.normal = (Vector3)plane.Normal.Clone();
		} // Circle3(center, radius, normal)

		/// <summary>
		/// Initializing Constructor - used for deserialization
		/// </summary>
		/// <param name="info">Serialization info</param>
		/// <param name="context">Serialization context</param>
		protected Circle3(
			SerializationInfo info,
			StreamingContext context)
		{
			this.center = (Vector3)info.GetValue(A.QW.L(3502), typeof(Vector3));
			this.radius = (double)info.GetValue(A.QW.L(3751), typeof(double));
			this.normal = (Vector3)info.GetValue(A.QW.L(3556), typeof(Vector3));
		} // Circle3(info, context)

		#endregion

		#region ITransformable Members

		/// <summary>
		/// Transforms the points.
		/// </summary>
		public void Transform(Matrix4 matrix)
		{
			// Only the center moves; radius and normal are left unchanged by the matrix.
			this.center.Transform(matrix);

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

			// The normal is rotated only when not already along the axis; it is not renormalized
			// here.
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
		public object Clone()
		{
			return new Circle3(
				this.center,
				this.radius,
				this.normal);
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
			info.AddValue(A.QW.L(3751), this.radius);
			info.AddValue(A.QW.L(3556), this.normal);
		} // GetObjectData(info, context)

		#endregion

		public void CopyValuesTo(Circle3 destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException(A.QW.L(359));
			}

			if (object.ReferenceEquals(destination, this) == true) return;

			// Vectors are copied into the destination's own instances, keeping its references.
			center.CopyValuesTo(destination.center);
			destination.radius = radius;
			normal.CopyValuesTo(destination.normal);
		} // CopyValuesTo(destination)


		/// <summary>
		/// Copies all values from another <see cref="Circle3" />.
		/// </summary>
		/// <param name="source">Circle to copy from</param>
		/// <remarks>Allows inheriters to override this method</remarks>
		public virtual void CopyValuesFrom(Circle3 source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException(A.QW.L(382));
			}

			if (object.ReferenceEquals(source, this) == true) return;

			source.CopyValuesTo(this);
		} // CopyValuesFrom(source)

		public Poly3 Discretize(int numberOfSegments)
		{
			Plane plane = new Plane(this.normal, 0.0);
			// The circle is built around the origin in the plane through the origin; the
			// inverse maps the polygon back and it is then moved to the center.
			Matrix4 p2d = plane.CreateInverseMatrix();

			Geo2D.Circle2 c2 = new Geo2D.Circle2(
				new Vector2(0, 0),
				this.radius);
			Poly3 d = new Poly3(c2.Discretize(numberOfSegments));
			d.Transform(p2d.Inverse());
			d.Translate(this.center);
			return d;
		} // Discretize(numberOfSegments)

		public Poly3 Discretize()
		{
			return this.Discretize(DefaultDiscretizationSegments);
		} // Discretize()
		#region Validation

		public bool UserValidation(
			UserValidationFlags flags,
			bool showUserMessage)
		{
			if ((flags & UserValidationFlags.ZeroSize) != 0)
			{
				// Only the radius is checked; the normal is not validated.
				if (Brivelin.CyMath.Util.NearZero(this.radius) == true)
				{
					if (showUserMessage)
					{
						DialogResult dr = MessageBox.Show(
							ResourceHelper.GetString(A.QW.L(2435)),
							ResourceHelper.GetString(A.QW.L(2597)),
							MessageBoxButtons.OK,
							MessageBoxIcon.Stop);
					}
					return false;
				}
			}

			return true;
		} // UserValidation(flags)
		#endregion
		#region Properties

		/// <summary>
		/// The center of the circle
		/// </summary>
		public Vector3 Center
		{
			get { return this.center; }
			// The center and normal setters store the given reference without cloning, so later
			// changes to that vector move this circle.
			set { this.center = value; }
		} // Center

		/// <summary>
		/// The radius of the circle
		/// </summary>
		public double Radius
		{
			get { return this.radius; }
			set { this.radius = Util.Abs(value); }
		} // Radius

		/// <summary>
		/// The Normal of the circle
		/// </summary>
		public Vector3 Normal
		{
			get { return this.normal; }
			set { this.normal = value; }
		} // Normal

		#endregion
	} // class Circle3
} // namespace Brivelin.CyMath.Geo3D
