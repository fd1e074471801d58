/*
 * Creates ellipse objects from points the user picks, building on the point collection of
 * ToolEllipse. The constructor loads the default ellipse properties from the application's base
 * properties, or makes new ones, and every ellipse this tool inserts shares that one properties
 * object. Each picked point passes through TransferPoint; once enough points are collected for the
 * current EllipseType, InsertEllipse builds the geometry from Points and the start view's
 * transform and inserts it into the document. The points are then reset so the next ellipse can
 * start at once.
 */
using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Tools;

namespace Brivelin.PlugIns.Graphics2D
{
	/// <summary>
	/// Tool to create ellipses.
	/// Most of the code is inherited from Brivelin.CyCore.Tools.ToolEllipse.
	/// </summary>
	public class EllipseTool : ToolEllipse
	{
		public EllipseTool(Document doc, BFoil foil, string undoText, Cursor cursor,
			ExclusiveMode exclusiveMode, int nPoints, EllipseType ellipseType, bool bDiameter)
			: base(doc, foil, undoText, cursor, exclusiveMode, nPoints, ellipseType, bDiameter)
		{
			restrictToWorkingPlane = false;

			// Take properties from default settings.
			ellipseProps = (Filled2DProperties)Application.BaseProps.FindBaseProperties(typeof(BaseEllipse), 0);
			// No default is registered for BaseEllipse, so a fresh Ellipse-type properties object
			// is used instead.
			if (ellipseProps == null)
			{
				ellipseProps = new Filled2DProperties(typeof(BaseEllipse), 0, Filled2DType.Ellipse);
			}

			// A null cursor makes the tool build its own default cursor.
			if (cursor == null)
				CreateDefaultCursor();
		}

		/// <summary>
		/// Radii are measured in view-manager coordinates, while the centre stays in world
		/// coordinates. When the start view's manager is not a ViewMan2D, the transform stays
		/// identity and the view-specific flag stays false. A view-specific ellipse goes only into
		/// the start view map; any other goes into the tool's foil.
		/// </summary>
		private void InsertEllipse()
		{
			UpdateAllViews(ViewUpdateReason.ClearCursor);

			Matrix4 ee = new Matrix4();
			ee.InitIdentity();
			bool flag = false;
			ViewMan2D viewMan2D = startViewMap.ViewMan as ViewMan2D;
			if (viewMan2D != null)
			{
				ee = viewMan2D.Transform;
				flag = viewMan2D.PrefersViewSpecific;
			}
			switch (Type)
			{
				case EllipseType.TwoPointsRadius:
				{
					Vector2 vector = new Vector2(viewMan2D.WCtoViewManC(Points[0]));
					Vector2 vector2 = new Vector2(viewMan2D.WCtoViewManC(Points[1]));
					// The first point is the centre and the second gives the corner of the
					// bounding box, e.g. view points (2,3) and (7,1) give radii 5 and 2.
					double num = Util.Abs(vector2.x - vector.x);
					double num2 = Util.Abs(vector2.y - vector.y);
					Ellipse3 g = new Ellipse3(Points[0], num, num2, ee.ZAxis);
					BaseEllipse bc = new BaseEllipse(document, flag, g, ellipseProps);
					if (bc.IsViewSpecific)
					{
						document.InsertExclusively(bc, startViewMap, undoText);
						return;
					}
					document.Insert(bc, foil, undoText);
					return;
				}
				case EllipseType.TwoPointsDiameter:
				{
					Vector2 vector3 = new Vector2(viewMan2D.WCtoViewManC(Points[0]));
					Vector2 vector4 = new Vector2(viewMan2D.WCtoViewManC(Points[1]));
					// The two points are opposite corners and the centre is their midpoint, e.g.
					// (0,0) and (6,4) give centre (3,2) and radii 3 and 2.
					Vector2 vector5 = vector3.MidPoint(vector4);
					double num3 = Util.Abs(vector4.x - vector5.x);
					double num4 = Util.Abs(vector4.y - vector5.y);
					Ellipse3 g2 = new Ellipse3(Points[0].MidPoint(Points[1]), num3, num4, ee.ZAxis);
					BaseEllipse bc = new BaseEllipse(document, flag, g2, ellipseProps);
					if (bc.IsViewSpecific)
					{
						document.InsertExclusively(bc, startViewMap, undoText);
						return;
					}
					document.Insert(bc, foil, undoText);
					return;
				}
				case EllipseType.ThreePoints:
				{
					Vector3 vector6 = Points[0].Transformed(ee);
					Vector3 vector7 = Points[1].Transformed(ee);
					Vector3 vector8 = Points[2].Transformed(ee);
					// The first two points give the major axis and its rotation, and the third
					// point's distance from their midpoint gives the other radius. For example,
					// (0,0), (4,0) and (2,3) give midpoint (2,0), radii 2 and 3, and the angle of
					// the x axis.
					double angle = (vector7 - vector6).Angle;
					Vector3 vector9 = vector6.MidPoint(vector7);
					double length = (vector7 - vector9).Length;
					double length2 = (vector8 - vector9).Length;
					Ellipse3 g3 = new Ellipse3(Points[0].MidPoint(Points[1]), length, length2, ee.ZAxis, angle);
					BaseEllipse bc = new BaseEllipse(document, flag, g3, ellipseProps);
					if (bc.IsViewSpecific)
					{
						document.InsertExclusively(bc, startViewMap, undoText);
						return;
					}
					document.Insert(bc, foil, undoText);
					return;
				}
				default:
					return;
			}
		}

		/// <summary>
		/// The result is always GoOn whatever the base returns, so the tool stays active. Clearing
		/// Points and Count after the insert starts a new ellipse with the next pick.
		/// </summary>
		protected override Result TransferPoint(Vector3 point)
		{
			Result result = base.TransferPoint(point);
			if (Count >= NumberOfPoints)
			{
				InsertEllipse();
				Points.Clear();
				Count = 0;
			}
			return Result.GoOn;
		}

		/// <summary>
		/// Each call returns a new list holding the single shared properties object.
		/// </summary>
		public override BasePropertiesCollList Properties
		{
			get
			{
				BasePropertiesCollList basePropertiesCollList = new BasePropertiesCollList();
				basePropertiesCollList.Add(ellipseProps);
				return basePropertiesCollList;
			}
		}

		public Filled2DProperties Props
		{
			get
			{
				return ellipseProps;
			}
		}

		private Filled2DProperties ellipseProps;
	}
}
