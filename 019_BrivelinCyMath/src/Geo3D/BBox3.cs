using System;
using System.Windows.Forms;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo3D
{
	/// <summary>
	/// A class  of 3D-Box (bounding box).
	/// </summary>
	[Serializable()]
	public class BBox3 : IGeo3D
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

		/// <summary>
		/// Public Fields
		/// </summary>
		public Vector3 min, max;

		#region Construction
		/// <summary>
		/// Default Constructor
		/// </summary>
		public BBox3()
		{
			this.min = new Vector3();
			this.max = new Vector3();
		} // BBox3()

		/// <summary>
		/// Initializing Constructor.
		/// </summary>
		/// <param name="minValue">min x, y, z values</param>
		/// <param name="maxValue">max x, y, z values</param>
		public BBox3(
			double minValue,
			double maxValue)
		{
			this.min = new Vector3(
				minValue,
				minValue,
				minValue);
			this.max = new Vector3(
				maxValue,
				maxValue,
				maxValue);
		} // BBox3(minValue, maxValue)

		/// <summary>
		/// Initializing Constructor.
		/// </summary>
		/// <param name="p1">point 1, ordering is automatically adjust to min/max</param>
		/// <param name="p2">point 2, ordering is automatically adjust to min/max</param>
		public BBox3(
			Vector3 p1,
			Vector3 p2)
			: this(p1.x, p1.y, p1.z, p2.x, p2.y, p2.z)
		{
		} // BBox3(p1, p2)

		/// <summary>Initializing Constructor.
		/// </summary>
		/// <param name="x1">x1 coordinate</param>
		/// <param name="y1">y1 coordinate</param>
		/// <param name="z1">z1 coordinate</param>
		/// <param name="x2">x2 coordinate</param>
		/// <param name="y2">y2 coordinate</param>
		/// <param name="z2">z2 coordinate</param>
		public BBox3(
			double x1,
			double y1,
			double z1,
			double x2,
			double y2,
			double z2)
		{
			// Each axis is ordered on its own, so min holds the smallest coordinates and max the
			// largest even if the corners were given crossed.
			this.min = new Vector3(Util.Min(x1, x2), Util.Min(y1, y2), Util.Min(z1, z2));
			this.max = new Vector3(Util.Max(x1, x2), Util.Max(y1, y2), Util.Max(z1, z2));
		} // BBox3(x1, x2, y1, y2, z1, z2)

		/// <summary>
		/// Initializing Constructor.
		/// </summary>
		/// <param name="srcBox">The source box to copy from</param>
		public BBox3(BBox3 srcBox)
		{
			if (srcBox == null)
			{
				throw new BaseArgumentNullException(A.QW.L(3663), A.QW.L(3676));
			}

			// Clones keep the new box independent of the source's vectors.
			this.min = (Vector3)srcBox.min.Clone();
			this.max = (Vector3)srcBox.max.Clone();
		} // BBox3(srcBox)

		#region Seriallization

		/// <summary>
		/// Initializing Constructor - used for deseriallization
		/// </summary>
		/// <param name="info">Serialization info</param>
		/// <param name="context">Serialization context</param>
		protected BBox3(
			SerializationInfo info,
			StreamingContext context)
		{
			// Keys must match those used in GetObjectData.
			this.min = (Vector3)info.GetValue(A.QW.L(3649), typeof(Vector3));
			this.max = (Vector3)info.GetValue(A.QW.L(3656), typeof(Vector3));
		} // BBox3(info, context)

		#endregion

		#endregion
		#region ITransformable Members

		/// <summary>
		/// Transforms the points.
		/// </summary>
		/// <param name="matrix">Transformation matrix</param>
		public void Transform(Matrix4 matrix)
		{
			this.min.Transform(matrix);
			// Only the two corners are transformed, so after a rotation min may exceed max on some
			// axis and the box no longer encloses the rotated content.
			this.max.Transform(matrix);
		} // Transform(matrix)

		/// <summary>
		/// Translates the points.
		/// </summary>
		/// <param name="translation">translation</param>
		public void Translate(Vector3 translation)
		{
			this.min.Translate(translation);
			this.max.Translate(translation);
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

			this.min.Rotate(center, axis, sinAngle, cosAngle);
			// Rotation moves just the two corners; min and max are not reordered afterward.
			this.max.Rotate(center, axis, sinAngle, cosAngle);
		} // Rotate(center, axis, angle)

		#endregion

		#region IBoundable Members

		/// <summary>
		/// Returns a boundable 3d box of the object.
		/// </summary>
		/// <returns>Returns a boundable 3d box of the object</returns>
		public BBox3 GetBBox()
		{
			// Returns a copy, so callers may modify the result without touching this box.
			return new BBox3(this);
		} // GetBBox()

		#endregion

		#region ICloneable Members

		/// <summary>
		/// Makes a deep copy of this object.
		/// </summary>
		/// <returns>Returns a deep copy of this object</returns>
		public object Clone()
		{
			return new BBox3(this);
		} // Clone()

		#endregion
		#region ISerializable Members

		/// <summary>
		/// Implements interface method <see cref="ISerializable" />
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamingContext</param>
		public virtual void GetObjectData(
			SerializationInfo info,
			StreamingContext context)
		{
			info.AddValue(A.QW.L(3649), this.min);
			info.AddValue(A.QW.L(3656), this.max);
		} // GetObjectData(info, context)

		#endregion
		public double Width
		{
			// Width, Depth and Height are negative if min exceeds max on that axis.
			get { return this.max.x - this.min.x; }
		} // Width

		public double Depth
		{
			get { return this.max.y - this.min.y; }
		} // Depth

		public double Height
		{
			get { return this.max.z - this.min.z; }
		} // Height
		public void CopyValuesTo(BBox3 destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException(A.QW.L(359));
			}

			if (object.ReferenceEquals(destination, this) == true) return;

			min.CopyValuesTo(destination.min);
			max.CopyValuesTo(destination.max);
		} // CopyValuesTo(destination)


		public void CopyValuesFrom(BBox3 source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException(A.QW.L(382));
			}

			if (object.ReferenceEquals(source, this) == true) return;

			source.CopyValuesTo(this);
		} // CopyValuesFrom(source)

		public bool UserValidation(
			UserValidationFlags flags,
			bool showUserMessage)
		{
			if ((flags & UserValidationFlags.ZeroSize) != 0)
			{
				// A box flat along any single axis fails this test.
				if ((min.NearEqual(max) == true)
					|| (Brivelin.CyMath.Util.NearZero(this.Width) == true)
					|| (Brivelin.CyMath.Util.NearZero(this.Depth) == true)
					|| (Brivelin.CyMath.Util.NearZero(this.Height) == true))
				{
					if (showUserMessage)
					{
						// The dialog result is ignored; the return value alone reports failure.
						DialogResult dr = MessageBox.Show(
							ResourceHelper.GetString(A.QW.L(2406)),
							ResourceHelper.GetString(A.QW.L(2597)),
							MessageBoxButtons.OK,
							MessageBoxIcon.Stop);
					}
					return false;
				}
			}

			return true;
		} // UserValidation(flags, showUserMessage)

		public Vector3 GetCenter()
		{
			// Center is min plus half the extent per axis; for min (0, 2, 4) and max (2, 6, 4) it
			// is (1, 4, 4).
			return new Vector3(
				min.x + 0.5 * this.Width,
				min.y + 0.5 * this.Depth,
				min.z + 0.5 * this.Height);
		} // GetCenter

		public void AddBounds(BBox3 bounds)
		{
			// Each axis grows independently; bounds must not be null and is expected to have min
			// not above max.
			if (bounds.min.x < this.min.x) this.min.x = bounds.min.x;
			if (bounds.min.y < this.min.y) this.min.y = bounds.min.y;
			if (bounds.min.z < this.min.z) this.min.z = bounds.min.z;

			if (bounds.max.x > this.max.x) this.max.x = bounds.max.x;
			if (bounds.max.y > this.max.y) this.max.y = bounds.max.y;
			if (bounds.max.z > this.max.z) this.max.z = bounds.max.z;
		} // AddBounds(bounds)
	} // class BBox3
} // namespace Brivelin.CyMath.Geo3D
