/*
 * Lets callers translate, scale, rotate, mirror or reset one scene node's local transform through
 * a single object. Each mutating method forwards to the matching operation on
 * Target.LocalTransform and then calls NotifyRenderers, so every renderer in
 * SceneManager.Renderers hears of the change. GetTransform and ExtractTranslate only read and send
 * no notification. Target must be set before any other call, because every method dereferences it
 * without a null check.
 */
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex
{
	internal class TransformControl : ITransformControl
	{
		/// <summary>
		/// The node whose LocalTransform all methods act on; it is replaced only through the Target
		/// setter.
		/// </summary>
		private ISceneNode target;

		public virtual ISceneNode Target
		{
			get
			{
				return target;
			}
			set
			{
				target = value;
			}
		}
		public TransformControl()
		{
		}

		public virtual Transform3D GetTransform()
		{
			// Hands back the result of Clone cast to Transform3D rather than the node's live
			// LocalTransform, so changes reach the node by passing the value back to SetTransform.
			return (Transform3D)target.LocalTransform.Clone();
		}

		public virtual void SetTransform(Transform3D trans)
		{
			// Copies values into the node's existing LocalTransform instead of replacing the
			// reference, so the node keeps the same transform object.
			target.LocalTransform.CopyValuesFrom(trans);
			// Dirty is set here after the copy; the Matrix4 overload below assigns Matrix and does
			// not set Dirty itself.
			target.LocalTransform.Dirty = true;
			NotifyRenderers();
		}

		public virtual void SetTransform(Matrix4 trans)
		{
			target.LocalTransform.Matrix = trans;
			NotifyRenderers();
		}

		public virtual void MoveBy(double dx, double dy, double dz)
		{
			target.LocalTransform.Move(dx, dy, dz);
			NotifyRenderers();
		}

		/// <summary>
		/// Makes the same Move call and notification as MoveBy(dx, dy, dz).
		/// </summary>
		public virtual void MoveBy2(double dx, double dy, double dz)
		{
			target.LocalTransform.Move(dx, dy, dz);
			NotifyRenderers();
		}

		public virtual void MoveBy(Vector3 delta)
		{
			target.LocalTransform.Move(delta);
			NotifyRenderers();
		}

		/// <summary>
		/// The two-value overloads forward to the two-argument forms of Move, Scale and PreScale on
		/// LocalTransform.
		/// </summary>
		public virtual void MoveBy(double dx, double dy)
		{
			target.LocalTransform.Move(dx, dy);
			NotifyRenderers();
		}

		public virtual void MoveBy(Vector2 delta)
		{
			target.LocalTransform.Move(delta);
			NotifyRenderers();
		}

		public virtual void MoveTo(double x, double y)
		{
			target.LocalTransform.MoveTo(x, y);
			NotifyRenderers();
		}

		public virtual void MoveTo(Vector2 pos)
		{
			target.LocalTransform.MoveTo(pos);
			NotifyRenderers();
		}

		public virtual void MoveTo(double x, double y, double z)
		{
			target.LocalTransform.MoveTo(x, y, z);
			NotifyRenderers();
		}

		/// <summary>
		/// Makes the same MoveTo call and notification as MoveTo(x, y, z).
		/// </summary>
		public virtual void MoveTo2(double x, double y, double z)
		{
			target.LocalTransform.MoveTo(x, y, z);
			NotifyRenderers();
		}

		public virtual void MoveTo(Vector3 pos)
		{
			target.LocalTransform.MoveTo(pos);
			NotifyRenderers();
		}

		public virtual void ResetTranslate()
		{
			target.LocalTransform.ResetTranslate();
			NotifyRenderers();
		}

		public virtual Vector3 ExtractTranslate()
		{
			return target.LocalTransform.ExtractTranslate();
		}

		public virtual void ScaleBy(double sx, double sy, double sz)
		{
			target.LocalTransform.Scale(sx, sy, sz);
			NotifyRenderers();
		}

		public virtual void ScaleBy(Vector3 sv)
		{
			target.LocalTransform.Scale(sv);
			NotifyRenderers();
		}

		public virtual void ScaleBy(double sx, double sy)
		{
			target.LocalTransform.Scale(sx, sy);
			NotifyRenderers();
		}

		public virtual void ScaleBy(Vector2 sv)
		{
			target.LocalTransform.Scale(sv);
			NotifyRenderers();
		}

		/// <summary>
		/// These overloads call PreScale rather than Scale on LocalTransform.
		/// </summary>
		public virtual void PreScaleBy(double sx, double sy, double sz)
		{
			target.LocalTransform.PreScale(sx, sy, sz);
			NotifyRenderers();
		}

		public virtual void PreScaleBy(Vector3 sv)
		{
			target.LocalTransform.PreScale(sv);
			NotifyRenderers();
		}

		public virtual void PreScaleBy(double sx, double sy)
		{
			target.LocalTransform.PreScale(sx, sy);
			NotifyRenderers();
		}

		public virtual void PreScaleBy(Vector2 sv)
		{
			target.LocalTransform.PreScale(sv);
			NotifyRenderers();
		}

		public virtual void ResetScale()
		{
			target.LocalTransform.ResetScale();
			NotifyRenderers();
		}

		public virtual void RotateX(double angle)
		{
			target.LocalTransform.RotateX(angle);
			NotifyRenderers();
		}

		public virtual void RotateY(double angle)
		{
			target.LocalTransform.RotateY(angle);
			NotifyRenderers();
		}

		public virtual void RotateZ(double angle)
		{
			target.LocalTransform.RotateZ(angle);
			NotifyRenderers();
		}

		public virtual void Rotate(double angle)
		{
			target.LocalTransform.Rotate(angle);
			NotifyRenderers();
		}

		public virtual void Rotate(double rx, double ry, double rz)
		{
			target.LocalTransform.Rotate(rx, ry, rz);
			NotifyRenderers();
		}

		public virtual void Rotate(Vector3 rot)
		{
			target.LocalTransform.Rotate(rot);
			NotifyRenderers();
		}

		public virtual void Rotate(Vector3 center, Vector3 axis, double angle)
		{
			target.LocalTransform.Rotate(center, axis, angle);
			NotifyRenderers();
		}

		public virtual void ResetRotation()
		{
			target.LocalTransform.ResetRotation();
			NotifyRenderers();
		}

		public virtual void Mirror(Vector3 center, Vector3 axis)
		{
			target.LocalTransform.Mirror(center, axis);
			NotifyRenderers();
		}

		public virtual void Mirror(Plane plane)
		{
			target.LocalTransform.Mirror(plane);
			NotifyRenderers();
		}

		public virtual void Reset()
		{
			target.LocalTransform.Reset();
			NotifyRenderers();
		}

		/// <summary>
		/// Runs after every mutating call, including Reset and the Reset* methods.
		/// </summary>
		private void NotifyRenderers()
		{
			foreach (IRenderer current in SceneManager.Renderers)
			{
				// Passes null instead of the target, so renderers are not told which node changed;
				// with no renderers registered, nothing is sent.
				current.ObjectTransformed(null);
			}
		}
	}
}
