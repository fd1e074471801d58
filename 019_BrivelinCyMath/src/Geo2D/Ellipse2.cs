using System;

using Brivelin.PrilaZo;
using Cyg = Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using System.Runtime.Serialization;

namespace Brivelin.CyMath.Geo2D
{
	#region Class definition
	/// <summary>
	/// This class defines a 2D ellipse.
	/// </summary>
	/// <remarks>
	/// <para>
	/// This class may be used to create an ellipse in 2D with arbitrary radius
	/// of the x and y axis.
	/// </para>
	/// <para>
	/// The local coordinate system of this class is defined as follows:
	/// </para>
	/// <list type="table">
	/// <item>
	///		<term>Center</term>
	///		<description>The center of the ellipse.</description>
	/// </item>
	/// <item>
	///		<term>RadiusX</term>
	///		<description>The radius of the ellipse along its horizontal line.</description>
	/// </item>
	/// <item>
	///		<term>RadiusY</term>
	///		<description>The radius of the ellipse along its vertical line.</description>
	/// </item>
	/// <item>
	///		<term>Angle</term>
	///		<description>The angle of the ellipse according to the horizontal axis.</description>
	/// </item>
	/// </list>
	/// <para>
	/// This class is serializable.
	/// </para>
	/// </remarks>
	#endregion // Class definition
	[Serializable()]
	public class Ellipse2 : IGeo2D, ITransformable, ICloneable, ISerializable, ICopyable<Ellipse2>
	{
		#region Class-internal offers
		
		/// <summary>
		/// Default number of segments for discretization.
		/// </summary>
		public const int DefaultDiscretizationSegments = 32;
		#endregion // Class-internal offers

		#region Construction and Destruction

		/// <summary>
		/// Creates a default ellipse.
		/// </summary>
		public Ellipse2()
		{
			this.center = new Vector2(0, 0);
			this.radiusX = 1.0;
			this.radiusY = 1.0;
			this.angle = 0.0;
		}

		/// <summary>
		/// Creates an ellipse with the given parameters.
		/// </summary>
		/// <param name="center">The center point of the ellipse.</param>
		/// <param name="radiusX">The horizontal radius of the ellipse.</param>
		/// <param name="radiusY">The verical radius of the ellipse.</param>
		public Ellipse2(Vector2 center, double radiusX, double radiusY)
		{
			// The given center is stored by reference, not copied.
			this.center = center;
			this.radiusX = Util.Abs(radiusX);
			this.radiusY = Util.Abs(radiusY);
			this.angle = 0.0;
		}

		/// <summary>
		/// Creates an ellipse with the given parameters.
		/// </summary>
		/// <param name="center">The center point of the ellipse.</param>
		/// <param name="radiusX">The horizontal radius of the ellipse.</param>
		/// <param name="radiusY">The verical radius of the ellipse.</param>
		/// <param name="angle">The angle of the ellipse to the horizontal axis.</param>
		public Ellipse2(Vector2 center, double radiusX, double radiusY,
			double angle)
		{
			this.center = center;
			// Negative radii are stored as their absolute values. The angle given to the
			// constructor is stored as is, without the normalization the Angle setter applies.
			this.radiusX = Util.Abs(radiusX);
			this.radiusY = Util.Abs(radiusY);
			this.angle = angle;
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source">The source to make a deep copy from.</param>
		public Ellipse2(Ellipse2 source)
		{
			this.center = new Vector2(source.center);
			this.radiusX = source.radiusX;
			this.radiusY = source.radiusY;
			this.angle = source.angle;
		}
		#endregion // Construction and Destruction

		#region Serialization implementation
		
		/// <summary>
		/// Protected serialization constructor. It is used by the .NET
		/// framework when de-serializing an object.
		/// </summary>
		/// <param name="info">
		/// The serialization info.
		/// </param>
		/// <param name="context">
		/// The serialization context.
		/// </param>
		protected Ellipse2(SerializationInfo info, StreamingContext context)
		{
			this.center = (Vector2)info.GetValue("Center", typeof(Vector2));
			this.radiusX = (double)info.GetValue("RadiusX", typeof(double));
			this.radiusY = (double)info.GetValue("RadiusY", typeof(double));
			this.angle = (double)info.GetValue("Angle", typeof(double));
		}

		#endregion // Serialization implementation

		#region IGeo2D implementation
		
		/// <summary>
		/// Transforms the ellipse with a transformation matrix.
		/// </summary>
		/// <param name="matrix">The transformation matrix.</param>
		public void Transform(Matrix4 matrix)
		{
			// Only the center is transformed; the radii and the angle are left as they are.
			this.center.Transform(matrix);
		}

		/// <summary>
		/// Returns an axis aligned bounding box for this ellipse.
		/// </summary>
		/// <returns>Bounding box</returns>
		public BBox2 GetBBox()
		{
			// The box is built around the origin from the half extents of the rotated ellipse,
			// and then moved to the center.
			double cos = Util.Cos(this.angle);
			double sin = Util.Sin(this.angle);
			double halfWidth = Math.Sqrt(this.radiusX * cos * this.radiusX * cos + this.radiusY * sin * this.radiusY * sin);
			double halfHeight = Math.Sqrt(this.radiusX * sin * this.radiusX * sin + this.radiusY * cos * this.radiusY * cos);
			// Adjust bbox according to the angle of the ellipse
			BBox2 bbox = new BBox2(-halfWidth, -halfHeight, halfWidth, halfHeight);
			bbox.Translate(this.center);
			return bbox;
		}

		/// <summary>
		/// Translates this ellipse with the given vector.
		/// </summary>
		/// <param name="dx">Delta x offset.</param>
		/// <param name="dy">Delta y offset.</param>
		public void Translate(double dx, double dy)
		{
			this.center.Translate(dx, dy);
		}

		/// <summary>
		/// Translates this ellipse with the given vector.
		/// </summary>
		/// <param name="translation">Translation offset vector.</param>
		public void Translate(Vector2 translation)
		{
			this.Translate(translation.x, translation.y);
		}

		/// <summary>
		/// Rotates this ellipse around the coordinates origin.
		/// </summary>
		/// <param name="angle">The angle in radiants. Positive rotates the ellipse
		/// counter-clockwise, negative will rotate it clockwise.</param>
		public void Rotate(double angle)
		{
			this.Rotate(Vector2.zeroVector, angle);
		}

		/// <summary>
		/// Rotates this ellipse around a given center.
		/// </summary>
		/// <param name="center">The center for the rotation.</param>
		/// <param name="angle">The angle in radiants. Positive rotates the ellipse
		/// counter-clockwise, negative will rotate it clockwise.</param>
		public void Rotate(Vector2 center, double angle)
		{
			this.center.Rotate(center, angle);
			this.angle += angle;
		}
		#endregion // IGeo2D implementation

		#region ICloneable, ICopyable implementation
		
		/// <summary>
		/// Creates a copy of the object. Used to provide a shallow copy. See the
		/// interface definition for more details.
		/// </summary>
		/// <returns>
		/// An object that is a copy of this object.
		/// </returns>
		public object Clone()
		{
			// Clone gives the new ellipse its own copy of the center vector.
			return new Ellipse2(new Vector2(center), radiusX, radiusY, angle);
		}

		/// <summary>
		/// Copies the contained values of this class to the passed destination object. See
		/// the interface definition about how to implement it in derived classes.
		/// </summary>
		/// <param name="destination">
		/// The destination object that where the values should be copied to.
		/// </param>
		/// <exception cref="BaseArgumentNullException">
		/// Destination is NULL.
		/// </exception>
		public void CopyValuesTo(Ellipse2 destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException(Strings.ShapeNullDestination);
			}
			if (object.ReferenceEquals(destination, this))
			{
				// self-assignment check
				return;
			}
			this.center.CopyValuesTo(destination.center);
			destination.radiusX = this.radiusX;
			destination.radiusY = this.radiusY;
			destination.angle = this.angle;
		}

		/// <summary>
		/// Copies the values from the passed source object to this object. See the interface
		/// definition for more details about how to implement this function in derived classes.
		/// </summary>
		/// <param name="source">
		/// The object from where the values should be copied.
		/// </param>
		/// <exception cref="BaseArgumentNullException">
		/// Source is NULL.
		/// </exception>
		public void CopyValuesFrom(Ellipse2 source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException(Strings.ShapeNullSource);
			}
			if (object.ReferenceEquals(source, this))
			{
				// self-assignment check
				return;
			}
			source.CopyValuesTo(this);
		}
		#endregion // ICloneble, ICopyable implementation

		#region ISerializable Members

		/// <summary>
		/// GetObjectData is called by the formatter when serializing an object.
		/// While serialization we tell the formatter the type and all values
		/// that are required for the desired object. The constructor handles
		/// the deserialization stuff. We are using the new assembly
		/// attributes that are recommended since Framework 1.1 and ignore the
		/// strongly typed name of this class's type.
		/// In the case of deserialization of an object with an older version of
		/// an assembly we may support this in the constructor in future versions
		/// by doing version checking. Since Framework 1.1 formatter do 
		/// automatically check the versions of an deserialized assembly.
		/// As we are inheriting from other serializable classes
		/// we must indicate to serialize our parent classes too.
		/// </summary>
		/// <param name="info">
		/// The serialization info.
		/// </param>
		/// <param name="context">
		/// The serialization context.
		/// </param>
		public virtual void GetObjectData(SerializationInfo info,
			StreamingContext context)
		{
			info.AddValue("Center", (Vector2)this.center);
			info.AddValue("RadiusX", this.radiusX);
			info.AddValue("RadiusY", this.radiusY);
			info.AddValue("Angle", this.angle);
		}

		#endregion // ISerializable implementation

		#region Class properties

		/// <summary>
		/// Gets or sets the center point of the ellipse.
		/// </summary>
		public Vector2 Center
		{
			get { return this.center; }
			set { this.center = value; }
		}

		/// <summary>
		/// Gets or sets the radius of the ellipse along its horizontal axis.
		/// </summary>
		public double RadiusX
		{
			get { return this.radiusX; }
			set { this.radiusX = Util.Abs(value); }
		}

		/// <summary>
		/// Gets or sets the radius of the ellipse along its vertical axis.
		/// </summary>
		public double RadiusY
		{
			get { return this.radiusY; }
			set { this.radiusY = Util.Abs(value); }
		}

		/// <summary>
		/// Gets or sets the angle of the ellipse (value is normalized in the range from 0 to 360°).
		/// </summary>
		public double Angle
		{
			get { return this.angle; }
			// The setter normalizes the angle, unlike the constructor and deserialization, which
			// store the value as given.
			set { this.angle = Util.NormalizeAngle(value); }
		}
		#endregion // Class properties

		#region Class methods

		/// <summary>
		/// Returns the top-left and the bottom-right corners of this ellipse.
		/// </summary>
		/// <param name="topLeft">The top-left corner of this ellipse.</param>
		/// <param name="bottomRight">The bottom-right corner of this ellipse.</param>
		public void GetCorners(out Vector2 topLeft, out Vector2 bottomRight)
		{
			// The corners are worked out in the ellipse's own axes first, then rotated by angle
			// about the origin, and only then moved to the center; the order matters, because
			// turning after the move would rotate around the world origin instead.
			topLeft = new Vector2(-this.radiusX, this.radiusY);
			bottomRight = new Vector2(this.radiusX, -this.radiusY);
			topLeft.Rotate(this.angle);
			bottomRight.Rotate(this.angle);
			topLeft.Translate(this.center);
			bottomRight.Translate(this.center);
		}

		/// <summary>
		/// Returns the point this ellipse that is is located on the given angle.
		/// It is recommended to use CalculatePoint() for better performance.
		/// </summary>
		/// <param name="phi">The angle of the requested point.</param>
		public Vector2 CalculatedPoint(double phi)
		{
			Vector2 point = new Vector2();
			CalculatePoint(phi, point);
			return point;
		}

		/// <summary>
		/// Calculates the point that is located on the given angle on this ellipse.
		/// </summary>
		/// <param name="phi">The angle of the requested point.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Result is null.
		/// </exception>
		public void CalculatePoint(double phi, Vector2 resultingPoint)
		{
			if (resultingPoint == null)
			{
				throw new BaseArgumentNullException(Strings.ResultIsNull);
			}
			// Phi is the parameter angle in the ellipse's own frame, not the polar angle of the
			// resulting point.
			resultingPoint.x = Util.Cos(phi) * this.radiusX;
			resultingPoint.y = Util.Sin(phi) * this.radiusY;
			// Rotate is applied before Translate so that the rotation is about the ellipse center.
			resultingPoint.Rotate(this.angle);
			resultingPoint.Translate(this.center);
		}
		#endregion // Class methods

		#region Discretization

		/// <summary>
		/// Discretizes the ellipse into a polygon.
		/// </summary>
		/// <returns>The resulting polygon.</returns>
		public Poly2 Discretize()
		{
			return this.Discretize(DefaultDiscretizationSegments);
		}

		/// <summary>
		/// Discretizes the ellipse into a polygon, with or without explicit closing
		/// of the polygon.
		/// </summary>
		/// <param name="explicitlyClosePolygon">
		/// Denotes whether the polygon should be closed explicitly.
		/// </param>
		public Poly2 Discretize(bool explicitlyClosePolygon)
		{
			return this.Discretize(
				new DiscretizationParams(explicitlyClosePolygon));
		}

		/// <summary>
		/// Discretizes (discretizes) the ellipse into a polygon.
		/// </summary>
		/// <param name="numberOfSegments">The number of segments.</param>
		/// <returns>The resulting polygon.</returns>
		public Poly2 Discretize(int numberOfSegments)
		{
			return this.Discretize(new DiscretizationParams(numberOfSegments));
		}

		/// <summary>
		/// Discretizes the ellipse into a polygon, using the given arguments.
		/// </summary>
		/// <param name="numberOfSegments">
		/// The number of segments.
		/// </param>
		/// <param name="startAngle">
		/// The initial angle of the ellipse where the discretization should start.
		/// Value in the range of [0°, ..., 360°] and in radians.
		/// </param>
		/// <param name="sweepAngle">
		/// The angle of the ellipse that should be used for discretization.
		/// Value in the range of [0°, ..., 360°] and in radians.
		/// </param>
		/// <remarks>
		/// For a full discretization of the ellipse the startAngle sould be set to 0 and
		/// the sweepAngle to 360° (2*PI).
		/// </remarks>
		/// <returns>
		/// The resulting discretized object.
		/// </returns>
		internal Poly2 Discretize(int numberOfSegments,
			double startAngle, double sweepAngle)
		{
			return this.Discretize(new DiscretizationParams(numberOfSegments,
				startAngle, sweepAngle));
		}

		/// <summary>
		/// Discretizes the ellipse into a polygon using the given arguments.
		/// </summary>
		/// <param name="dp">
		/// The discretization parameters.
		/// </param>
		/// <returns>
		/// The resulting discretized object.
		/// </returns>
		internal Poly2 Discretize(DiscretizationParams dp)
		{
			#region Calculate points
			Vector2List resultingPoints = new Vector2List();
			/// Calculate the discretized points on the ellipse
			double phi = dp.StartAngle;
			// A NumberOfSegments of zero would divide by zero here.
			double deltaAngle = dp.SweepAngle / dp.NumberOfSegments;
			// With explicit closing, one extra point is added at the end of the sweep, as in
			// Circle2.Discretize.
			for (int i = 0;
				i < (dp.ExplicitlyClosePolygon ? dp.NumberOfSegments + 1 : dp.NumberOfSegments);
				i++)
			{
				resultingPoints.Add(CalculatedPoint(phi));
				phi += deltaAngle;
			}
			#endregion // Calculate points

			return new Poly2(resultingPoints, dp.SetPolygonClosed);
		}
		#endregion // Discretization

		#region Member data
		
		/// <summary>
		/// The center point of the ellipse.
		/// </summary>
		private Vector2 center;

		/// <summary>
		/// The double value of the horizontal axis of the ellipse.
		/// </summary>
		private double radiusX;

		/// <summary>
		/// The double value of the vertival axis of the ellipse.
		/// </summary>
		private double radiusY;

		/// <summary>
		/// The rotation angle relative to the horizontal axis of the ellipse.
		/// </summary>
		private double angle;
		#endregion // Member data
	}
} // namespace Brivelin.CyMath.Geo2D
