using System;

using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;

using System.Runtime.Serialization;
using System.Windows.Forms;

namespace Brivelin.CyMath.Geo2D
{
	/// <summary>
	/// Represents an axis-aligned bounding box with x,y-coordinates.
	/// </summary>
	/// <remarks>
	/// <para>
	/// This class may be used to create an axis-aligned bounding box (BBox)
	/// or an array of bounding boxes in 2D.
	/// </para>
	/// <para>
	/// The bounding box is defined by its minimum vector coordinate and
	/// its maximum vector coordinate.
	/// </para>
	/// <para>
	/// The local coordinate system of this class is defined as follows:
	/// </para>
	/// <list type="table">
	/// <item>
	///		The x-axis points to the right.
	/// </item>
	/// <item>
	///		The y-axis points up.
	/// </item>
	/// </list>
	/// <para>
	/// If some of the, e.g. birds eye view that has a translated z-axis
	/// this has to be taken in consideration when transforming from the
	/// local to the global coordinate system.
	/// </para>
	/// <para>
	/// This class is serializable.
	/// </para>
	/// </remarks>
	[Serializable()]
	public class BBox2 : IGeo2D, ITransformable, ICloneable, ISerializable, ICopyable<BBox2>
	{
		#region Definitions

		/// <summary>
		/// Controls what UserValidation() validates.
		/// </summary>
		[Flags]
		public enum UserValidationFlags
		{
			/// <summary>
			/// No user validation. It will always return true.
			/// </summary>
			None = 0,
			/// <summary>
			/// Checks that the BBox has a valid size.
			/// </summary>
			ZeroSize = 0x01
		}

		#endregion // Definitions

		#region Construction and Destruction

		/// <summary>
		/// Creates a new Bounding Box with default values.
		/// </summary>
		/// <remarks>
		/// <para>The minimum vector is initialized to x = max.value,
		/// y = max.value.</para>
		/// <para>The maximum vector is initialized to x = min.value,
		/// y = min.value.</para>
		/// </remarks>
		public BBox2()
		{
			// The inverted extremes make an unset box report IsEmpty, and the first AddBounds call
			// replaces both corners with the added box's values.
			this.min = new Vector2();
			this.max = new Vector2();
			// Width and Height of such a box are negative, roughly -2 * double.MaxValue, so check
			// IsEmpty before using them.
			this.min.x = double.MaxValue;
			this.min.y = double.MaxValue;
			this.max.x = double.MinValue;
			this.max.y = double.MinValue;
		}

		/// <summary>
		/// Creates a new Bounding Box from the values passed into the
		/// method.
		/// </summary>
		/// <param name="x1">The x1 coordinate of the bounding box.</param>
		/// <param name="y1">The y1 coordinate of the bounding box.</param>
		/// <param name="x2">The x2 coordinate of the bounding box.</param>
		/// <param name="y2">The y2 coordinate of the bounding box.</param>
		public BBox2(double x1, double y1, double x2, double y2)
		{
			this.min = new Vector2();
			this.max = new Vector2();
			// Corners may be given in any order; for example (5, 1, 2, 7) gives min (2, 1) and max
			// (5, 7).
			this.min.x = Util.Min(x1, x2);
			this.min.y = Util.Min(y1, y2);
			this.max.x = Util.Max(x1, x2);
			this.max.y = Util.Max(y1, y2);
		}

		/// <summary>
		/// Creates a new Bounding Box from the Vector2 values passed into the
		/// method.
		/// </summary>
		/// <param name="min">The minimum vector of the bounding box.</param>
		/// <param name="max">The maximum vector of the bounding box.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Min and/or max are NULL.
		/// </exception>
		public BBox2(Vector2 min, Vector2 max)
		{
			// Both vectors are checked before anything is assigned, so a failed call leaves no
			// partly built box.
			if (min == null)
			{
				throw new BaseArgumentNullException(Strings.VectorNullMin, Strings.GeometryUtilProblem);
			}
			if (max == null)
			{
				throw new BaseArgumentNullException(Strings.VectorNullMax, Strings.GeometryUtilProblem);
			}
			this.min = new Vector2();
			this.max = new Vector2();
			// The passed vectors are read but never stored, so later changes to them do not move
			// this box.
			this.min.x = Util.Min(min.x, max.x);
			this.min.y = Util.Min(min.y, max.y);
			this.max.x = Util.Max(min.x, max.x);
			this.max.y = Util.Max(min.y, max.y);
		}

		/// <summary>
		/// Creates a far deep copy of the given BBox2.
		/// </summary>
		/// <param name="source">
		/// The BBox2 that should be copied.
		/// </param>
		/// <exception cref="BaseArgumentNullException">
		/// Source is NULL.
		/// </exception>
		public BBox2(BBox2 source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException(Strings.ShapeNullSource, Strings.CopyConstructorProblem);
			}
			// New vectors are made so that the copy and the source never share min or max.
			this.min = new Vector2(source.min);
			this.max = new Vector2(source.max);
			this.tag = source.tag;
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
		protected BBox2(SerializationInfo info, StreamingContext context)
		{
			// The tag is not part of the serialized data, so a deserialized box always has a null
			// tag.
			this.min = (Vector2)info.GetValue("Min", typeof(Vector2));
			this.max = (Vector2)info.GetValue("Max", typeof(Vector2));
		}

		#endregion // Serialization implementation

		#region IGeo2D implementation

		/// <summary>
		/// Transforms the bounding box with a transformation matrix.
		/// </summary>
		/// <param name="mat">The transformation matrix.</param>
		public void Transform(Matrix4 mat)
		{
			// Only the two corners are transformed, and min and max are not reordered afterwards,
			// so a transform that mirrors or rotates the box can leave min above max, which
			// IsEmpty then reports as empty.
			this.min.Transform(mat);
			this.max.Transform(mat);
		}

		/// <summary>
		/// Returns an equal but far copy of the bounding box.
		/// </summary>
		/// <returns>a far copy of this bounding box.</returns>
		public BBox2 GetBBox()
		{
			return new BBox2(this);
		}

		/// <summary>
		/// Translates the data of this bounding box with the given vector.
		/// </summary>
		/// <param name="dx">The delta x offset.</param>
		/// <param name="dy">The delta y offset.</param>
		public void Translate(double dx, double dy)
		{
			this.min.Translate(dx, dy);
			this.max.Translate(dx, dy);
		}

		/// <summary>
		/// Translates the data of this bounding box with the given vector.
		/// </summary>
		/// <param name="translation">The translation vector.</param>
		public void Translate(Vector2 translation)
		{
			this.Translate(translation.x, translation.y);
		}

		/// <summary>
		/// Rotates the bounding box around the coordinates origin.
		/// </summary>
		/// <param name="angle">The angle in radians. Positive rotates the
		/// bounding box counter-clockwise, negative will rotate it clockwise.
		/// </param>
		public void Rotate(double angle)
		{
			// A rotation moves only the two corners, so the result is no longer the box around the
			// rotated shape; for example, a 90 degree turn of min (0, 0) and max (2, 1) gives min
			// (0, 0) and max (-1, 2).
			this.Rotate(Vector2.zeroVector, angle);
		}

		/// <summary>
		/// Rotates the bounding box around a given center.
		/// </summary>
		/// <param name="center">The center for the rotation.</param>
		/// <param name="angle">The angle in radians. Positive rotates the
		/// bounding box counter-clockwise, negative will rotate it clockwise.
		/// </param>
		public void Rotate(Vector2 center, double angle)
		{
			// Min and max are not reordered after the turn, so Width or Height can come out
			// negative.
			this.min.Rotate(center, angle);
			this.max.Rotate(center, angle);
		}
		#endregion // IGeo2D implementation
		
		#region ICloneable, ICopyable implementation

		/// <summary>
		/// Creates a copy of the object. Used to provide a deep copy. See the
		/// interface definition for more details.
		/// </summary>
		/// <returns>
		/// An object that is a copy of this object.
		/// </returns>
		public object Clone()
		{
			return new BBox2(this);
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
		public void CopyValuesTo(BBox2 destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException(Strings.ShapeNullDestination, Strings.CopyProblem);
			}
			// Values are written into the destination's existing vectors, so any caller holding
			// those vectors sees the change. The tag is not copied.
			this.min.CopyValuesTo(destination.min);
			this.max.CopyValuesTo(destination.max);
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
		public virtual void CopyValuesFrom(BBox2 source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException(Strings.ShapeNullSource);
			}
			// A copy onto itself returns early, before any values are written.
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
			info.AddValue("Min", (Vector2)this.min);
			info.AddValue("Max", (Vector2)this.max);
		}

		#endregion // ISerializable implementation

		#region Object overrides

		/// <summary>
		/// Returns a string that lists the minimum and maximum coordinates of the bounding box.
		/// </summary>
		/// <returns>
		/// The string representation of this bounding box.
		/// </returns>
		public override string ToString()
		{
			return String.Format(Strings.BBoxFormat,
				this.min.x, this.min.y, this.max.x, this.max.y);
		}

		#endregion // Object overrides

		#region Class properties

		/// <summary>
		/// Returns whether the bounding box is empty (not set yet).
		/// </summary>
		/// <returns>
		/// True if the bounding box is empty, false otherwise.
		/// </returns>
		public bool IsEmpty
		{
			get
			{
				// A box whose two corners are nearly equal counts as empty even though it is a
				// valid single point.
				if (Vector2.NearEqual(this.min, this.max))
				{
					return true;
				}
				// Inverted corners, as in a newly constructed box, also count as empty.
				if ((this.min.x > this.max.x) || (this.min.y > this.max.y))
				{
					return true;
				}
				return false;
			}
		}

		/// <summary>
		/// Returns the width of the bounding box.
		/// </summary>
		/// <returns>
		/// Width = MAX.x - MIN.x.
		/// </returns>
		public double Width
		{
			get
			{
				return this.max.x - this.min.x;
			}
		}

		/// <summary>
		/// Returns the height of the bounding box.
		/// </summary>
		/// <returns>
		/// Height = MAX.y - MIN.y.
		/// </returns>
		public double Height
		{
			get
			{
				return this.max.y - this.min.y;
			}
		}

		/// <summary>
		/// Gets or sets the tag of this object. Can be used to store
		/// some application defined value, e.g. an instance ID of
		/// the bounding box (known as IID in this code).
		/// </summary>
		public object Tag
		{
			get
			{
				return this.tag;
			}
			set
			{
				this.tag = value;
			}
		}

		#endregion // Class properties

		#region Class methods

		/// <summary>
		/// Returns whether the given point is inside the bounding box.
		/// </summary>
		/// <param name="point">The point to be tested.</param>
		/// <returns>True if the point lies inside the box, false otherwise.
		/// </returns>
		/// <exception cref="BaseArgumentNullException">
		/// Point is null.
		/// </exception>
		public bool ContainsPoint(Vector2 point)
		{
			if (point == null)
			{
				throw new BaseArgumentNullException(Strings.VectorNullPoint, Strings.GeometryInvalidReference);
			}
			// The comparisons are strict, so a point lying exactly on an edge is outside.
			return ((this.min.x < point.x) && (point.x < this.max.x) &&
				(this.min.y < point.y) && (point.y < this.max.y));
		}

		/// <summary>
		/// Returns whether this bounding box is inside the given box.
		/// </summary>
		/// <param name="box">The box to be tested.</param>
		/// <returns>True if this box lies within the given box, false otherwise.</returns>
		/// <exception cref="BaseArgumentNullException">
		/// Box is null.
		/// </exception>
		public bool IsInside(BBox2 box)
		{
			if (box == null)
			{
				throw new BaseArgumentNullException(Strings.ShapeNullBox, Strings.GeometryInvalidReference);
			}
			// All four corners must lie strictly inside, so a box that shares an edge with the
			// given box is not inside it.
			if (box.ContainsPoint(new Vector2(this.min.x, this.max.y)))
			{
				if (box.ContainsPoint(new Vector2(this.max.x, this.max.y)))
				{
					if (box.ContainsPoint(new Vector2(this.max.x, this.min.y)))
					{
						if (box.ContainsPoint(new Vector2(this.min.x, this.min.y)))
						{
							return true;
						}
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Inflates (increases/decreases) the width and height of the bounding box.
		/// </summary>
		/// <param name="amount">
		/// The amount by which to expand/shrink horizontally and vertically.
		/// The signed value indicates if the bounding box should be bigger or smaller.
		/// </param>
		/// <remarks>
		/// Inflating the bounding box by a number given as 'amount' changes the size of the
		/// box in both direction (x, y) by 'amount / 2', so that inflating of 25 will result
		/// in an inflation of 12.5 and -0.5 will result in a shrinking of 0.25 in both
		/// directions.
		/// </remarks>
		public void Inflate(double amount)
		{
			// Each side moves by half the amount, so the width and height each change by the full
			// amount; for example, 4 adds 2 on every side. A negative amount larger than the size
			// leaves min above max.
			double halfAmount = amount / 2;
			this.min.x -= halfAmount;
			this.min.y -= halfAmount;
			this.max.x += halfAmount;
			this.max.y += halfAmount;
		}

		/// <summary>
		/// Returns whether a given bounding box intersects this bounding box.
		/// </summary>
		/// <param name="bBox">The bounding box to be tested.</param>
		/// <exception cref="BaseArgumentNullException">
		/// BBox is null.
		/// </exception>
		public bool Intersect(BBox2 bBox)
		{
			if (bBox == null)
			{
				throw new BaseArgumentNullException(Strings.ShapeNullBox, Strings.GeometryInvalidReference);
			}
			// The tests are not strict, so boxes that only touch along an edge or at a corner
			// count as intersecting.
			if ((bBox.min.y > this.max.y) || (bBox.max.y < this.min.y) ||
					  (bBox.max.x < this.min.x) || (bBox.min.x > this.max.x))
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// Calculates and returns the point that represents the center of this bounding box.
		/// </summary>
		/// <returns>
		/// Returns the center point of this bounding box.
		/// </returns>
		public Vector2 GetCenter()
		{
			return new Vector2(this.min.x + 0.5 * this.Width,
				this.min.y + 0.5 * this.Height);
		}

		/// <summary>
		/// The default set of validation flags.
		/// </summary>
		public const BBox2.UserValidationFlags defaultUserValidationFlags =
			UserValidationFlags.ZeroSize;
		/// <summary>
		/// The set of all validation flags.
		/// </summary>
		public const BBox2.UserValidationFlags allUserValidationFlags =
			UserValidationFlags.ZeroSize;

		/// <summary>
		/// Validates the user data in this bounding box.
		/// </summary>
		/// <param name="showUserMessage">
		/// True to show messages, false to do it silently.
		/// </param>
		/// <returns>
		/// True if validation was successful, false if otherwise.
		/// </returns>
		public bool UserValidation(UserValidationFlags flags, bool showUserMessage)
		{
			/// Check the zero surface flag.
			if ((flags & UserValidationFlags.ZeroSize) != 0)
			{
				// With showUserMessage true, a modal Windows Forms message box is shown; this call
				// blocks and must run on the UI thread.
				if (this.min.NearEqual(this.max) || Util.NearZero(this.Width) ||
					Util.NearZero(this.Height))
				{
					if (showUserMessage)
					{
						DialogResult result;
						result = MessageBox.Show(null,
							ResourceHelper.GetString(Strings.BB_ZeroSize),
							ResourceHelper.GetString(Strings.Error),
							MessageBoxButtons.OK, MessageBoxIcon.Error);
					}
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// Adds the limits of the given bounding box to this bounding box.
		/// </summary>
		/// <remarks>
		/// Can be used to increase the size of the bounding box in order to enclose
		/// a given bounding box/bounds.
		/// </remarks>
		/// <param name="bounds">
		/// The bounds that should be added to this bounding box.
		/// </param>
		public void AddBounds(BBox2 bounds)
		{
			// Each axis limit is widened separately. When this box is empty, as after the default
			// constructor, the result is exactly the added bounds.
			if (bounds.min.x < this.min.x)
				this.min.x = bounds.min.x;
			if (bounds.min.y < this.min.y)
				this.min.y = bounds.min.y;
			if (bounds.max.x > this.max.x)
				this.max.x = bounds.max.x;
			if (bounds.max.y > this.max.y)
				this.max.y = bounds.max.y;
		}

		/// <summary>
		/// Adds the limits of the given bounding box to this bounding box.
		/// </summary>
		/// <remarks>
		/// Can be used to increase the size of the bounding box in order to enclose
		/// a given bounding box/bounds.
		/// </remarks>
		/// <param name="bounds">
		/// The bounds that should be added to this bounding box.
		/// </param>
		public void AddBounds(BBox3 bounds)
		{
			// Only x and y are taken from the 3D box; its z range is ignored.
			if (bounds.min.x < this.min.x)
				this.min.x = bounds.min.x;
			if (bounds.min.y < this.min.y)
				this.min.y = bounds.min.y;
			if (bounds.max.x > this.max.x)
				this.max.x = bounds.max.x;
			if (bounds.max.y > this.max.y)
				this.max.y = bounds.max.y;
		}

		/// <summary>
		/// Creates an new 2D polygon which represents the underlying bounding box.
		/// At the moment the polygon is created without any holes in it.
		/// </summary>
		/// <returns>The created polygon.</returns>
		public Poly2 CreatePolygon()
		{
			#region Create the polygon shape and its outer contour

			Poly2 polygon = new Poly2();
			// The corners are added counter-clockwise when y points up: min, then (max.x, min.y),
			// then max, then (min.x, max.y). Clones are added so that the polygon never shares
			// this box's vectors.
			int i = polygon.Points.Add(this.min.Clone() as Vector2);
			int x1 = polygon.Points.Add(new Vector2(this.max.x, this.min.y));
			int j = polygon.Points.Add(this.max.Clone() as Vector2);
			int x2 = polygon.Points.Add(new Vector2(this.min.x, this.max.y));

			// The polygon has four points and the closing edge is implied by the Closed flag; the
			// first point is not repeated.
			polygon.Closed = true;
			#endregion // Create the polygon shape and its outer contour

			return polygon;
		}
		#endregion // Class methods

		#region Member data

		/// <summary>
		/// User tag. Can be used to store some application defined value, e.g.
		/// an instance ID of the bounding box (known as IID in this code).
		/// </summary>
		private Object tag;

		/// <summary>
		/// The minimum vector coordinate.
		/// </summary>
		public Vector2 			min;

		/// <summary>
		/// The maximum vector coordinate.
		/// </summary>
		public Vector2			max;
		#endregion // Member data
	}
}
