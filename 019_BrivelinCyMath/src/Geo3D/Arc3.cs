using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Geo2D = Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath.Geo3D
{
	/// <summary>
	/// A class of 3d Brivelin.CyMath.Geo3D.Arc3 object classes.
	/// </summary>
	/// <remarks>
	/// Positive angle means rotation around the normal,
	/// i.e. clockwise when looking in the opposite
	/// direction of the normal.
	/// </remarks>
	[Serializable()]
	public class Arc3 : IGeo3D
	{
		#region Defines

		/// <summary>
		/// Default number of segments to discretize the arc
		/// </summary>
		public const int DefaultDiscretizationSegments = 32;

		#endregion

		#region Fields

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
		/// Rotation angle for the X-axis, in radians
		/// </summary>
		private double angle;

		/// <summary>
		/// The normal of the ellipse plane
		/// </summary>
		private Vector3 normal;

		/// <summary>
		/// Directed start point of the arc
		/// </summary>
		private Vector3 startPoint;
		/// <summary>
		/// Directed end point of the arc
		/// </summary>
		private Vector3 endPoint;

		/// <summary>
		/// The start angle. This angle is always measured from the x-axis.
		/// </summary>
		private double startAngle;

		/// <summary>
		/// The sweep angle.
		/// Positive values mean a counter clockwise rotation, negative values
		/// a clock wise rotation.
		/// Zero sweep is defined as a clock-wise rotation.
		/// </summary>
		private double sweepAngle;
		#endregion

		#region Construction

		/// <summary>
		/// Default Constructor
		/// </summary>
		public Arc3()
		{
			// The default arc is a unit circle in the XY plane with start and end both at (1, 0,
			// 0) and zero sweep, so it is degenerate until points or angles are set.
			this.center = new Vector3(0, 0, 0);
			this.radiusX = 1;
			this.radiusY = 1;
			this.angle = 0;
			this.normal = (Vector3)Vector3.unitZ.Clone();

			this.startPoint = new Vector3(1, 0, 0);
			this.endPoint = new Vector3(1, 0, 0);
			this.startAngle = 0;
			this.sweepAngle = 0;
		} // Arc3()

		/// <summary>
		/// Initializing Constructor.
		/// </summary>
		/// <param name="center">center point</param>
		/// <param name="r1">radius x</param>
		/// <param name="r2">radius y</param>
		/// <param name="p1">start point, direction must correspond to the sign of r1</param>
		/// <param name="p2">end point, direction must correspond to the sign of r2</param>
		/// <param name="normal">normal</param>
		public Arc3(
			Vector3 center,
			double r1,
			double r2,
			Vector3 p1,
			Vector3 p2,
			Vector3 normal)
		{
			this.center = center;
			// Radii are stored as absolute values; a negative input only loses its sign here, it
			// does not flip the arc.
			this.radiusX = Util.Abs(r1);
			this.radiusY = Util.Abs(r2);
			this.startPoint = p1;
			this.endPoint = p2;
			this.normal = normal;
			// Angles are derived from the points, so this must run after center, radii, points and
			// normal are assigned; angle is still zero at this moment.
			CalculateAngles();
		} // Arc3(center, radius, startPoint, endPoint, normal)

		/// <summary>
		/// Initializing Constructor.
		/// </summary>
		/// <param name="center">center point</param>
		/// <param name="r1">radius x </param>
		/// <param name="r2">radius y </param>
		/// <param name="p1">start point</param>
		/// <param name="p2">end point</param>
		/// <param name="normal">normal</param>
		/// <param name="phi">rotation of the x-axis around the normal</param>
		public Arc3(
			Vector3 center,
			double r1,
			double r2,
			Vector3 p1,
			Vector3 p2,
			Vector3 normal,
			double phi)
			: this(center, r1, r2, p1, p2, normal)
		{
			// The angle is set after the chained constructor has already called CalculateAngles
			// with angle zero, so start and sweep angles are recomputed here for phi.
			this.angle = phi;
			CalculateAngles();
		} // Arc3(center, radiusX, radiusY, startPoint, endPoint, normal, angle)

		/// <summary>
		/// Initializing Constructor.
		/// </summary>
		/// <param name="center">center point</param>
		/// <param name="r1">radius x</param>
		/// <param name="r2">radius y</param>
		/// <param name="startAngle">two-dimensional start angle for the arc, </param>
		/// <param name="endAngle">two-dimensional end angle for the arc</param>
		/// <param name="normal">normal</param>
		/// <param name="angle">x-removal angle, rotation around the normal</param>
		public Arc3(
			Vector3 center,
			double r1,
			double r2,
			double startAngle,
			double endAngle,
			Vector3 normal,
			double angle)
		{
			this.center = center;
			this.radiusX = Util.Abs(r1);
			this.radiusY = Util.Abs(r2);
			this.startAngle = startAngle;
			// Sweep is end minus start, so endAngle below startAngle gives a negative, clockwise
			// sweep; for example start 0.5 and end 0.2 give a sweep of -0.3.
			this.sweepAngle = endAngle - startAngle;
			this.normal = normal;
			this.angle = angle;

			// The points are first built in the 2D plane around the origin and only then moved
			// into 3D by the matrix below.
			Geo2D.Arc2 geo2d = new Brivelin.CyMath.Geo2D.Arc2(
				radiusX,
				radiusY,
				this.angle,
				this.startAngle,
				this.sweepAngle);
			this.startPoint = new Vector3(geo2d.StartPoint);
			this.endPoint = new Vector3(geo2d.EndPoint);

			Matrix4 m = new Matrix4();
			// Rotation from the Z axis onto the normal comes before the translation to the center,
			// so points are rotated about the origin and then shifted.
			m.InitNormalRotated(Util.AxisType.ZAxis, normal);
			m.PostTranslate(center);
			this.startPoint.Transform(m);
			this.endPoint.Transform(m);
		} // Arc3(center, startPoint, endPoint, normal, angle)

		#region Serialization

		/// <summary>
		/// Initializing Constructor - used for deserialization
		/// </summary>
		/// <param name="info">Serialization info</param>
		/// <param name="context">Serialization context</param>
		protected Arc3(
			SerializationInfo info,
			StreamingContext context)
		{
			// Keys must match those written in GetObjectData exactly, or deserialization throws
			// for the missing entry.
			this.center = (Vector3)info.GetValue(A.QW.L(3502), typeof(Vector3));
			this.radiusX = (double)info.GetValue(A.QW.L(3515), typeof(double));
			this.radiusY = (double)info.GetValue(A.QW.L(3530), typeof(double));
			this.angle = (double)info.GetValue(A.QW.L(3545), typeof(double));
			this.normal = (Vector3)info.GetValue(A.QW.L(3556), typeof(Vector3));
			this.startPoint = (Vector3)info.GetValue(A.QW.L(3569), typeof(Vector3));
			this.endPoint = (Vector3)info.GetValue(A.QW.L(3590), typeof(Vector3));
			this.startAngle = (double)info.GetValue(A.QW.L(3607), typeof(double));
			this.sweepAngle = (double)info.GetValue(A.QW.L(3628), typeof(double));
		} // Arc3(SerializationInfo info, StreamingContext context)

		#endregion

		#endregion

		#region ITransformable Members

		/// <summary>
		/// Transforms the points.
		/// </summary>
		/// <param name="matrix">matrix</param>
		public void Transform(Matrix4 matrix)
		{
			this.center.Transform(matrix);
			this.startPoint.Transform(matrix);
			// Only points are transformed; normal, radii and angles stay as they were, so
			// rotations, scaling or shearing in the matrix leave them out of step with the points.
			this.endPoint.Transform(matrix);
		} // Transform(matrix)

		/// <summary>
		/// Translates the points.
		/// </summary>
		/// <param name="translation">translation</param>
		public void Translate(Vector3 translation)
		{
			this.center.Translate(translation);
			this.startPoint.Translate(translation);
			this.endPoint.Translate(translation);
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

			this.startPoint.Rotate(center, axis, sinAngle, cosAngle);
			this.endPoint.Rotate(center, axis, sinAngle, cosAngle);

			// The normal is rotated only when it does not already lie along the axis, since
			// rotating about itself would leave it unchanged anyway.
			if (!this.normal.NearEqual(axis))
			{
				this.normal.Rotate(Vector3.zeroVector, axis, sinAngle, cosAngle);
				// Normalizing removes length drift from the rotation; the returned length is not
				// used.
				double l = this.normal.Normalize();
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
			// Bounds come from an 8-segment polygon, so they are an approximation from sampled
			// points and can be smaller than the true curve extent.
			return this.Discretize(true, 8).GetBBox();
		} // GetBBox()

		#endregion

		#region ICloneable Members

		/// <summary>
		/// Makes a deep copy of this object.
		/// </summary>
		/// <returns>Returns a deep copy of this object</returns>
		public object Clone()
		{
			// Cloning goes through the point-based constructor, so start and sweep angles are
			// recomputed rather than copied.
			return new Arc3(
				this.center,
				this.radiusX,
				this.radiusY,
				this.startPoint,
				this.endPoint,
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
			info.AddValue(A.QW.L(3569), this.startPoint);
			info.AddValue(A.QW.L(3590), this.endPoint);
			info.AddValue(A.QW.L(3607), this.startAngle);
			info.AddValue(A.QW.L(3628), this.sweepAngle);
		} // GetObjectData(info, context)

		#endregion

		#region Methods

		public Poly3 Discretize(bool closePolygon)
		{
			return this.Discretize(closePolygon, DefaultDiscretizationSegments);
		} // Discretize(closeContour)


		/// <summary>
		/// The matrix is filled inside CalculateGeo2D with the mapping into the plane; its inverse
		/// maps the 2D polygon back into 3D.
		/// </summary>
		public Poly3 Discretize(bool closePolygon, int numberOfSegments)
		{
			Matrix4 m = new Matrix4();

			Geo2D.Arc2 geo2d = this.CalculateGeo2D(m);
			Poly3 res = new Poly3(geo2d.Discretize(closePolygon, numberOfSegments));
			// The 2D arc drops the center's offset along the normal, so it is added back first.
			res.Translate(new Vector3(0, 0, this.center.Transformed(m).z));

			res.Transform(m.Inverse());
			return res;
		} // Discretize(numberOfSegments)

		/// <summary>
		/// Recomputes start and sweep angles from the current points; call it after changing
		/// points, normal or radii.
		/// </summary>
		public void CalculateAngles()
		{
			Geo2D.Arc2 geo2d = this.CalculateGeo2D();
			this.startAngle = geo2d.StartAngle;
			this.sweepAngle = geo2d.SweepAngle;
		} // CalculateAngles

		#endregion

		#region Properties

		/// <summary>
		/// Center point of the arc
		/// </summary>
		public Vector3 Center
		{
			get { return this.center; }
		} // Center

		/// <summary>
		/// Radius X corresponds to the X-axis for angle = 0
		/// </summary>
		public double RadiusX
		{
			get { return this.radiusX; }
			// Setting a radius does not update the stored angles or points.
			set { this.radiusX = Util.Abs(value); }
		} // RadiusX

		/// <summary>
		/// Radius Y corresponds to the Y-axis for angle = 0
		/// </summary>
		public double RadiusY
		{
			get { return this.radiusY; }
			set { this.radiusY = Util.Abs(value); }
		} // RadiusY

		/// <summary>
		/// Directed start point of the arc.
		/// The direction corresponds to the radius1/2 sign.
		/// </summary>
		public Vector3 StartPoint
		{
			get { return this.startPoint; }
		} // StartPoint

		/// <summary>
		/// Directed end point of the arc.
		/// The direction corresponds to the radius1/2 sign.
		/// </summary>
		public Vector3 EndPoint
		{
			get { return this.endPoint; }
		} // EndPoint

		/// <summary>
		/// The two-dimensional start angle.
		/// This angle is always measured from the point center + (1, 0) in the rotation plane.
		/// </summary>
		public double StartAngle
		{
			get { return this.startAngle; }
		} // StartAngle

		/// <summary>
		/// The two-dimensional sweep angle in the rotation plane.
		/// Positive values mean a counter clockwise rotation, negative values
		/// a clock wise rotation.
		/// Zero sweep is defined as a clock-wise rotation.
		/// </summary>
		public double SweepAngle
		{
			get { return this.sweepAngle; }
		} // SweepAngle

		public double Angle
		{
			get { return this.angle; }
			set { this.angle = value; }
		} // Angle

		/// <summary>
		/// Normal - plane into which the arc is rotated
		/// </summary>
		public Vector3 Normal
		{
			get { return this.normal; }
		} // Normal

		#endregion

		/// <summary>
		/// Copies all values to another <see cref="Arc3" />.
		/// </summary>
		/// <param name="destination">Destination</param>
		public void CopyValuesTo(Arc3 destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException(A.QW.L(359));
			}

			// Copying onto itself is a no-op.
			if (object.ReferenceEquals(destination, this) == true) return;

			// Vectors are copied into the destination's existing instances, so references held to
			// them see the new values.
			this.center.CopyValuesTo(destination.center);
			destination.radiusX = this.radiusX;
			destination.radiusY = this.radiusY;
			destination.angle = this.angle;
			this.normal.CopyValuesTo(destination.normal);
			this.startPoint.CopyValuesTo(destination.startPoint);
			this.endPoint.CopyValuesTo(destination.endPoint);
			destination.startAngle = this.startAngle;
			destination.sweepAngle = this.sweepAngle;
		} // CopyValuesTo(destination)


		/// <summary>
		/// Copies all values from another <see cref="Arc3" />.
		/// </summary>
		/// <param name="source">Source to copy from</param>
		/// <remarks>Allows inheriters to override this method</remarks>
		public virtual void CopyValuesFrom(Arc3 source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException(A.QW.L(382));
			}

			if (object.ReferenceEquals(source, this) == true) return;

			source.CopyValuesTo(this);
		} // CopyValuesFrom(source)

		/// <summary>
		/// Calculates the two-dimensional arc that corresponds
		/// to this three dimensional arc.
		/// </summary>
		/// <returns>Two-dimensional arc</returns>
		private Geo2D.Arc2 CalculateGeo2D()
		{
			Matrix4 m4 = new Matrix4();
			return this.CalculateGeo2D(m4);
		} // CalculateGeo2D()

		/// <summary>
		/// Calculates the two-dimensional arc that corresponds
		/// to this three dimensional arc.
		/// </summary>
		/// <param name="matrix4">Transformation to two-dimensional space</param>
		/// <returns>Two-dimensional arc</returns>
		private Geo2D.Arc2 CalculateGeo2D(Matrix4 matrix4)
		{
			// The plane passes through the origin, so the center keeps an offset in 2D instead of
			// being moved to the origin.
			Plane plane = new Plane(this.normal, 0.0);
			// The caller's matrix is overwritten in place, which lets Discretize reuse it for the
			// way back.
			matrix4.CopyValuesFrom(plane.CreateInverseMatrix());

			Vector2 center = new Vector2(this.center.Transformed(matrix4));
			Vector2 start = new Vector2(this.startPoint.Transformed(matrix4));
			Vector2 end = new Vector2(this.endPoint.Transformed(matrix4));

			return new Geo2D.Arc2(
				center,
				this.radiusX,
				this.radiusY,
				start,
				end,
				this.angle);
		} // CalculateGeo2D(matrix)
	} // class Arc3
} // namespace Brivelin.CyMath.Geo3D
