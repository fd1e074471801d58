using System.Collections.Generic;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;
using Brivelin.CySolid;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.CyGUI;

namespace Brivelin.CyAEC.Model
{
	/// <summary>
	/// 3D outlines from each view are defined as one contour.
	/// This ensures that the semantics of a level is the same for z equal 0! It is as defined in the floor view.
	/// Hence one cannot imagine that one defines a level in an isometric view!
	/// </summary>
	public class ToolChooseContour : ToolOnePoint
	{
		/// <summary>
		/// Null when the foil belongs to no story; every path that indexes it first checks that
		/// currentContour is not negative.
		/// </summary>
		protected Poly2List outlineContours;
		/// <summary>
		/// Index into outlineContours, or -1 when the pointer is inside no contour.
		/// </summary>
		protected int currentContour = -1;
		/// <summary>
		/// Level value of the story to which the contours belong you are currently choosing.
		/// </summary>
		private double startitz;
		/// <summary>
		/// Height of the story to which the contours belong you are currently choosing.
		/// </summary>
		private double height = 2.8;
		/// <summary>
		/// View maps whose cursor was already rebuilt for the current contour; emptied whenever the
		/// contour changes, so each view rebuilds once per change.
		/// </summary>
		private IList<IViewMapGeo> viewMapsNotReplaced = new List<IViewMapGeo>();

		public ToolChooseContour(Document doc, BFoil foil, string undoText) : base(doc, foil, undoText, null, ExclusiveMode.Exclusive)
		{
			// The pick is made in plan, so points are not forced onto the working plane.
			restrictToWorkingPlane = false;
			BStory story = AECManager.GetStoryFromFoil(document, this.foil);
			if (story != null)
			{
				outlineContours = story.GetOutlineContours();
				startitz = story.Level;
				height = story.Height;
			}
			ToolConstraintStack.Push(new ToolConstraintChooseContour());
			cursor = new CursorChooseObject(this);
		}

		public Poly2List OutlineContours
		{
			get { return outlineContours; }
		}

		internal int Currentcontour
		{
			get { return currentContour; }
			set
			{
				// Clearing only on a real change keeps hover moves inside the same contour from
				// rebuilding every view.
				if (currentContour != value)
				{
					currentContour = value;
					viewMapsNotReplaced.Clear();
				}
			}
		}

		/// <summary>
		/// Updates the cursor visualization for the currently chosen contour.
		/// </summary>
		/// <param name="viewMap">Current view map.</param>
		protected virtual void UpdateCursor(IViewMapGeo viewMap)
		{
			cursor.Lines3DClear();

			cursor.Clear3D(viewMap);
			int count = 0;
			foreach (ViewMan vm in document.ViewManContainer)
				count += vm.Count;

			// Once all views but one have been rebuilt, the shared 3D cursor is dropped before
			// rebuilding, e.g. with 3 view maps it is dropped once 2 are done.
			if (viewMapsNotReplaced.Count >= count - 1)
				Cursor.Cursor3D = null;

			if (currentContour < 0)
				return;

			Poly2 contour = outlineContours[currentContour];
			// Modifies the stored contour itself, so the chosen result is also the simplified
			// polygon.
			contour.RemoveUnnecessaryPoints();
			Poly3 poly = new Poly3(contour);
			cursor.Lines3DAddPoly(poly);
			// Fewer than three points enclose no area, so only the outline is shown and no solid
			// is swept.
			if (poly.Points.Count > 2)
			{
				Solid solid = new Solid();
				// Extrudes upward by the story height, giving a block as tall as the floor.
				solid.Sweep(poly, new Vector3(0, 0, height), 0, 0, 0);
				IMaterialList materialList = new MaterialList(1);
				IMaterial mat = SceneManager.CreateBaseMaterial();
				mat.BaseColor = new Color4(0, 1, 0);
				mat.Transparency = 0.4;
				materialList.Add(mat);

				cursor.Cursor3D = solid.VisualizationObject(materialList);
				if (cursor is CursorChooseObject)
				{
					Vector3 pos = poly.GetCenter();
					// The centre is lifted to the story level so the solid sits at the floor's
					// elevation rather than at zero.
					pos.z = startitz;
					(cursor as CursorChooseObject).Pos3D.CopyValuesFrom(pos);
				}
			}
		}

		/// <summary>
		/// Transfers the final point.
		/// </summary>
		/// <param name="point">The final point that the user has chosen.</param>
		protected override Result TransferPoint(Vector3 point)
		{
			Result myRes = base.TransferPoint(point);
			if (currentContour >= 0)
			{
				// The chosen contour is the tool's result; without one the click is ignored and
				// the tool keeps waiting.
				resultingObject = outlineContours[currentContour];
				return Result.Done;
			}
			return Result.Point;
		}

		/// <summary>
		/// This method recomputes the cursor visualization once for each view map
		/// whose cursor has been replaced since the chosen contour last changed.
		/// </summary>
		/// <param name="viewMap">The view map.</param>
		public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
		{
			// Repeated replace calls for the same view are skipped until the contour changes.
			if (!viewMapsNotReplaced.Contains(viewMap))
			{
				UpdateCursor(viewMap);
				viewMapsNotReplaced.Add(viewMap);
			}
		}

		/// <summary>
		/// Sets the Status Bar Text.
		/// </summary>
		public override void SetStatusbarText()
		{
			Application.StatusbarText = ResourceHelper.GetString("ToolChooseContour.Text");
		}
	}

	public class ToolConstraintChooseContour : ToolConstraint
	{
		public ToolConstraintChooseContour() { }

		/// <summary>
		/// This method is called when a new point to be transferred is available.
		/// It searches the contour that owns the point and returns whether the chosen
		/// contour has changed. Also it passes the chosen contour number to show it on the cursor.
		/// </summary>
		/// <param name="tool">The tool that the constraints has been added to.</param>
		/// <param name="point">The point the user has chosen.</param>
		public override bool ConstrainPoint(Tool tool, ref Vector3 point)
		{
			ToolChooseContour toolCC = tool as ToolChooseContour;
			if (point != null)
			{
				if (toolCC != null)
				{
					int current = toolCC.Currentcontour;
					Vector2 P2 = new Vector2(point);
					int choice = -1;
					// First match in list order wins when contours overlap or share an edge.
					for (int i = 0; toolCC.OutlineContours != null && i < toolCC.OutlineContours.Count; ++i)
					{
						if (toolCC.OutlineContours[i].IsPointInside(P2, true, true))
						{
							choice = i;
							break;
						}
					}
					toolCC.Currentcontour = choice;

					// True only on a change, so the cursor is rebuilt only when a different
					// contour is under the pointer.
					return (current != choice);
				}
			}
			return false;
		}
	}
}
