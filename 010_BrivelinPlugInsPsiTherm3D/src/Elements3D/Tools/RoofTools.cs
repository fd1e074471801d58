/*
 * Interactive roof drawing: RoofToolBase collects ground points, rebuilds a preview roof whenever
 * the cursor is replaced, and on accept opens the roof dialog and inserts a GuideRoofElement.
 * Subclasses supply the preview ground polygon and per-section edits through
 * CursorCreateGroundPoly and SetCustomRoofSections. The base versions return an empty polygon and
 * change nothing, so the base tool shows no preview. Computed faces are kept in cursorFaces and
 * the polygon they came from in groundPoly, and Cursor3dRoof reads both to draw. RoofToolHipRafter
 * completes two or three clicked points into a four-point ground polygon and makes every section
 * after the first two vertical.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Drawing;

using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using DortaRo.Common.Tools;
using DortaRo.Elements.SlabElements;
using GarmeZo;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;

using Application = Brivelin.CyCore.Application;
using WindingRule = Brivelin.CyMath.Util.WindingRule;


namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools
{
	public class RoofToolBase : CadTool3dUniversal
	{
		public RoofToolBase(Document doc, BFoil foil, int supType, string undoText)
			: base(doc, foil, undoText, null, Tool.ExclusiveMode.None, PolyType.Polygon)
		{
			restrictToWorkingPlane = false;
			referencePlane = null;

			// Roof defaults are looked up by supType; when none are stored, a new
			// GuideRoofProperties for that type is made.
			this.roofProps = Application.BaseProps.FindBaseProperties(typeof(GuideRoofElement), supType, typeof(GuideRoofProperties)) as GuideRoofProperties;
			if (roofProps == null)
			{
				roofProps = new GuideRoofProperties(typeof(GuideRoofElement), supType);
			}
			DefaultProps.Add(roofProps);

			Result res = ResetTool();
		}

		private BasePropertiesCollList defaultProps = new BasePropertiesCollList();

		public BasePropertiesCollList DefaultProps
		{
			get { return defaultProps; }
			set { defaultProps = value; }
		}

		private GuideRoofProperties roofProps;

		public GuideRoofProperties RoofProps
		{
			get { return roofProps; }
			set { roofProps = value; }
		}

		private SuperElement3DProperties superProps;

		public SuperElement3DProperties SuperProps
		{
			get { return superProps; }
			set { superProps = value; }
		}

		/// <summary>
		/// Preview state shared with Cursor3dRoof. CreateCursorFaces rebuilds the faces, and they
		/// are cleared after each accept or escape. groundPoly is the polygon the current faces
		/// were computed from.
		/// </summary>
		public Poly3List cursorFaces = new Poly3List();
		public Poly3 groundPoly = new Poly3();

		public override void CreateCursor()
		{
			cursor = new Cursor3dRoof(this);
		}

		public override void ModifyCursorOnReplace(CyCore.IViewMapGeo viewMap)
		{
			base.ModifyCursorOnReplace(viewMap);
			// The preview is recomputed after the base has updated the cursor, so it follows the
			// newest target point.
			CreateCursorFaces();
		}

		protected virtual CyCore.Tools.Tool.Result ResetTool()
		{
			P1 = null;
			P2 = null;
			P3 = null;
			TargetPoint = null;
			this.Poly.Points.Clear();
			RefEdge = null;
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.None;
			// Point mode, unlike the plane mode of the slab tools, with the reference plane fixed
			// just below.
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.Point;

			// Init Plane
			TargetPoint = new Vector3();
			this.referencePlane = new CyMath.PlanePN(0, 0, 0, 0, 0, 1);
			this.ReferenceplaneMatrix = new Matrix34();
			this.ReferenceplaneMatrixInvers = new Matrix34();

			return Result.Success;
		}

		protected virtual void SetCustomRoofSections(RoofStyleBaseProperties roofStypeProps)
		{ }

		protected virtual Poly3 CursorCreateGroundPoly()
		{
			return new Poly3();
		}

		/// <summary>
		/// Rebuilds the preview, which needs at least one picked point, a non-empty ground polygon
		/// and at least one roof section; any exception leaves no faces. groundPoly changes only
		/// when ComputeRoof succeeds, so a failed compute keeps the old polygon but draws nothing
		/// because the faces are empty.
		/// </summary>
		private void CreateCursorFaces()
		{
			try
			{
				cursorFaces.Clear();
				if (this.Poly.Points.Count < 1) return;
				Poly3 poly = CursorCreateGroundPoly();
				if (poly.Points.Count < 1) return;

				// This local variable shadows the roofProps field; it is built from the preview
				// polygon and RoofProps.
				GuideRoofProperties roofProps = new GuideRoofProperties(poly, RoofProps);

				if (roofProps.RoofSections.Count < 1) return;

				SetCustomRoofSections(roofProps);

				GarmeZoStyle roof = new GarmeZoStyle();
				roofProps.CopyValuesTo(roof);
				if (roof.ComputeRoof()) 
				{
					groundPoly = poly;
					cursorFaces.AddRange(roof.GetRoofPolygons()); 
				}
			}
			catch
			{ 
				cursorFaces.Clear(); 
			}
		}

		/// <summary>
		/// Builds the roof from roofPoly, shows its dialog and inserts it only on OK; cancel
		/// disposes it. View managers are disabled around geometry construction and insertion, and
		/// are re-enabled in finally only if dim shows they were disabled. On an exception, the
		/// roof is disposed unless it was already inserted, and the message is shown.
		/// </summary>
		public void CreateAndInsertRoof(Document doc, BFoil foil, string undoText, CyMath.Geo3D.Poly3 roofPoly)
		{
			bool dim = false;
			GuideRoofElement roof = null;
			bool inserted = false;
			try
			{
				GuideRoofProperties roofProps = new GuideRoofProperties(roofPoly, RoofProps);

				if (roofProps.RoofSections.Count < 1) return;

				SetCustomRoofSections(roofProps);

				roof = new GuideRoofElement(doc, roofProps);

				if (roof != null)
				{
					if (DialogResult.OK == roof.ShowDialog(Application.MDIWindow))
					{
						dim = doc.DisableAllViewMans(ViewManEnableToggleFlags.UpdateContent | ViewManEnableToggleFlags.UpdateLayout);

						roof.ConstructSolidGeometry();
						doc.Insert(roof, foil, undoText);
						inserted = true;
						
						PsiTherm3D.UpdatePsiTherm3DCtrlForm();
					}
					else
					{
						roof.Dispose();
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(null, ex.StackTrace, LoggingType.Debug);
				if (roof != null && !inserted)
				{
					roof.Dispose();
				}
				MessageBox.Show(ex.Message);
			}
			finally
			{
				if (dim)
				{
					doc.EnableAllViewMans(true);
				}
			}
		}
		public override CyCore.Tools.Tool.Result OnKeyDown(object sender, KeyEventArgs e, CyCore.IViewMapGeo viewMap)
		{
			// Poly is replaced by the completed preview polygon before the base handles the key,
			// so the base acts on the same points that were previewed.
			this.Poly.CopyValuesFrom(groundPoly);

			CyCore.Tools.Tool.Result res = base.OnKeyDown(sender, e, viewMap);

			if (res == Tool.Result.AcceptAndRestart)
			{
				// Only polygons with four or more points and counter-clockwise winding become
				// roofs; anything else is dropped without a message and the tool restarts.
				if (groundPoly.Points.Count > 3 && groundPoly.Winding == WindingRule.CounterClockwise)
				{
					CreateAndInsertRoof(document, foil, undoText, groundPoly);
				}
				groundPoly = new Poly3();
				cursorFaces.Clear();
			}
			else if (res == Tool.Result.EscapeAndRestart)
			{
				// Escape also clears the clicked points here.
				this.Poly.Points.Clear();
				groundPoly = new Poly3();
				cursorFaces.Clear();
			}
			return res;
		}

		protected override Tool.Result TransferPoint(Vector3 point)
		{
			try
			{
				Tool.Result temp = base.TransferPoint(point);

				// After the base records the point, the last polygon point is overwritten with the
				// target point computed by SetTargetPoint. Any exception ends the input with
				// EscapeAndRestart.
				SetTargetPoint(CurrentViewMap as ViewMapGeo);

				if(Poly.Points.Count > 0)
				{
					int pslc = Poly.Points.Count - 1;
					Poly.Points[pslc].CopyValuesFrom(targetPoint);
				}

				return Tool.Result.Success;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
				return Tool.Result.EscapeAndRestart;
			}

		}
	}


	/// <summary>
	/// Hip-rafter roof tool that uses roof property type 1.
	/// </summary>
	public class RoofToolHipRafter : RoofToolBase
	{
		public RoofToolHipRafter(Document doc, BFoil foil, string undoText)
			: base(doc, foil, 1, undoText)
		{
			restrictToWorkingPlane = false;
			referencePlane = null;

			Result r = ResetTool();
		}

		public override void SetStatusbarText()
		{
			// Statusbar
			base.SetStatusbarText();

			// Prompts for points 1 to 6 by count, and appends a closing hint while one to four
			// points are placed. At six or more points, only the base text remains.
			if (Count == 0)
			{
				Application.StatusbarText = ResourceHelper.GetString("ToolRoofHip.SetP1");
			}
			else if (Count == 1)
			{
				Application.StatusbarText = ResourceHelper.GetString("ToolRoofHip.SetP2");
			}
			else if (Count == 2)
			{
				Application.StatusbarText = ResourceHelper.GetString("ToolRoofHip.SetP3");
			}
			else if (Count == 3)
			{
				Application.StatusbarText = ResourceHelper.GetString("ToolRoofHip.SetP4");
			}
			else if (Count == 4)
			{
				Application.StatusbarText = ResourceHelper.GetString("ToolRoofHip.SetP5");
			}
			else if (Count == 5)
			{
				Application.StatusbarText = ResourceHelper.GetString("ToolRoofHip.SetP6");
			}

			if (Count >= 1)
			{
				if (Count < 5)
				{
					Application.StatusbarText += ResourceHelper.GetString("ToolRoofHip.CloseWin2D");
				}
			}
		}

		/// <summary>
		/// Called only from CreateCursorFaces after it checked that Poly has a point, so reading
		/// the last point below is in range.
		/// </summary>
		protected override Poly3 CursorCreateGroundPoly()
		{
			Poly3 poly = new Poly3();

			foreach (Vector3 p in this.Poly.Points)
			{
				poly.Points.Add(p);
			}

			// Temporary point at the current cursor position
			if (this.Poly.Points[this.Poly.Points.Count - 1].GetDistanceTo(TargetPoint) > 0.01)
			{
				// The cursor point is added only when it is more than 0.01 from the last click,
				// which avoids a duplicate vertex.
				poly.Points.Add(new Vector3(TargetPoint));
			}
			
			if (poly.Points.Count < 2)
			{
				return poly;
			}
			else if (poly.Points.Count == 2)
			{
				// 2 points equals to the line, we need 3 on least
				Vector3 d = poly.Points[1] - poly.Points[0];
				// Two points make a strip 1 unit deep on the left normal of the line in the xy
				// plane. Example: (0,0,0) and (4,0,0) give d (1,0,0) and normal (0,1,0), so the
				// extra points are (4,1,0) and (0,1,0).
				double length = d.Normalize();
				Vector3 normal = new Vector3(-d.y, d.x, 0);

				poly.Points.Add(poly.Points[1] + normal * 1);
				poly.Points.Add(poly.Points[0] + normal * 1);
			}
			else if (poly.Points.Count == 3)
			{
                // With three points, the distance of the third from line p0-p1 sets the depth,
                // keeping its sign. A size under 0.001 becomes -1 below -1e-6 and 1 otherwise, so
                // the polygon never collapses to a line.
                double dist = new Line3(poly.Points[0], poly.Points[1]).GetDistanceTo(poly.Points[2]);
                if (Math.Abs(dist) < 0.001)
                {
                    if (dist < -1e-06) { dist = -1; }
                    else { dist = 1; }
                }

				Vector3 d = poly.Points[1] - poly.Points[0];
				d.Normalize();
				Vector3 n = new Vector3(-d.y, d.x, 0);

                // The fourth point is p0 moved by dist along the left normal: p0 (0,0,0), p1
                // (4,0,0) and dist 3 give (0,3,0).
                int indx = poly.Points.Add(poly.Points[0] + n * dist);


                // The order p2, p1, p0, p3 is the reverse cycle of p0, p1, p2, p3, which turns a
                // clockwise polygon counter-clockwise as OnKeyDown requires. Four or more points
                // are returned as clicked.
                if (poly.Winding == WindingRule.Clockwise)
                {
                    Poly3 reverse = new Poly3();
                    int rev0 = reverse.Points.Add(poly[2]);
                    int rev1 = reverse.Points.Add(poly[1]);
                    int rev2 = reverse.Points.Add(poly[0]);
                    int rev3 = reverse.Points.Add(poly[3]);
                    poly = reverse;
                }
			}

			return poly;
		}

		protected override void SetCustomRoofSections(RoofStyleBaseProperties roofStypeProps)
		{
			// With more than two sections, the first two take the first crease of the default
			// section, and the rest get pitch π/2 (90 degrees) and no overhang. With two or fewer
			// sections, nothing changes.
			if (roofStypeProps.RoofSections.Count > 2)
			{
				for (int i = 0; i < 2; i++)
				{
					roofStypeProps.RoofSections[i].RoofCreases[0].CopyValuesFrom(roofStypeProps.DefaultSection.RoofCreases[0]);
				}

				for (int i = 2; i < roofStypeProps.RoofSections.Count; i++)
				{
					roofStypeProps.RoofSections[i].RoofCreases[0].Pitch = Math.PI / 2.0;
					roofStypeProps.RoofSections[i].RoofCreases[0].Overhang = 0;
				}
			}
		}
	}

	/// <summary>
	/// Roof cursor that draws the slab cursor, then the tool's ground polygon and its preview faces
	/// in blue.
	/// </summary>
	public class Cursor3dRoof : Cursor3dSlab
	{
		private Color4 roofColor = new Brivelin.MeltaBex.Color4(Color.Blue);

		public Cursor3dRoof(Brivelin.CyCore.Tools.Tool tool)
			: base(tool)
		{ }

		protected override void Draw2DPrimitives(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			base.Draw2DPrimitives(graphics, viewMap, point);
		}

		protected override void Draw3DPrimitives(Vector3 point)
		{
			base.Draw3DPrimitives(point);

			RoofToolBase tool = this.Tool as RoofToolBase;

			if (tool != null)
			{
				// Nothing extra is drawn until a preview has been computed.
				if (tool.cursorFaces.Count > 0)
				{
					LocalDrawPolygon3D(tool.groundPoly, null);

					foreach (Poly3 poly in tool.cursorFaces)
					{
						LocalDrawRoofPolygon3D(poly, roofColor);
					}
				}
			}
		}

		protected void LocalDrawRoofPolygon3D(Poly3 poly, Color4 col)
		{
			try
			{
				for (int i = 0; i < poly.Points.Count; i++)
				{
					ColoredLine3 cline = new ColoredLine3();

					if (col != null)
					{
						cline.Color = col;
					}

					int nextPIndex = (i + 1) % poly.Points.Count;

					cline.Line.p1.CopyValuesFrom(poly.Points[i]);
					cline.Line.p2.CopyValuesFrom(poly.Points[nextPIndex]);
					cline.Endless = false;
					cline.ParentNode = visuObject;
					int c = visuObject.Lines3D.Add(cline);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, "Cursor3dRoof.LocalDrawRoofPolygon3D", ex, LoggingType.Debug);
			}
		}
	}

}
