/*
 * Event data describing a transform applied to a list of objects. It holds the transform kind, the
 * active view, an axis, whether a reference point is used, a reference plane, and the objects.
 * Every value is set once in the constructor and exposed read-only.
 */
using Brivelin.CyCore.Collections;

using Brivelin.CyMath;

namespace Brivelin.CyCore
{
	public class TransformEventArgs : System.EventArgs
	{
		/// <summary>
		/// Move has the same underlying value as translation_global, so the two compare equal and
		/// one switch cannot have a case for each.
		/// </summary>
		public enum eTransformtype
		{
			translation_global,
			rotate_global,
			translation_local,
			rotate_local,
			mirror,
			// names of another version 010 uses
			Move = translation_global
		}

		private Brivelin.CyCore.Collections.BaseObjectCollList objects;

		private Brivelin.CyCore.TransformEventArgs.eTransformtype type;

		private Brivelin.CyCore.IView activeView;

		/// <summary>
		/// The XY initializer is always replaced by the constructor's axis argument.
		/// </summary>
		private Brivelin.CyMath.Util.AxisType axis = Brivelin.CyMath.Util.AxisType.XY;

		private bool withReferencePoint;

		private Brivelin.CyMath.Plane referencePlane;

		public TransformEventArgs(Brivelin.CyCore.TransformEventArgs.eTransformtype type, Brivelin.CyCore.IView activeView, Brivelin.CyMath.Util.AxisType axis, bool withReferencePoint, Brivelin.CyMath.Plane referencePlane, Brivelin.CyCore.Collections.BaseObjectCollList objectList)
		{
			this.type = type;
			this.activeView = activeView;
			this.axis = axis;
			this.withReferencePoint = withReferencePoint;
			this.referencePlane = referencePlane;
			this.objects = objectList;
		}

		public Brivelin.CyCore.Collections.BaseObjectCollList Objects
		{
			get
			{
				return this.objects;
			}
		}

		public Brivelin.CyCore.IView ActiveView
		{
			get
			{
				return this.activeView;
			}
		}

		public Brivelin.CyMath.Util.AxisType Axis
		{
			get
			{
				return this.axis;
			}
		}

		public Brivelin.CyCore.TransformEventArgs.eTransformtype Type
		{
			get
			{
				return this.type;
			}
		}

		public Brivelin.CyMath.Plane ReferencePlane
		{
			get
			{
				return this.referencePlane;
			}
		}

		public bool WithReferencePoint
		{
			get
			{
				return this.withReferencePoint;
			}
		}
	}
}
