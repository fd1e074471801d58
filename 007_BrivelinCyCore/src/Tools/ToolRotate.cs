/*
 * Rotates the selected objects about a fixed world axis (X, Y or Z), through a centre and an angle
 * the user picks. The constructor keeps only objects that allow rotation about that axis. Unless a
 * reference point is requested, it takes the centre from the objects' combined bounds; otherwise
 * the first transferred point sets the centre. Mouse moves recompute the angle from the cursor and
 * feed it to the options control, which can also set the angle and finish the tool. The next
 * transferred point, or Finish returning Done, calls RotateObjects with the stored centre, the
 * axis and the negated angle.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo.Win32;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.SceneGraph;
using Cursor = Brivelin.CyCore.Cursors.Cursor;
using UA = Brivelin.CyCore.UserAssist;

namespace Brivelin.CyCore.Tools
{
	public class ToolRotate : Tool, IRotationTool
	{
		private Vector3 _startPoint;
		/// <summary>
		/// Rotation axis; _baseAxis is the perpendicular direction that counts as angle zero.
		/// </summary>
		private readonly Vector3 _axis;
		private readonly Vector3 _baseAxis;
		protected BaseObjectCollList transformableObjects = new BaseObjectCollList();
		private double _angle;

		public ToolRotate(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode, Util.AxisType axisType, bool withReferencePoint)
			: base(doc, foil, undoText, cursor, exclusiveMode)
		{
			// Objects that don't permit rotation about the chosen axis are left out; all remaining
			// ones are rotated together.
			foreach (BaseObject bObj in doc.SelectedObjects)
			{
				switch (axisType)
				{
					case Util.AxisType.Z:
                        if (bObj.IsMutableBy(Modifications.RotateZ))
                        {
                            int add = transformableObjects.Add(bObj);
                        }
						break;
					case Util.AxisType.X:
                        if (bObj.IsMutableBy(Modifications.RotateX))
                        {
                            int add2 = transformableObjects.Add(bObj);
                        }
						break;
					case Util.AxisType.Y:
                        if (bObj.IsMutableBy(Modifications.RotateY))
                        {
                            int add3 = transformableObjects.Add(bObj);
                        }
						break;
				}
			}

			// Z and X axes measure angles from the Y direction, the Y axis from the X direction.
			switch (axisType)
			{
				case Util.AxisType.Z:
					_axis = new Vector3(0.0, 0.0, 1.0);
					_baseAxis = new Vector3(0.0, 1.0, 0.0);
					break;
				case Util.AxisType.X:
					_axis = new Vector3(1.0, 0.0, 0.0);
					_baseAxis = new Vector3(0.0, 1.0, 0.0);
					break;
				case Util.AxisType.Y:
					_axis = new Vector3(0.0, 1.0, 0.0);
					_baseAxis = new Vector3(1.0, 0.0, 0.0);
					break;
			}

			if (!withReferencePoint)
			{
				var boundingBox = new BoundingBox();
				foreach (BaseObject obj2 in transformableObjects)
				{
					bool calcFromPoly = false;
					// Constructional elements use the world bounds of their visualization. Other
					// objects, and elements with missing or empty bounds, fall back to their 2D
					// polygon in the current 2D view, so without a 2D view they add nothing.
					if (obj2 is BConstructionalElement)
					{
						ISceneNode visualizationObject = (obj2 as BConstructionalElement).GetVisualizationObject();
						if (visualizationObject != null)
						{
							IBounds worldBounds = visualizationObject.WorldBounds;
							if (worldBounds.Empty)
							{
								calcFromPoly = true;
							}
							else
							{
								boundingBox.AddBounds(worldBounds);
							}
						}
						else
						{
							calcFromPoly = true;
						}
					}
					else
					{
						calcFromPoly = true;
					}

					if (calcFromPoly)
					{
						ViewMap2D viewMap = currentViewMap as ViewMap2D;
						if (viewMap != null)
						{
							Poly2 poly = obj2.GetPoly2D(viewMap.ViewMan as ViewMan2D);
							IBounds bounds = new BoundingBox();
							foreach (Vector2 v in poly.Points)
							{
								Vector3 p = viewMap.ViewManCtoWorldC(v);
								bounds.AddPoint(p.x, p.y, p.z);
							}
							boundingBox.AddBounds(bounds);
						}
					}
				}

				// If no bounds were collected, _startPoint stays null and the first transferred
				// point becomes the centre, as in reference-point mode.
				if (!boundingBox.Empty)
				{
					_startPoint = boundingBox.SphereCenter;
					lastTransferPoint = new Vector3(_startPoint);
				}
			}

			if (!withReferencePoint)
			{
				this.cursor = new CursorRotate(this, transformableObjects, _startPoint);
			}
			else
			{
				this.cursor = new CursorStandard(this, CursorStandard.CursorType.CrossWire);
			}

			if (!withReferencePoint)
			{
				optionsControl = new ToolRotateOptionsControl(this);
			}
		}

		public override Result Finish(bool aborted)
		{
            Result result = base.Finish(aborted);
			// Rotation is applied only when the tool was not aborted and the base Finish reports
			// Done.
			if (!aborted)
			{
				if (result == Result.Done)
				{
					ApplyRotation();
				}
			}
			return result;
		}

		protected override Result TransferPoint(Vector3 point)
		{
			Result result = base.TransferPoint(point);
			// First point: it fixes the centre and swaps in the rotate cursor and options control.
			// The cursor is cleared before and drawn after the swap, so the old cursor doesn't
			// stay on screen.
			if (_startPoint == null)
			{
				_startPoint = new Vector3(currentPoint);
				optionsControl = new ToolRotateOptionsControl(this);
				UpdateAllViews(ViewUpdateReason.ClearCursor);
				cursor = new CursorRotate(this, transformableObjects, _startPoint);
				UpdateAllViews(ViewUpdateReason.DrawCursor);
				return Result.GoOn;
			}

            // Second point: its angle is applied at once and the tool reports Done.
            _angle = CalculateAngle(point);
			ApplyRotation();
			return Result.Done;
		}

		public override void SetStatusbarText()
		{
			if (_startPoint == null)
			{
				Application.StatusbarText = ResourceHelper.GetString(UA.ToolSetRotationCenter);
				return;
			}

			double val = Util.RadiansToDegrees(_angle);
            double num = Util.Round(val, 1);

            // angle
            Application.StatusbarText = string.Format(UA.SetParameter, ResourceHelper.GetString(UA.AngleDeg), num);
		}

		public override Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
		{
			Result result = base.OnMouseMove(sender, e, viewMap);
			_angle = CalculateAngle(currentPoint);
			var temp = optionsControl as ToolRotateOptionsControl;
			if (temp != null) temp.CurrentAngle = _angle;
			return result;
		}

		public Vector3 Axis
		{
			get { return _axis; }
		}

		public Vector3 BaseAxis
		{
			get { return _baseAxis; }
		}

		public enum RotateState
		{
			SelectingCenterOfRotation,
			SelectingAngle
		}

		public RotateState State
		{
			get { return _startPoint == null ? RotateState.SelectingCenterOfRotation : RotateState.SelectingAngle; }
		}

		public Vector3 StartPoint
		{
			get { return _startPoint; }
		}

		public double CurrentAngle
		{
			set
			{
				// The NearEqual test skips values equal to the current angle, so an unchanged
				// value doesn't rewrite the status bar.
				if (!Util.NearEqual(_angle, value))
				{
					_angle = value;
					SetStatusbarText();
				}
			}
		}

		public double CalculateAngle(Vector3 point)
		{
			if (_startPoint == null || _axis == null || _baseAxis == null)
			{
				return 0.0;
			}

			// The offset from the centre is flattened into the rotation plane by zeroing its axis
			// component, which relies on the axis being exactly unit X, Y or Z.
			var point2 = point - _startPoint;
			if (_axis.NearEqual(Vector3.unitX))
			{
				point2.x = 0.0;
			}
			else if (_axis.NearEqual(Vector3.unitY))
			{
				point2.y = 0.0;
			}
			else if (_axis.NearEqual(Vector3.unitZ))
			{
				point2.z = 0.0;
			}

			// When the value Normalize returns is below Double.Epsilon, the cursor gives no
			// direction and the angle is 0.
			if (point2.Normalize() < Double.Epsilon)
			{
				return 0.0;
			}

			// axis × base tells which side of the base direction the point lies on, turning acos's
			// 0..π into 0..2π. With axis Z and base Y it is (-1, 0, 0): an offset (1, 0, 0) gives
			// acos 0 = π/2 and a negative side test, so 3π/2, while (-1, 0, 0) stays π/2.
			var vector = _axis.CrossProduct(_baseAxis);
			double num = Math.Acos(_baseAxis.DotProduct(point2));
			while (num < 0.0)
			{
				num += 2.0 * Math.PI;
			}

			while (num > 2.0 * Math.PI)
			{
				num -= 2.0 * Math.PI;
			}

			if (num < Double.Epsilon)
			{
				return 0.0;
			}

			if (vector.DotProduct(point2) < 0.0)
			{
				num = 2.0 * Math.PI - num;
			}

			return num;
		}

		private void ApplyRotation()
		{
			// Angles below Double.Epsilon in magnitude leave the document untouched; otherwise the
			// stored angle is passed negated.
			if (Util.Abs(_angle) < Double.Epsilon)
			{
				return;
			}

			document.RotateObjects(transformableObjects, _startPoint, _axis, -_angle, true);
			UpdateAllViews(ViewUpdateReason.ClearCursor);
		}
	}
}
