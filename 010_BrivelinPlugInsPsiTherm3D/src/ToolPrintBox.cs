/*
 * Lets the user draw a rectangular print box in a 2D view and inserts it as a PsiPrintBoxElement.
 * TransferPoint feeds each pick to the ToolRectangle base. When the base reports the rectangle
 * complete, InsertPrintBox builds the four corners, either from two opposite corners aligned to
 * the view axes or from a base edge plus a third point. CreateBaseRect rejects a box with a
 * zero-length side. The picks are then cleared so another box can be drawn, and fp serves both as
 * the box style and as the tool's property list.
 */
using System;
using System.Text;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;

using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PrilaZo;

using System.Windows.Forms;


namespace Brivelin.PlugIns.PsiTherm3D
{
	public class ToolPrintBox : ToolRectangle
	{
		/// <summary>
		/// Looked up once in the constructor from the stored defaults for PsiPrintBoxElement, or
		/// created as a rectangle-type default when none exist.
		/// </summary>
		private Filled2DProperties fp;

		public ToolPrintBox(Document doc, BFoil foil, string undoText, int nPoints, RectType rectType)
			: base(doc, foil, undoText, null, Tool.ExclusiveMode.TOOL_MODELESS_ANY, nPoints, rectType)
		{
			restrictToWorkingPlane = false;
			fp = (Filled2DProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(PsiPrintBoxElement), 0, typeof(Filled2DProperties));
			if (fp == null) 
			{ fp = new Filled2DProperties(typeof(PsiPrintBoxElement), 0, Filled2DType.RECTANGLE); }
			CreateDefaultCursor(false);
		}

		#region Template methods
		public override BasePropertiesCollList Properties
		{
			get
			{
				// Builds a new list on every read, holding only fp.
				BasePropertiesCollList bpc = new BasePropertiesCollList();
				int idx = bpc.Add(fp);
				return bpc;
			}
		}

		protected override Result TransferPoint(Vector3 point)
		{
			// The base collects the picks; only when it signals COMPLETED is a box inserted and
			// the pick list and Count reset. CONTINUE is returned even then, so the tool stays
			// active for the next box.
			if (base.TransferPoint(point) == Result.COMPLETED)
			{
				bool ok = InsertPrintBox();
				Points.Clear();
				Count = 0;
			}
			return Result.CONTINUE;
		}
		protected virtual PsiPrintBoxElement CreateBaseRect(bool viewSpecific, Vector3 p1, Vector3 p2, Vector3 p3, Vector3 p4, bool showUserMessage)
		{
			// Sides are measured from p1 to its neighbours p2 and p4. If either is near zero, for
			// example two identical picks, no element is made and null is returned, with an error
			// box only when showUserMessage is true.
			double dist = p1.GetDistanceTo(p2);
			double dist1 = p1.GetDistanceTo(p4);
			if (Util.NearZero(dist) || Util.NearZero(dist1))
			{
				if (showUserMessage)
				{
					DialogResult dr = MessageBox.Show(null, ResourceHelper.GetString("lbl_err_func_not_valid"), ResourceHelper.GetString("lbl_err_wrong_input"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
				}
				return null;
			}
			else
				return new PsiPrintBoxElement(document, viewSpecific, p1, p2, p3, p4, fp);
		}

		private bool InsertPrintBox()
		{
			try
			{
				// Only a ViewMan2D is accepted, since both branches below rely on its coordinate
				// conversions and view visibilities.
				ViewMan2D vm = currentViewMap.ViewMan as ViewMan2D;
				if (vm == null) 
				{
					return false; 
				}
				//warnning if configed
				PsiPrintBoxElement bef = PsiPrintBoxElement.Find(currentViewMap.ViewFoil);
				// Only one print box is allowed per view foil; if one is found, the user is told
				// and nothing is inserted.
				if (bef != null)
				{
					DialogResult dr = MessageBox.Show(ResourceHelper.GetString("invalid_box_outline"), bef.GetTypeName(TypeNameCase.Singular));
					return false;
				}
				bool viewSpecific = vm.PrefersViewSpecific;
				// Ensures the print box type is visible in this view, so the new box is shown.
				vm.ViewVisibilities.SetBaseObjectTypeVisible(typeof(PsiPrintBoxElement));
				switch (base.Type)
				{
					case RectType.TWOPOINT_RECTANGLE:
						// Calculate coordinates in ViewCS
						Vector2 p1 = new Vector2(vm.WCtoViewManC(Points[0]));
						Vector2 p2 = new Vector2(vm.WCtoViewManC(Points[1]));
						// Example: view picks (5,1) and (2,4) give min (2,1) and max (5,4). The
						// corners then run min, (2,4), max, (5,1), walking the rectangle's edge
						// whichever corner was picked first.
						Vector2 min = new Vector2(System.Math.Min(p1.x, p2.x), System.Math.Min(p1.y, p2.y));
						Vector2 max = new Vector2(System.Math.Max(p1.x, p2.x), System.Math.Max(p1.y, p2.y));
						Vector2 p3 = new Vector2(min.x, max.y);
						Vector2 p4 = new Vector2(max.x, min.y);

						// Convert to WCS
						Vector3 v11 = vm.ViewManCtoWC(new Vector3(min));
						Vector3 v22 = vm.ViewManCtoWC(new Vector3(p3));
						Vector3 v33 = vm.ViewManCtoWC(new Vector3(max));
						Vector3 v44 = vm.ViewManCtoWC(new Vector3(p4));

						// Create box
						PsiPrintBoxElement ref2DBox = CreateBaseRect(viewSpecific, v11, v22, v33, v44, true);
						if (ref2DBox == null)
						{
							return false;
						}
						// Insert it in the appropriate way
						if (ref2DBox.IsViewSpecific)
						{
							// A view-specific box is inserted only into the current view map;
							// otherwise it goes onto the tool's foil.
							document.InsertExclusively(ref2DBox, currentViewMap, undoText);
						}
						else
						{
							document.Insert(ref2DBox, foil, undoText);
						}
						return true;
					case RectType.THREEPOINT_RECTANGLE:
						// Calculate perpendicular point from p1, p2 on a line through p3
						Vector3 perp = new Line3(Points[0], Points[1]).PerpendicularPoint(Points[2]);
						// Calculate offset between p3 and p-perp
						Vector3 distVector = Points[2] - perp;
						// Calculate corner opposite p2
						Vector3 p3_ = Points[1] + distVector;
						// Calculate corner opposite p1
						Vector3 p4_ = Points[0] + distVector;

						// Example: picks (0,0,0), (4,0,0) and (1,3,0) give the foot (1,0,0), the
						// offset (0,3,0) and the corners (4,3,0) and (0,3,0).
						PsiPrintBoxElement ref3DBox = CreateBaseRect(viewSpecific, Points[0], Points[1], p3_, p4_, true);
						if (ref3DBox == null)
							return false;
						// Insert it in the appropriate way
						if (ref3DBox.IsViewSpecific)
						{
							// This branch passes startViewMap, where the two-point branch passes
							// currentViewMap.
							document.InsertExclusively(ref3DBox, startViewMap, undoText);
						}
						else
						{
							document.Insert(ref3DBox, foil, undoText);
						}
						return true;
				}
				return false;
			}
			catch (Exception ex)
			{
				// Any exception is logged with its stack trace at critical level, and the insert
				// reports false.
				Logging.Log(this, ex.StackTrace, LoggingType.CRITICAL);
				return false;
			}
		}
		#endregion
	}
}
