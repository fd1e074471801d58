/*
 * Draws the cursor for a midpoint construction that runs inside a parent 3D tool, as 2D primitives
 * and as 3D crosswires and lines. Both draw paths read the owning tool as ToolMidPoint and its
 * ParentTool as CadTool3dUniversal, and draw only when both are present. Once the midpoint tool
 * has a start point and the parent has P1, they show the start point, the midpoint between it and
 * the cursor point, and a link from P1 to that midpoint. Before that, only the cursor point is
 * marked.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Tools.PointConstruction;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using System.Drawing;
namespace DortaRo.Common.Tools.PointConstruction
{
	public class CursorMidPoint3D : Cursor3dUniversal
	{
		//------------------------------
		#region //--- attributes
		//------------------------------
		#endregion attributes

		
		//--------------------
		#region //--- construction/destruction
		//--------------------
		public CursorMidPoint3D(Tool tool) : base(tool) {}

		#endregion construction/destruction


		//--------------------
		#region //--- drawing methods
		//--------------------
		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			base.Draw(graphics, viewMap, point);
		}

		protected override void Draw2DPrimitives(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			ToolMidPoint tool_midpoint = tool as ToolMidPoint;
			CadTool3dUniversal parent_tool = tool_midpoint.ParentTool as CadTool3dUniversal;
			if (tool_midpoint != null && parent_tool != null)
			{
				if ((tool_midpoint.Count > 0) && (parent_tool.P1 != null))
				{
					// draw tool midpoint
					DrawSnap(graphics, viewMap, tool_midpoint.StartPoint);
					// The midpoint is worked out again from StartPoint and the live cursor point
					// on every draw, so it moves with the mouse.
					DrawSnap(graphics, viewMap, tool_midpoint.StartPoint.MidPoint(point));
					DrawSnap(graphics, viewMap, point);
					DrawLine2D(tool_midpoint.StartPoint, point);
					// parent tool
					DrawLine2D(parent_tool.P1, tool_midpoint.StartPoint.MidPoint(point));
					DrawSnap(graphics, viewMap, parent_tool.P1);
				}
				else
				{
					// tool midpoint
					DrawSnap(graphics, viewMap, point);
				}
			}
		}

		public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
		{
			base.Draw3D(viewMap, point);
		}

		protected override void Draw3DPrimitives(Vector3 point)
		{
			ToolMidPoint tool_midpoint = tool as ToolMidPoint;
			CadTool3dUniversal parent_tool = tool_midpoint.ParentTool as CadTool3dUniversal;
			if (tool_midpoint != null && parent_tool != null)
			{
				// cursorgröße in weltkoordinaten
				double cursorsize = System.Math.Max(0.05, parent_tool.GetWorldSnapRadius());
				// The parent's cursor flags are copied on each draw so these crosswires follow the
				// parent's style; the cast throws if the parent's cursor is of another type.
				CursorFlags = ((Cursor3dUniversal)parent_tool.Cursor).CursorFlags;

				// This is the same condition as the 2D path: it needs a start point (Count > 0)
				// and the parent's P1.
				if (tool_midpoint.Count > 0 && parent_tool.P1 != null)
				{
					// rotes kreuz startpunkt
					DrawCrosswire3D(tool_midpoint.StartPoint, cursorsize, new Color4(1, 0, 0));
					// rotes kreuz zwischenpunkt
					DrawCrosswire3D(tool_midpoint.StartPoint.MidPoint(point), cursorsize, new Color4(1, 0, 0));
					// aktuelles kreuz
					DrawCrosswire3D(null, cursorsize, point, point);
					// verbindungslinie mit rubberband
					// line tool midpoint
					Color4 color = new Color4(1, 0, 0);
					// A red segment runs from the start point to the cursor point and is attached
					// to visuObject, so it is drawn as part of this cursor.
					ColoredLine3 coloredline3d = new ColoredLine3();
					coloredline3d.Line.p1.CopyValuesFrom(tool_midpoint.StartPoint);
					coloredline3d.Line.p2.CopyValuesFrom(point);
					coloredline3d.Color = color;
					coloredline3d.Endless = false;
					coloredline3d.ParentNode = visuObject;
					int line_id = visuObject.Lines3D.Add(coloredline3d);

					// line parent tool
					color = new Color4(0, 1, 0);
					// A green segment runs from the parent's P1 to the live midpoint; color stays
					// green for the cross drawn at P1 below.
					coloredline3d = new ColoredLine3();
					coloredline3d.Line.p1.CopyValuesFrom(parent_tool.P1);
					coloredline3d.Line.p2.CopyValuesFrom(tool_midpoint.StartPoint.MidPoint(point));
					coloredline3d.Color = color;
					coloredline3d.Endless = false;
					coloredline3d.ParentNode = visuObject;
					visuObject.Lines3D.Add(coloredline3d);

					// grünes kreuz referenzpunkt
					DrawCrosswire3D(parent_tool.P1, cursorsize, color);
				}
				else
				{
					// aktuelles kreuz
					DrawCrosswire3D(null, cursorsize, point, point);
				}
			}
		}

		#endregion drawing methods
	} // CursorMidPoint3d
}
