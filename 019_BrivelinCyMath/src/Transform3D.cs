using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;

namespace Brivelin.CyMath {
	/// <summary>
	/// A class that represents a 3D transformation
	/// </summary>
	[Serializable]
	public class Transform3D : ISerializable, ICloneable, ICopyable<Transform3D> {
		#region Dirty
		/// <summary>
		/// Property is set to true if there was some change since last update
		/// </summary>
		private bool dirty, inverseDirty;

		/// <summary>
		/// Check this out after each update to see, if anything changed
		/// </summary>
		public bool Dirty {
			get { return dirty; }
			// Setting true also marks the cached inverse stale and raises Changed. Setting false
			// only clears the flag, with no event, so a caller can reset it after reading.
			set {
				dirty = value;
				if( value ) {
					inverseDirty = true;
					if( Changed != null ) {
						Changed(this, new EventArgs());
					}
				}
			}
		}
		#endregion
		#region Matrix
		/// <summary>
		/// This instance is only replaced on deserialization. Setters copy into it, so a reference
		/// taken from Matrix keeps reflecting later changes.
		/// </summary>
		private Matrix4 matrix = new Matrix4();

		/// <summary>
		/// The 4x4 transformation matrix
		/// </summary>
		public Matrix4 Matrix {
			// Returns the live instance. Edits made through it neither set Dirty nor mark the
			// cached inverse stale.
			get { return matrix; }
			set {
				if( value == null ) {
					throw new BaseArgumentNullException("Matrix");
				}
				// Copies values instead of keeping the argument, so later edits by the caller do
				// not leak into this transform.
				matrix.CopyValuesFrom(value);
				Dirty = true;
			}
		}
		#endregion
		#region InverseMatrix
		private Matrix4 inverseMatrix = new Matrix4();

		/// <summary>
		/// The inverse is computed lazily, only when a Dirty = true since the last read has marked
		/// it stale.
		/// </summary>
		public Matrix4 InverseMatrix {
			get {
				if( inverseDirty ) {
					// Assigns a new instance, so a reference obtained earlier from InverseMatrix
					// keeps the old values.
					inverseMatrix = matrix.Inverse();
					inverseDirty = false;
				}
				return inverseMatrix;
			}
		}
		#endregion
		#region ChangeEvent
		/// <summary>
		/// An event like INotifyPropertyChanged for value tracking
		/// </summary>
		public event EventHandler Changed;
		#endregion
		/// <summary>
		/// Creates a new identity Transform
		/// </summary>
		public Transform3D() {
			// Both start as identity, which is its own inverse, so the cached inverse is already
			// valid and no flag is set.
			matrix.InitIdentity();
			inverseMatrix.InitIdentity();
			dirty = false;
			inverseDirty = false;
		}
		/// <summary>
		/// A default source object that can be used as fallback for null pointers
		/// </summary>
		public static readonly Transform3D Default = new Transform3D();

		/// <summary>
		/// A copy constructor
		/// </summary>
		/// <param name="source"></param>
		public Transform3D(Transform3D source) {
			if( source == null ) {
				throw new BaseArgumentNullException("source");
			}
			// Relies on the field initializers having created both matrices before CopyValuesFrom
			// writes into them.
			CopyValuesFrom(source);
		}

		#region Clone
		/// <summary>
		/// Clones the transformation and returns the clone's reference
		/// </summary>
		/// <returns></returns>
		public virtual object Clone() {
			return new Transform3D(this);
		}
		#endregion
		#region Copy
		#region CopyValuesFrom
		public void CopyValuesFrom(Transform3D source) {
			if( source == null ) {
				throw new BaseArgumentNullException("source");
			}
			// Copying onto itself is a no-op and raises no event.
			if( source == this ) {
				return;
			}
			matrix.CopyValuesFrom(source.matrix);
			// The cached inverse and both flags are copied as well, so the copy need not recompute
			// anything. Changed subscribers are not copied.
			inverseMatrix.CopyValuesFrom(source.inverseMatrix);
			dirty = source.dirty;
			inverseDirty = source.inverseDirty;
		}
		#endregion
		#region CopyValuesTo
		public void CopyValuesTo(Transform3D target) { 
			if( target == null ) {
				throw new BaseArgumentNullException("target");
			}
			if( target == this ) {
				return;
			}
			target.CopyValuesFrom(this);
		}
		#endregion
		#endregion
		#region Move
		/// <summary>
		/// Moves the transformation by a vector
		/// </summary>
		/// <param name="dx"></param>
		/// <param name="dy"></param>
		public void Move(double dx, double dy) {
			Move(dx, dy, 0);
		}

		/// <summary>
		/// Moves the transformation by a vector
		/// </summary>
		/// <param name="delta"></param>
		public void Move(Vector2 delta) {
			if( delta == null ) {
				throw new BaseArgumentNullException("delta");
			}
			Move(delta.x, delta.y, 0);
		}

		/// <summary>
		/// Moves the transformation by a vector
		/// </summary>
		/// <param name="dx"></param>
		/// <param name="dy"></param>
		/// <param name="dz"></param>
		public void Move(double dx, double dy, double dz) {
			// Appends the step with PostConcat. PreScale builds the product in the opposite order.
			Matrix4 M = new Matrix4();
			M.InitTranslated(dx, dy, dz);
			matrix.PostConcat(M);
			Dirty = true;
		}

		/// <summary>
		/// Moves the transformation by a vector
		/// </summary>
		/// <param name="delta"></param>
		public void Move(Vector3 delta) {
			if( delta == null ) {
				throw new BaseArgumentNullException("delta");
			}
			Move(delta.x, delta.y, delta.z);
		}

		/// <summary>
		/// Moves the transformation to a position
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		public void MoveTo(double x, double y) {
			// The 2D overload keeps the current z translation.
			Vector3 cp = ExtractTranslate();
			MoveTo(x, y, cp.z);
		}

		/// <summary>
		/// Moves the transformation to a position
		/// </summary>
		/// <param name="pos"></param>
		public void MoveTo(Vector2 pos) {
			if( pos == null ) {
				throw new BaseArgumentNullException("pos");
			}
			Vector3 cp = ExtractTranslate();
			MoveTo(pos.x, pos.y, cp.z);
		}

		/// <summary>
		/// Moves the transformation to a position
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <param name="z"></param>
		public void MoveTo(double x, double y, double z) {
			// Cancels the current translation, then applies the target. For example, from (2, 5,
			// 0) to (1, 1, 1): move by (-2, -5, 0), then by (1, 1, 1). Changed fires three times
			// in one call.
			Vector3 cp = ExtractTranslate();
			Move(-cp.x, -cp.y, -cp.z);
			Move(x, y, z);
			Dirty = true;
		}

		/// <summary>
		/// Moves the transformation to a position
		/// </summary>
		/// <param name="pos"></param>
		public void MoveTo(Vector3 pos) {
			if( pos == null ) {
				throw new BaseArgumentNullException("pos");
			}

			MoveTo(pos.x, pos.y, pos.z);
		}

		/// <summary>
		/// Resets all translation information, so the matrix does not transform a point into its origin
		/// </summary>
		public void ResetTranslate() {
			// Row 3, columns 0 to 2 hold the translation that ExtractTranslate reads back.
			matrix[3, 0] = 0.0;
			matrix[3, 1] = 0.0;
			matrix[3, 2] = 0.0;
			Dirty = true;
		}
		/// <summary>
		/// Returns a vector containing the current translation information
		/// </summary>
		/// <returns></returns>
		public Vector3 ExtractTranslate() {
			return new Vector3(matrix[3, 0], matrix[3, 1], matrix[3, 2]);
		}
		#endregion
		#region Scale
		/// <summary>
		/// Scales each axis individually of the untranslated matrix
		/// </summary>
		/// <param name="sx"></param>
		/// <param name="sy"></param>
		public void Scale(double sx, double sy) {
			// A z factor of 1 leaves z unchanged.
			Scale(sx, sy, 1.0);
		}

		/// <summary>
		/// Scales each axis individually of the untranslated matrix
		/// </summary>
		/// <param name="sv"></param>
		public void Scale(Vector2 sv) {
			if( sv == null ) {
				throw new BaseArgumentNullException("sv");
			}
			Scale(sv.x, sv.y, 1.0);
		}

		/// <summary>
		/// Scales each axis individually of the untranslated matrix
		/// </summary>
		/// <param name="sx"></param>
		/// <param name="sy"></param>
		/// <param name="sz"></param>
		public void Scale(double sx, double sy, double sz) {
			Matrix4 M = new Matrix4();
			M.InitScaled(sx, sy, sz);
			matrix.PostConcat(M);
			Dirty = true;
		}

		/// <summary>
		/// Scales each axis individually of the untranslated matrix
		/// </summary>
		/// <param name="sv"></param>
		public void Scale(Vector3 sv) {
			if( sv == null ) {
				throw new BaseArgumentNullException("sv");
			}
			Scale(sv.x, sv.y, sv.z);
		}

		/// <summary>
		/// Scales each axis individually of the untranslated matrix, but in world coordinate system
		/// </summary>
		/// <param name="sx"></param>
		/// <param name="sy"></param>
		public void PreScale(double sx, double sy) {
			PreScale(sx, sy, 1.0);
		}

		/// <summary>
		/// Scales each axis individually of the untranslated matrix, but in world coordinate system
		/// </summary>
		/// <param name="sv"></param>
		public void PreScale(Vector2 sv) {
			if( sv == null ) {
				throw new BaseArgumentNullException("sv");
			}
			PreScale(sv.x, sv.y, 1.0);
		}

		/// <summary>
		/// Scales each axis individually of the untranslated matrix, but in world coordinate system
		/// </summary>
		/// <param name="sx"></param>
		/// <param name="sy"></param>
		/// <param name="sz"></param>
		public void PreScale(double sx, double sy, double sz) {
			Matrix4 M = new Matrix4();
			M.InitScaled(sx, sy, sz);
			// The scale matrix comes first and the current matrix is concatenated after it. The
			// result is copied back so the field keeps its instance.
			M.PostConcat(matrix);
			matrix.CopyValuesFrom(M);
			Dirty = true;
		}

		/// <summary>
		/// Scales each axis individually of the untranslated matrix, but in world coordinate system
		/// </summary>
		/// <param name="sv"></param>
		public void PreScale(Vector3 sv) {
			if( sv == null ) {
				throw new BaseArgumentNullException("sv");
			}
			PreScale(sv.x, sv.y, sv.z);
		}

		/// <summary>
		/// Resets the matrix' scale component
		/// </summary>
		public void ResetScale() {
			Vector3 outS = new Vector3();
			Vector3 outT = new Vector3();
			Vector3 outR = new Vector3();
			Vector3 outP = new Vector3();
			// If decomposition fails, the transform is left untouched and no event fires.
			if( !Matrix4.Decompose(matrix, outS, outT, outR, outP) ) {
				return;
			}
			// Applies the reciprocal of each decomposed scale factor. A zero component gives an
			// infinite factor.
			PreScale(1.0 / outS.x, 1 / outS.y, 1 / outS.z);
		}
		#endregion
		#region Rotate
		/// <summary>
		/// Rotates the matrix on the x axis
		/// </summary>
		/// <param name="angle"></param>
		public void RotateX(double angle) {
			Matrix4 M = new Matrix4();
			M.InitXRotated(angle);
			matrix.PostConcat(M);
			Dirty = true;
		}
		/// <summary>
		/// Rotates the matrix on the y axis
		/// </summary>
		/// <param name="angle"></param>
		public void RotateY(double angle) {
			Matrix4 M = new Matrix4();
			M.InitYRotated(angle);
			matrix.PostConcat(M);
			Dirty = true;
		}

		/// <summary>
		/// Rotates the matrix on the z axis
		/// </summary>
		/// <param name="angle"></param>
		public void RotateZ(double angle) {
			Matrix4 M = new Matrix4();
			M.InitZRotated(angle);
			matrix.PostConcat(M);
			Dirty = true;
		}

		/// <summary>
		/// Rotates the matrix
		/// </summary>
		/// <param name="angle"></param>
		public void Rotate(double angle) {
			RotateZ(angle);
		}

		/// <summary>
		/// Rotates the matrix
		/// </summary>
		/// <param name="rx"></param>
		/// <param name="ry"></param>
		/// <param name="rz"></param>
		public void Rotate(double rx, double ry, double rz) {
			// Rotations do not commute, so the fixed X, Y, Z order determines the result.
			RotateX(rx);
			RotateY(ry);
			RotateZ(rz);
		}

		/// <summary>
		/// Rotates the matrix on each axis. 
		/// </summary>
		/// <param name="rot">Defines the rotation on each axis as an effective angle.</param>
		public void Rotate(Vector3 rot) {
			if( rot == null ) {
				throw new BaseArgumentNullException("rot");
			}
			RotateX(rot.x);
			RotateY(rot.y);
			RotateZ(rot.z);
		}

		/// <summary>
		/// Rotates the matrix on a axis defined by a normalized vector. 
		/// </summary>
		/// <param name="center"></param>
		/// <param name="axis"></param>
		/// <param name="angle"></param>
		public void Rotate(Vector3 center, Vector3 axis, double angle) {
			if( center == null ) {
				throw new BaseArgumentNullException("center");
			}
			if( axis == null ) {
				throw new BaseArgumentNullException("axis");
			}
			Matrix4 M = new Matrix4();
			M.InitAxisRotated(axis, angle);
			// Moves the center to the origin, rotates there, then moves back, so the rotation
			// happens about center. Dirty is set once, at the end.
			matrix.PostTranslate(center.Inverted());
			matrix.PostConcat(M);
			matrix.PostTranslate(center);
			Dirty = true;
		}

		/// <summary>
		/// Resets the matrixes rotational components
		/// </summary>
		public void ResetRotation() {
			Vector3 scale = new Vector3();
			Vector3 position = new Vector3();
			Vector3 axis = new Vector3();
			Vector3 perspective = new Vector3();
			// The rotation and perspective outputs are discarded. Only scale and position are
			// reused.
			if( !Matrix4.Decompose(matrix, scale, position, axis, perspective) ) {
				return;
			}
			// Rebuilds from identity with scale first, then translation. Scale, Move and the final
			// line each raise Changed.
			matrix.InitIdentity();
			Scale(scale);
			Move(position);
			Dirty = true;
		}
		#endregion
		#region Mirror
		/// <summary>
		/// Mirrors along a vector at a specific center
		/// </summary>
		/// <param name="center"></param>
		/// <param name="axis"></param>
		public void Mirror(Vector3 center, Vector3 axis) {
			if( center == null ) {
				throw new BaseArgumentNullException("center");
			}
			if( axis == null ) {
				throw new BaseArgumentNullException("axis");
			}
			Matrix4 M = new Matrix4();
			M.InitMirrored(center, axis);
			matrix.PostConcat(M);
			Dirty = true;
		}

		/// <summary>
		/// Mirrors the matrix on a plane
		/// </summary>
		/// <param name="plane"></param>
		public void Mirror(Plane plane) {
			if( plane == null ) {
				throw new BaseArgumentNullException("plane");
			}
			Matrix4 M = new Matrix4();
			M.InitMirrored(plane);
			matrix.PostConcat(M);
			Dirty = true;
		}
		#endregion
		#region Transform
		/// <summary>
		/// Applies an additional transformation
		/// </summary>
		/// <param name="mat"></param>
		public void Transform(Matrix4 mat) {
			if( mat == null ) {
				throw new BaseArgumentNullException("mat");
			}
			matrix.PostConcat(mat);
			Dirty = true;
		}
		/// <summary>
		/// Applies an additional transformation
		/// </summary>
		/// <param name="trans"></param>
		public void Transform(Transform3D trans) {
			if( trans == null ) {
				throw new BaseArgumentNullException("trans");
			}
			Transform(trans.matrix);
		}
		#endregion
		#region ResetMatrix

		/// <summary>
		/// Resets the matrix on identity
		/// </summary>
		public void Reset() {
			matrix.InitIdentity();
			inverseMatrix.InitIdentity();
			// Fields are set directly, so Changed is not raised. Identity is its own inverse, so
			// the cache stays valid.
			dirty = true;
			inverseDirty = false;
		}

		#endregion
		#region Serialization
		protected Transform3D(SerializationInfo info, StreamingContext context) {
			// Only the matrix is stored. The inverse is recomputed on load, and both flags start
			// cleared.
			matrix = (Matrix4)info.GetValue("Matrix", typeof(Matrix4));
			inverseMatrix = matrix.Inverse();
			dirty = false;
			inverseDirty = false;
		}

		public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
			// Must use the same "Matrix" key that the deserializing constructor reads.
			info.AddValue("Matrix", matrix);
		}
		#endregion
	}
}
