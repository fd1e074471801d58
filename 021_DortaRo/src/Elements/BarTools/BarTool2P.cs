/*
 * Enters a bar by two clicks. The first click fixes P1 and switches the cursor to a wireframe bar
 * preview; the second fixes P2, inserts the bar through InsertBar and clears the collected points
 * so another bar can start. The base tool collects the points, and Count after its TransferPoint
 * picks the step, with SetStatusbarText prompting for the matching click. In a plan view,
 * SetTargetPoint adds a horizontal reference plane for the cursor.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyAEC;
using Brivelin.CyNcStruct;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using DortaRo.Common.Tools;
using DortaRo.Elements.BarElements;
using Brivelin.CyAEC.Elements;
using Application = Brivelin.CyCore.Application;
using Cursor = Brivelin.CyCore.Cursors.Cursor;

namespace DortaRo.Elements.BarTools
{
	public class BarTool2P : BarToolBase
	{
		#region constructors/destructors

		/// <summary>
		/// Setup a tool for entering a bar
		/// </summary>
		public BarTool2P(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode, BarBaseProperties barProps)
			: base(doc,foil,undoText,cursor,exclusiveMode,barProps)
		{
			// The flags are reset to none before the crosswire is set, so only the crosswire is
			// active at the start.
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.none;
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.crosswire;
		}

		#endregion

		#region methods

		/// <summary>
		/// Driven by the Element menu cancel
		/// </summary>
		public override void Menu_CancelClick(object sender, EventArgs e)
		{
			UpdateAllViews(ViewUpdateReason.DrawCursor);
			document.ToolStack.Pop(Result.Abort);
		}

		#region SetTargetPoint
		/// <summary>
		/// Position the cursor on screen within the perspective "3D" view
		/// </summary>
		/// <param name="viewMap">View management object for display</param>
		public override void SetTargetPoint(IViewMapGeo viewMap)
		{
			// create a plane to lock the cursor on if the view is a plan view
			if (CurrentViewMap.ViewMan is ViewManTopView)
			{
				// The plane runs through the current point at the working plane's height. The
				// matrix is a pure translation, so its transformed Z axis stays unit Z and the
				// plane is horizontal.
				ReferenceplaneMatrix = Matrix34.Translation(currentPoint.x,currentPoint.y,foil.WorkingPlane.PlanePoint.z);
				ReferenceplaneMatrixInvers = Matrix34.Invert(ReferenceplaneMatrix);
				referencePlane = new PlanePN(ReferenceplaneMatrix.Origin, ReferenceplaneMatrix.MultNormalNotNormalize(Vector3.unitZ));
			}
			else
				referencePlane = null;

			base.SetTargetPoint(viewMap);
		}
		#endregion

		#region TransferPoint
		protected override Result TransferPoint(Vector3 point)
		{
			var rc = base.TransferPoint(point);

			if (this.Count == 1)
			{
				P1 = new Vector3(targetPoint);
				// As in the constructor, the flags pass through none before the bar preview set is
				// applied.
				UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.none;
				UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.barEle | Cursor3dUniversalFlags.crosswire| Cursor3dUniversalFlags.barEleWireframe;

			}
			else if (this.Count > 1)
			{
				P2 = new Vector3(targetPoint);
				AECElement ele = this.InsertBar(true, null);
				
				this.Poly.Points.Clear();

				return Result.GoOn;
			}

			return Result.GoOn;
		} 
		#endregion

		#region OnKeyDown
		public override Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
		{
			return base.OnKeyDown(sender, e, viewMap);
		}
		#endregion

		#region SetStatusbarText
		public override void SetStatusbarText()
		{
			base.SetStatusbarText();

			// Only the first two steps get their own prompt; for any other count the text set by
			// the base stays.
			if (this.Count == 0)
			{
				Application.StatusbarText = ResourceHelper.GetString(Constants._GENERIC_Msg_LeftClickFirstPoint);
			}
			else if (this.Count == 1)
			{
				Application.StatusbarText = ResourceHelper.GetString(Constants._GENERIC_Msg_LeftClickSecondPoint);
			}
		}
		#endregion

		#endregion
	}
}
