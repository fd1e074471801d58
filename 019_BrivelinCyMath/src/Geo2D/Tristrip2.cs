using System;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;

namespace Brivelin.CyMath.Geo2D {

	using Brivelin.PrilaZo;
	using Collections;

	/// <summary>
	/// Represents a tristip primitive.
	/// </summary>
	[Serializable]
	public class Tristrip2 : IGeo2D, ITransformable, ICloneable, ISerializable, ICopyable<Tristrip2> {
		//
		// Public methods
		//

		/// <summary>
		/// Initializes a new empty instance of <see cref="Tristrip2"/> class 
		/// which will be the start of construction of 
		/// an instance of <see cref="Tristrip2"/> class.
		/// </summary>
		public Tristrip2() {
			// Starts with no points, so GetBBox throws and ToGraphicsPath returns an empty path
			// until at least three points are added.
			this.points = new Vector2List();
		}

		/// <summary>
		/// Initializes a new instance of <see cref="Tristrip2"/> class
		/// that contains elements copied from the specified <see cref="Vector2List"/>.
		/// </summary>
		/// <param name="points">The <see cref="Vector2List"/> whose 
		/// elements are copied to the new <see cref="Tristrip2"/>.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Parameter <paramref name="points"/> can not be <see langword="null"/>.
		/// </exception>
		public Tristrip2(Vector2List points) {
			if (points == null)
				throw new BaseArgumentNullException("points"); //$NON-NLS-1$

			// Deep copy
			this.points = points.Copy();
		}

		/// <summary>
		/// Initializes a new instance of <see cref="Tristrip2"/> class
		/// that contains elements copied from the specified <see cref="Tristrip2"/>.
		/// </summary>
		/// <param name="tristrip">The <see cref="Tristrip2"/> whose 
		/// elements are copied to the new <see cref="Tristrip2"/>.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Parameter <paramref name="tristrip"/> can not be <see langword="null"/>.
		/// </exception>
		public Tristrip2(Tristrip2 tristrip) {
			if (tristrip == null)
				throw new BaseArgumentNullException("tristrip"); //$NON-NLS-1$

			// Deep copy
			this.points = tristrip.points.Copy();
		}

		/// <summary>
		/// Serialization ctor.
		/// </summary>
		/// <param name="info">Serialized data.</param>
		/// <param name="context">Streaming context.</param>
		protected Tristrip2(SerializationInfo info, StreamingContext context) {
			// The key must match the one written in GetObjectData, or deserialization cannot find
			// the points.
			this.points = (Vector2List)info.GetValue("points", typeof(Vector2List)); //$NON-NLS-1$
		}

		/// <summary>
		/// Multiply this <see cref="Tristrip2"/> by <paramref name="matrix"/>. 
		/// </summary>
		/// <param name="matrix">Transformation matrix.</param>
		public void Transform(Matrix4 matrix) {
			// The count is read once, so the loop assumes the point list does not change size
			// while it runs.
			int count = this.points.Count;
			for(int i = 0; i < count; ++i)
				this.points[i].Transform(matrix);
		}

		/// <summary>
		/// Gets the <see cref="BBox2"/>.
		/// </summary>
		/// <returns>Bounding box.</returns>
		public BBox2 GetBBox() {
			// A strip needs at least three points to form a triangle, so smaller strips get an
			// exception instead of a box.
			this.CheckPointCount();
			// Min starts at the largest double and max at the smallest, so the first point
			// replaces both. For example, points (1,5), (3,2) and (0,4) give min (0,2) and max
			// (3,5).
			Vector2 min = new Vector2(Double.MaxValue, Double.MaxValue);
			Vector2 max = new Vector2(Double.MinValue, Double.MinValue);
			foreach(Vector2 point in this.points) {
				min.x = Util.Min(min.x, point.x);
				min.y = Util.Min(min.y, point.y);
				max.x = Util.Max(max.x, point.x);
				max.y = Util.Max(max.y, point.y);
			}
			return new BBox2(min, max);
		}

		/// <summary>
		/// Tanslates this <see cref ="Tristrip2"/> by <paramref name="dx"/> 
		/// and <paramref name="dy"/> in screen space.
		/// </summary>
		/// <param name="dx">X coordinate of translation vector.</param>
		/// <param name="dy">Y coordinate of translation vector.</param>
		public void Translate(double dx, double dy) {
			foreach(Vector2 point in this.points)
				point.Translate(dx, dy);
		}

		/// <summary>
		/// Translates this <see cref ="Tristrip2"/> by <paramref name="translation"/>.
		/// </summary>
		/// <param name="translation">Translation vector.</param>
		public void Translate(Vector2 translation) {
			this.Translate(translation.x, translation.y);
		}

		/// <summary>
		/// Rotates this <see cref ="Tristrip2"/> 
		/// around <see cref ="Vector2.zeroVector"/>.
		/// </summary>
		/// <param name="angle">Rotation angle in radians.</param>
		public void Rotate(double angle) {
			this.Rotate(Vector2.zeroVector, angle);
		}

		/// <summary>
		/// Rotates this <see cref ="Tristrip2"/>.
		/// </summary>
		/// <param name="center">Rotation center.</param>
		/// <param name="angle">Rotation angle in radians.</param>
		public void Rotate(Vector2 center, double angle) {
			// Sine and cosine are computed once and shared by every point instead of being
			// recomputed per vertex.
			double sAngle = Util.Sin(angle);
			double cAngle = Util.Cos(angle);
			foreach(Vector2 point in this.points)
				point.Rotate(center, sAngle, cAngle);
		}

		/// <summary>
		/// Creates a deep copy of this <see cref="Tristrip2"/>.
		/// </summary>
		/// <returns>Deep copy of this <see cref="Tristrip2"/>.</returns>
		public object Clone() {
			// Goes through the copy constructor, so the clone has its own point list.
			return new Tristrip2(this);
		}

		/// <summary>
		/// Copy all fields' values from this instance
		/// to a <paramref name="destination"/>.
		/// </summary>
		/// <param name="destination"><see cref="Tristrip2"/> 
		/// to copy to.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Parameter <paramref name="destination"/> 
		/// can not be <see langword="null"/>.
		/// </exception>
		public void CopyValuesTo(Tristrip2 destination) {
			if (destination == null)
				throw new BaseArgumentNullException("destination"); //$NON-NLS-1$

			// Copying onto itself would do nothing useful, so it returns early.
			if (object.ReferenceEquals(destination, this))
				return;

			// With equal counts the values go into the destination's existing points, so outside
			// references to those points see the new values. Otherwise the destination gets a
			// fresh list and its old point objects are dropped.
			if (destination.points.Count == this.points.Count) {
				// Do true deep copy
				for (int index = 0; index < this.points.Count; ++index)
					this.points[index].CopyValuesTo(destination.points[index]);
			} else {
				// Deep copy
				destination.points = this.points.Copy();
			}
		}

		/// <summary>
		/// Copy all fields' values from a <paramref name="source"/> 
		/// to this instance.
		/// </summary>
		/// <param name="source"><see cref="Tristrip2"/> 
		/// to copy from.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Parameter <paramref name="source"/> can not be <see langword="null"/>.
		/// </exception>
		public void CopyValuesFrom(Tristrip2 source) {
			if (source == null)
				throw new BaseArgumentNullException("source"); //$NON-NLS-1$

			// Returns early for the same reason as CopyValuesTo, before handing off to it.
			if (object.ReferenceEquals(source, this))
				return;

			source.CopyValuesTo(this);
		}

		/// <summary>
		/// Populates a <see cref="SerializationInfo"/> 
		/// with the data needed to serialize this <see cref="Tristrip2"/>.
		/// </summary>
		/// <param name="info">The <see cref="SerializationInfo"/> 
		/// to populate with data.</param>
		/// <param name="context">Source reference.</param>
		public virtual void GetObjectData(SerializationInfo info, 
			StreamingContext context) {
			info.AddValue("points", this.points); //$NON-NLS-1$
		}

		//
		// Public properties
		//

		/// <summary>
		/// Gets the <see cref="Vector2List"/>.
		/// </summary>
		public Vector2List Points {
			get {
				// Returns the live list and not a copy, so a caller can add or remove points and
				// get around the checks in the indexer.
				return this.points;
			}
		}

		/// <summary>
		/// Gets number of points forming this <see cref="Tristrip2"/>.
		/// </summary>
		public int PointCount {
			get {
				return this.points.Count;
			}
		}

		/// <summary>
		/// Convert this <see cref="Tristrip2"/> to <see cref="GraphicsPath"/>.
		/// </summary>
		/// <returns>Converted <see cref="GraphicsPath"/>.</returns>
		public GraphicsPath ToGraphicsPath() {
			GraphicsPath path = new GraphicsPath();
			// Each run of three neighbouring points becomes one triangle, so n points give n - 2
			// triangles. For example, 5 points give triangles (0,1,2), (1,2,3) and (2,3,4). With
			// fewer than three points the loop never runs and the path is empty.
			for (int i = 0; i < this.PointCount - 2; i++)
				path.AddPolygon(new System.Drawing.PointF[] {
					new System.Drawing.PointF(
						(float)this.Points[i].x, 
						(float)this.Points[i].y
					),
					new System.Drawing.PointF(
						(float)this.Points[i + 1].x, 
						(float)this.Points[i + 1].y
					),
					new System.Drawing.PointF(
						(float)this.Points[i + 2].x, 
						(float)this.Points[i + 2].y
					)
				});

			return path;
		}

		/// <summary>
		/// Gets or sets the point stored at specified position.
		/// </summary>
		/// <param name="index">Zero-based index of point.</param>
		/// <returns>Point at specified index.</returns>
		public Vector2 this[int index] {
			get {
				this.CheckPoints(index);
				return this.points[index];
			}
			set {
				this.CheckPoints(index);
				this.points[index] = value;
			}
		}

		//
		// Private methods
		//

		private void CheckPointCount() {
			// Three is the smallest number of points that forms one triangle.
			if(this.PointCount < 3)
				throw new InvalidOperationException(Properties.Resources.ERROR_TRISTRIP_POINT_COUNT);
		}

		/// <summary>
		/// Checks that an index is in 0..PointCount-1, with separate messages for a negative index
		/// and one that is too large.
		/// </summary>
		private void CheckPoints(int index) {
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(
					"index", index,  //$NON-NLS-1$
					"OutOfRng_NeedNonNegNum"); //$NON-NLS-1$
			if (index >= this.PointCount)
				throw new BaseArgumentOutOfRangeException(
					"index", index,  //$NON-NLS-1$
					"ArgumentOutOfRange_Index"); //$NON-NLS-1$
		}

		//
		// Private fields
		//

		private Vector2List points;
	}
}
