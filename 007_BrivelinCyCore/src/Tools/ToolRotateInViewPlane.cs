/*
 * Rotates selected objects in the plane of a 2D view, about that view's viewing axis. The centre
 * and angles are kept in the view's 2D view-manager coordinates and converted to world coordinates
 * only for RotateObjects. All input is bound to the view where the tool started. In any other
 * view, mouse moves draw a not-allowed cursor, clicks and most keys are ignored, and leaving
 * repaints that view. The centre comes from the objects' bounds or from the first transferred
 * point; the second point, or Finish returning Done, applies the angle.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using UA = Brivelin.CyCore.UserAssist;
using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Graphics = System.Drawing.Graphics;
using Point = System.Drawing.Point;

namespace Brivelin.CyCore.Tools
{
	public class ToolRotateInViewPlane : Tool, IRotationTool
	{
		private Vector2 _startPoint2D;
		private Vector3 _axis;
		private Vector2 _baseAxis2D;
		private double _angle;

		protected BaseObjectCollList transformableObjects = new BaseObjectCollList();

		public ToolRotateInViewPlane(Document doc, BFoil foil, IView view, bool withReferencePoint)
			: base(doc, foil, null, null, ExclusiveMode.Exclusive)
		{
			// restrictToStartViewMap is set here and not changed anywhere in this class, so every
			// handler below checks the view.
			restrictToWorkingPlane = false;
			restrictToStartViewMap = true;
			foreach (BaseObject bObj in doc.SelectedObjects)
			{
				if (bObj.IsMutableBy(Modifications.RotateInViewPlane))
				{
					transformableObjects.Add(bObj);
				}
			}

			var viewMap2D = view.ViewMap as ViewMap2D;
			if (viewMap2D == null)
			{
				// Construction throws when the given view isn't 2D, before any cursor or options
				// control is created.
				throw new BaseInvalidOperationException(UA.FirstViewMustBe2D);
			}

			_axis = new Vector3(viewMap2D.ViewMan2D.Transform.ZAxis);
			// In section views an axis pointing along (0, -1, 0) is flipped to (0, 1, 0).
			if (viewMap2D.ViewMan2D is ViewManSection)
			{
				if (_axis.NearEqual(new Vector3(0.0, -1.0, 0.0)))
				{
					_axis.Invert();
				}
			}

			// _baseAxis2D is exposed through BaseAxis2D; CalculateAngle only checks it for null.
			_baseAxis2D = new Vector2(1.0, 0.0);
			if (!withReferencePoint)
			{
				// The centre is the middle of the 2D box around all objects' polygons in the
				// current 2D view. An empty box leaves _startPoint2D null, so the first click
				// picks the centre.
				var boundingBox = new V2DBoundingBox();
				foreach (BaseObject bObj in transformableObjects)
				{
					var viewMap = currentViewMap as ViewMap2D;
					if (viewMap != null)
					{
						// Rotation also bases on polygon points.
						foreach (Vector2 v in bObj.GetPoly2D(viewMap.ViewMan as ViewMan2D).Points)
						{
							boundingBox.Add(v);
						}
					}
				}

				if (!boundingBox.IsEmpty)
				{
					_startPoint2D = boundingBox.GetCenter();
				}
			}

			if (!withReferencePoint)
			{
				cursor = new CursorRotateInViewPlane(this);
			}
			else
			{
				cursor = new CursorStandard(this, CursorStandard.CursorType.CrossWire);
			}

			if (!withReferencePoint)
			{
				optionsControl = new ToolRotateOptionsControl(this);
			}
		}

		public override Result Finish(bool aborted)
		{
			Result result = base.Finish(aborted);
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
			base.TransferPoint(point);
			// The centre and the angle live in the start view's coordinates, so a start view that
			// isn't 2D aborts the tool.
			var viewMap2D = startViewMap as ViewMap2D;
			if (viewMap2D == null)
			{
				return Result.Abort;
			}

			if (_startPoint2D == null)
			{
				_startPoint2D = viewMap2D.WorldCtoViewManC(currentPoint);
				optionsControl = new ToolRotateOptionsControl(this);
				UpdateAllViews(ViewUpdateReason.ClearCursor);
				cursor = new CursorRotateInViewPlane(this);
				UpdateAllViews(ViewUpdateReason.DrawCursor);
				return Result.GoOn;
			}

			_angle = CalculateAngle(point);
			ApplyRotation();
			return Result.Done;
		}

		public override void SetStatusbarText()
		{
			double val = Util.RadiansToDegrees(_angle);
			double num = Util.Round(val, 1);
			Application.StatusbarText = String.Format(UA.SetParameter, ResourceHelper.GetString(UA.AngleDeg), num);
		}
		public override Result OnMouseEnter(object sender, EventArgs e, IViewMapGeo viewMap)
		{
			if (restrictToStartViewMap)
			{
				// Entering a foreign view clears the status bar and cursor without passing the
				// event on.
				if (!ReferenceEquals(startViewMap, viewMap))
				{
					Application.StatusbarText = "";
					UpdateAllViews(ViewUpdateReason.ClearCursor);
					return Result.GoOn;
				}
			}

			return base.OnMouseEnter(sender, e, viewMap);
		}

		public override Result OnMouseLeave(object sender, EventArgs e, IViewMapGeo viewMap)
		{
			if (restrictToStartViewMap)
			{
				if (!ReferenceEquals(startViewMap, viewMap))
				{
					var viewMap2D = viewMap as ViewMap2D;
					if (viewMap2D != null)
					{
						// Repainting the 2D view removes anything the tool drew there; other views
						// are invalidated instead.
						using (Graphics graphics = viewMap.ViewForm.CreateGraphics())
						{
							viewMap2D.Repaint(graphics);
						}
					}
					else
					{
						viewMap.UpdateView(ViewUpdateReason.InvalidateView, viewMap);
					}

					return Result.GoOn;
				}
			}

			return base.OnMouseLeave(sender, e, viewMap);
		}

		public override Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
		{
			if (restrictToStartViewMap)
			{
				if (!ReferenceEquals(startViewMap, viewMap))
				{
					Application.StatusbarText = "";
					// The current fields are still updated, so the not-allowed cursor is drawn at
					// the mouse position.
					UpdateCurrentFields(viewMap, e.X, e.Y);
					using (Graphics graphics = viewMap.ViewForm.CreateGraphics())
					{
						var viewMap2D = viewMap as ViewMap2D;
						if (viewMap2D != null)
						{
							viewMap2D.Repaint(graphics);
						}
						else
						{
							viewMap.UpdateView(ViewUpdateReason.InvalidateView, viewMap);
						}

						Vector3 point = viewMap.DCtoWC(new Point(e.X, e.Y));
						Cursor.DrawNotAllowedCursor(graphics, viewMap, point);
					}
					return Result.GoOn;
				}
			}

			Result result = base.OnMouseMove(sender, e, viewMap);
			_angle = CalculateAngle(currentPoint);
			var temp = optionsControl as ToolRotateOptionsControl;
			if (temp != null) temp.CurrentAngle = _angle;
			return result;
		}

		public override Result OnMouseUp(object sender, MouseEventArgs e, IViewMapGeo viewMap, ContextMenu contextMenu)
		{
			if (restrictToStartViewMap)
			{
				if (!ReferenceEquals(startViewMap, viewMap))
				{
					if (contextMenu != null)
					{
						// Clearing the items leaves an empty context menu, so right-clicking a
						// foreign view offers nothing.
						contextMenu.MenuItems.Clear();
					}
					return Result.GoOn;
				}
			}

			return base.OnMouseUp(sender, e, viewMap, contextMenu);
		}

		public override Result OnMouseDown(object sender, MouseEventArgs e, IViewMapGeo viewMap)
		{
			if (restrictToStartViewMap)
			{
				if (!ReferenceEquals(startViewMap, viewMap))
				{
					return Result.GoOn;
				}
			}
			return base.OnMouseDown(sender, e, viewMap);
		}

		public override Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
		{
			if (restrictToStartViewMap)
			{
				// The view is taken from currentViewMap, not from the event. In a foreign view
				// only Escape reaches the base handler, after that view is repainted; other keys
				// are swallowed.
				if (!ReferenceEquals(startViewMap, currentViewMap))
				{
					if (e.KeyCode == Keys.Escape)
					{
						var viewMap2D = currentViewMap as ViewMap2D;
						if (viewMap2D != null)
						{
							using (Graphics graphics = viewMap2D.ViewForm.CreateGraphics())
							{
								viewMap2D.Repaint(graphics);
							}
						}
						else
						{
							currentViewMap.UpdateView(ViewUpdateReason.InvalidateView, currentViewMap);
						}
					}
					else
					{
						return Result.GoOn;
					}
				}
			}

			return base.OnKeyDown(sender, e, viewMap);
		}

		public Vector3 Axis
		{
			get { return _axis; }
		}

		public Vector2 BaseAxis2D
		{
			get { return _baseAxis2D; }
		}

		public enum RotateInViewPlaneState
		{
			SelectingCenterOfRotation,
			SelectingAngle
		}

		public RotateInViewPlaneState State
		{
			get { return _startPoint2D == null ? RotateInViewPlaneState.SelectingCenterOfRotation : RotateInViewPlaneState.SelectingAngle; }
		}

		public Vector2 StartPoint2D
		{
			get { return _startPoint2D; }
		}

		public double CurrentAngle
		{
			set
			{
				if (!Util.NearEqual(_angle, value))
				{
					_angle = value;
					SetStatusbarText();
				}
			}
		}

		public BaseObjectCollList TransformableObjects
		{
			get { return transformableObjects; }
		}

		public double CalculateAngle(Vector3 point)
		{
			if (_startPoint2D == null || _baseAxis2D == null)
			{
				return 0.0;
			}

			var viewMap = startViewMap as ViewMap2D;
			if (viewMap == null)
			{
				return 0.0;
			}

			// The point is mapped into the start view's view-manager coordinates, and the angle is
			// that of its offset from the centre, as given by Vector2.Angle.
			return (new Vector2(viewMap.ViewMan2D.WCtoViewManC(point)) - _startPoint2D).Angle;
		}

		private void ApplyRotation()
		{
			if (Util.Abs(_angle) < Double.Epsilon)
			{
				return;
			}

			var viewMap = startViewMap as ViewMap2D;
			if (viewMap == null)
			{
				return;
			}

			// The 2D centre is mapped back to world coordinates, because RotateObjects takes a
			// world point.
			Vector3 point = viewMap.ViewManCtoWorldC(_startPoint2D);
			document.RotateObjects(transformableObjects, point, _axis, -_angle, true);
			UpdateAllViews(ViewUpdateReason.ClearCursor);
		}
	}
}
