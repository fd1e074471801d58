using System;

using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;

using System.Runtime.Serialization;

namespace Brivelin.CyMath.Geo2D
{
	/// <summary>
	/// This class describes a circle by its center and its radius.
	/// </summary>
	[Serializable()]
	public class Circle2 : IGeo2D, ITransformable, ICloneable, ISerializable, ICopyable<Circle2>
	{
		#region Construction and Destruction

		/// <summary>
		/// Creates a circle with its defaults. The radius is 1 and the point zero.
		/// </summary>
		public Circle2()
		{
			this.center = new Vector2(0,0);
			this.radius = 1.0;
		}

		/// <summary>
		/// Creates a circle using the values passed.
		/// </summary>
		/// <param name="center">The initial center.</param>
		/// <param name="radius">The initial radius.</param>
		public Circle2(Vector2 center, double radius)
		{
			// The given vector is stored as is, not copied, so moving this circle also moves the
			// caller's vector.
			this.center = center;
			// A negative radius is stored as its absolute value; for example, -3 becomes 3.
			this.radius = Util.Abs(radius);
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source">The source to make a deep copy from.</param>
		public Circle2(Circle2 source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException(Strings.ShapeNullSource);
			}
			// The copy constructor makes a new center vector, unlike the (center, radius)
			// constructor.
			this.center = new Vector2(source.center);
			this.radius = source.radius;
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
		protected Circle2(SerializationInfo info, StreamingContext context)
		{
			this.center = (Vector2)info.GetValue("Center", typeof(Vector2));
			this.radius = (double)info.GetValue("Radius", typeof(double));
		}

		#endregion // Serialization implementation

		#region IGeo2D implementation
		
		/// <summary>
		/// Transforms the circle with a transformation matrix.
		/// </summary>
		/// <param name="matrix">The transformation matrix.</param>
		public void Transform(Matrix4 matrix)
		{
			// Only the center is transformed, so a scaling matrix leaves the radius unchanged.
			this.center.Transform(matrix);
		}

		/// <summary>
		/// Returns a bounding box for this circle.
		/// </summary>
		/// <returns>Bounding box</returns>
		public BBox2 GetBBox()
		{
			// For center (1, 2) and radius 3, the box runs from (-2, -1) to (4, 5).
			return new BBox2(this.center.x - this.radius, this.center.y - this.radius,
				this.center.x + this.radius, this.center.y + this.radius);
		}

		/// <summary>
		/// Translates the data of this circle with the given vector.
		/// </summary>
		/// <param name="dx">The delta x offset.</param>
		/// <param name="dy">The delta y offset.</param>
		public void Translate(double dx, double dy)
		{
			this.center.Translate(dx, dy);
		}

		/// <summary>
		/// Translates the data of this circle with the given vector.
		/// </summary>
		/// <param name="translation">The translation vector.</param>
		public void Translate(Vector2 translation)
		{
			this.Translate(translation.x, translation.y);
		}

		/// <summary>
		/// Rotates the circle around the coordinates origin.
		/// </summary>
		/// <param name="angle">The angle in radiants. Positive rotates the circle
		/// counter-clockwise, negative will rotate it clockwise.</param>
		public void Rotate(double angle)
		{
			this.Rotate(Vector2.zeroVector, angle);
		}

		/// <summary>
		/// Rotates the circle around a given center.
		/// </summary>
		/// <param name="center">The center for the rotation.</param>
		/// <param name="angle">The angle in radiants. Positive rotates the circle
		/// counter-clockwise, negative will rotate it clockwise.</param>
		public void Rotate(Vector2 center, double angle)
		{
			this.center.Rotate(center, angle);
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
			// Clone gives the new circle its own copy of the center vector.
			return new Circle2(new Vector2(center), radius);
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
		public void CopyValuesTo(Circle2 destination)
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
			// Values go into the destination's existing center vector, so any reference to it held
			// elsewhere sees the change.
			this.center.CopyValuesTo(destination.center);
			destination.radius = this.radius;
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
		public virtual void CopyValuesFrom(Circle2 source)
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
			info.AddValue("Radius", this.radius);
		}

		#endregion // ISerializable implementation

		#region Class properties

		/// <summary>
		/// Gets or sets the center point of the circle.
		/// </summary>
		public Vector2 Center
		{
			get { return this.center; }
			set { this.center = value; }
		}

		/// <summary>
		/// Gets or sets the radius of the circle.
		/// </summary>
		public double Radius
		{
			get { return this.radius; }
			// The setter keeps the radius non-negative, in the same way as the constructor.
			set { this.radius = Util.Abs(value); }
		}

		#endregion // Class properties

		#region Class methods

		/// <summary>
		/// Returns the top-left and the bottom-right corners of this circle.
		/// </summary>
		/// <param name="topLeft">The top-left corner of this circle.</param>
		/// <param name="bottomRight">The bottom-right corner of this circle.</param>
		public void GetCorners(out Vector2 topLeft, out Vector2 bottomRight)
		{
			// Here "top" means the larger y, because the y-axis points up.
			topLeft = new Vector2(this.center.x - this.radius, this.center.y + this.radius);
			bottomRight = new Vector2(this.center.x + this.radius, this.center.y - this.radius);
		}

		/// <summary>
		/// Returns the point this circle that is on the given angle. It is recommended to
		/// use CalculatePoint() for better performance.
		/// </summary>
		/// <param name="phi">The angle of the requested point.</param>
		public Vector2 CalculatedPoint(double phi)
		{
			Vector2 point = new Vector2();
			CalculatePoint(phi, point);
			return point;
		}

		/// <summary>
		/// Calculates the point that is located on the given angle on this circle.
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
			// Phi is in radians and measured counter-clockwise from the +x axis; phi = 0 gives
			// (center.x + radius, center.y).
			resultingPoint.x = this.center.x + Util.Cos(phi) * this.radius;
			resultingPoint.y = this.center.y + Util.Sin(phi) * this.radius;
		}
		#endregion // Class methods

		#region Class-internal offers
		
		/// <summary>
		/// Default number of segments for discretization.
		/// </summary>
		public const int DefaultDiscretizationSegments = 32;
		#endregion // Class-internal offers

		#region Discretization

		/// <summary>
		/// Dissects (discretizes) the circle into a polygon.
		/// </summary>
		/// <returns>The resulting polygon.</returns>
		public Poly2 Discretize()
		{
			return this.Discretize(DefaultDiscretizationSegments);
		}

		/// <summary>
		/// Discretizes the circle into a polygon, with or without explicit closing
		/// of the polygon.
		/// </summary>
		/// <param name="explicitlyClosePolygon">
		/// Denotes whether the polygon should be closed explicitly.
		/// </param>
		public Poly2 Discretize(bool explicitlyClosePolygon)
		{
			return this.Discretize(new DiscretizationParams(explicitlyClosePolygon));
		}

		/// <summary>
		/// Dissects (discretizes) the circle into a polygon.
		/// </summary>
		/// <param name="numberOfSegments">The number of segments.</param>
		/// <returns>The resulting polygon.</returns>
		public Poly2 Discretize(int numberOfSegments)
		{
			return this.Discretize(new DiscretizationParams(numberOfSegments));
		}

		/// <summary>
		/// Dissects (discretizes) the circle into a polygon, using the given arguments.
		/// </summary>
		/// <param name="numSegments">
		/// The number of segments.
		/// </param>
		/// <param name="startAngle">
		/// The initial angle of the circle where the discretization should start. Value in the
		/// range of [0°, ..., 360°] and in radians.
		/// </param>
		/// <param name="sweepAngle">
		/// The angle of the circle that should be used for discretization. Value in the range
		/// of [0°, ..., 360°] and in radians.
		/// </param>
		/// <remarks>
		/// For a full dissection of the circle the startAngle sould be set to 0 and
		/// the sweepAngle to 360° (2*PI).
		/// </remarks>
		/// <returns>
		/// The resulting discretized object.
		/// </returns>
		internal Poly2 Discretize(int numSegments, double startAngle,
			double sweepAngle)
		{
			return this.Discretize(new DiscretizationParams(numSegments,
				startAngle, sweepAngle));
		}

		/// <summary>
		/// Dissects (discretizes) the circle into a polygon, using the given arguments.
		/// </summary>
		/// <param name="dp">
		/// The discretization params.
		/// </param>
		/// <returns>
		/// The resulting discretized object.
		/// </returns>
		public Poly2 Discretize(DiscretizationParams dp)
		{
			#region Calculate points
			Vector2List resultingPoints = new Vector2List();
			// Calculate the discretized points on the circle
			double angle = dp.StartAngle;
			// For the default of 32 segments over a full circle, each step is 2*PI/32, about 0.196
			// rad. A NumberOfSegments of zero would divide by zero here.
			double deltaAngle = dp.SweepAngle / dp.NumberOfSegments;
			// With explicit closing, one extra point is added at StartAngle + SweepAngle; for a
			// full circle this repeats the first point, giving 33 points for 32 segments.
			for (int i = 0;
				i < (dp.ExplicitlyClosePolygon ? dp.NumberOfSegments + 1: dp.NumberOfSegments);
				++i)
			{
				int x = resultingPoints.Add(CalculatedPoint(angle));
				angle += deltaAngle;
			}
			#endregion // Calculate points

			// Whether the polygon is flagged closed is taken from dp, separately from the explicit
			// closing point.
			return new Poly2(resultingPoints, dp.SetPolygonClosed);
		}
		#endregion // Discretization

		#region Member data
		private Vector2 center;
		private double radius;
		#endregion // Member data
	}
} // namespace Brivelin.CyMath.Geo2D
