/*
 * Tool for placing a boundary legend element with a single picked point. The constructor starts
 * from a clone of the registered default legend properties and sizes the legend height from the
 * number of boundary result rows of the active detail. It then builds a preview box and toggle
 * offsets from a temporary element, and moves them onto the working plane in 2D views. When the
 * base class reports a picked point, TransferPoint calls MyAddBLegend. That method refuses a
 * second legend on the same foil, turns on the plot's legend flag, maps the point back to foil
 * coordinates and inserts the new element.
 */
using System;
using System.Text;


using Brivelin.CyCore;
using Brivelin.CyCore.Tools;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;

using Brivelin.MeltaBex;
using Brivelin.CyAEC;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;

using System.Windows.Forms;

using Brivelin.PlugIns.PsiTherm3D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Printout;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.BoundaryLegend
{
	public class ToolBoundaryLegend : ToolOnePoint
	{
		//---------------------------------------------------------------------

		private BoundaryLegend3DProperties legendProps;

		//---------------------------------------------------------------------

		private Poly3 boxPoly;
		public Poly3 Rect
		{
			get { return boxPoly; }
		}

		//---------------------------------------------------------------------

		public ToolBoundaryLegend(BFoil foil, IView view, string undoText, Tool.ExclusiveMode exclusiveMode)
			: base(view.Document, view.ActiveFoil, undoText, null, exclusiveMode)
		{
            restrictToWorkingPlane = false;

			// If no default properties are registered, new ones are created instead of the clone.
			legendProps = CyCore.Application.BaseProps.FindBaseProperties(typeof(BoundaryLegend3DElement), 0, typeof(BoundaryLegend3DProperties)) as BoundaryLegend3DProperties;
			if (legendProps != null)
				legendProps = legendProps.Clone() as BoundaryLegend3DProperties;
			else
				legendProps = new BoundaryLegend3DProperties(typeof(BoundaryLegend3DProperties), 0);



			//--
			PsiDetail3DElement dt = PsiTherm3D.GetActivePsiDetail3DElement();

			// Psi-value calculations read the psi boundary list and every other calculation type
			// reads the F-value list; a null anywhere along either chain leaves count at 0.
			int count = 0;
			if (dt.DetailProps != null)
			{
				if (dt.DetailProps.CalcType == ePsiTherm3DTypeOfCalculation.psiValue)
				{
					if (dt.ResultsPsiCalc != null)
					{
						if (dt.ResultsPsiCalc.BoundaryListPsiValues != null)
							count = dt.ResultsPsiCalc.BoundaryListPsiValues.Count;
					}
				}
				else
				{
					if (dt.ResultsFValCalc != null)
					{
						if (dt.ResultsFValCalc.BoundaryListFValues != null)
							count = dt.ResultsFValCalc.BoundaryListFValues.Count;
					}
				}
			}
			if (count > 0)
			{
				// Rows of TextSize are separated by gaps of 0.2 TextSize, e.g. TextSize 1 and
				// count 3 gives 3 + 0.4 = 3.4, then header size and one more 0.2 gap are added.
				double txtheight = legendProps.TextSize * count + (legendProps.TextSize * 0.2 * (count - 1));
				legendProps.Height = txtheight + legendProps.ColumnHeaderSize + legendProps.TextSize * 0.2;
			}
			else
			{
				// With no results, space for one text row is still reserved below the header.
				legendProps.Height = legendProps.ColumnHeaderSize + legendProps.TextSize + legendProps.TextSize * 0.2;
			}
			//--

			BoundaryLegend3DElement BL = new BoundaryLegend3DElement(view.Document, legendProps);

            IToggleOffsetProvider iToggleOffsetProvider = BL;
			if (iToggleOffsetProvider != null) iToggleOffsetProvider.AddToggleOffsets(toggleOffsets, Modifications.Geometry | Modifications.Graphical);
            // The temporary element only supplies the preview outline, exposed through Rect; it is
            // never inserted.
            boxPoly = BL.GetBoxPoly3();
            boxPoly.Closed = true;

			ViewMan2D iViewMap = view.ViewMap.ViewMan as ViewMan2D;
			if (iViewMap != null)
			{	// bei 2D wird die Box und die Toggle-Offsets auf die Arbeitsebene transformiert (fuer Darstellung und Naeherung)
				boxPoly.Transform(iViewMap.Transform);
				foreach (Vector3 v in ToggleOffsets) v.Transform(iViewMap.Transform);
			}

			cursor = new BoundaryLegendCursor3D(this);
		}

		//---------------------------------------------------------------------

		public override void ToggleInputMode()
		{
			base.ToggleInputMode();
		}

		//---------------------------------------------------------------------

		private void MyAddBLegend(Vector3 vP1)
		{
			// Any exception is only logged with its stack trace, so the user gets no message and
			// nothing is inserted.
			try
			{
				bool viewSpecific = false;
				// A view that prefers view-specific content gets the legend inserted exclusively
				// into the start view instead of the foil.
				ViewMan2D iViewMap = startViewMap.ViewMan as ViewMan2D;
				if (iViewMap != null) viewSpecific = iViewMap.PrefersViewSpecific;

				BFoil currentFoil = startViewMap.ViewFoil;
				BoundaryLegend3DElement existing = BoundaryLegend3DElement.Find(currentFoil);
				if (existing != null)
				{
					MessageBox.Show(ResourceHelper.GetString("Err.BLexist"), existing.GetTypeName(TypeNameCase.CommonSingular),
						MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}

				Plot2DElement sp = Plot2DElement.GetPlotData2DFromFoil(currentFoil);
				// Without plot data for the foil, no legend is placed.
				if (sp == null || sp.Plot2DProps == null) return;
				if (!sp.Plot2DProps.DrawBoundaryLegend) sp.Plot2DProps.DrawBoundaryLegend = true;

				// The offset is added while still in plane coordinates, so the inverse transform
				// below moves both together.
				Vector3 v = vP1 + ToggleOffset;
				ViewMan2D view2D = startViewMap.ViewMan as ViewMan2D;
				if (view2D != null)
				{	// legend element knows nothing about plane views so ...
					Matrix4 toFoil = view2D.Transform.Inverse(); // ... coordinates are transformed from plane view to foil  
					v.Transform(toFoil);
				}

				//---------//

				BoundaryLegend3DProperties lProp = legendProps.Clone() as BoundaryLegend3DProperties;
				BoundaryLegend3DElement iNew = new BoundaryLegend3DElement(document, lProp);
				// The legend is positioned by translation only.
				iNew.Transformation.Matrix.InitTranslated(v.x, v.y, v.z);

				if (iViewMap != null)
					iViewMap.ViewVisibilities.SetBaseObjectTypeVisible(typeof(BoundaryLegend3DElement));

				if (viewSpecific)
					document.InsertExclusively(iNew, startViewMap, undoText);
				else
					document.Insert(iNew, foil, undoText);

				PsiTherm3D.InvalidatePostprocessing();
			}
			catch (Exception e) { Logging.Log(this, e.StackTrace); }
		}

		//---------------------------------------------------------------------

		protected override Result TransferPoint(Vector3 point)
		{
			Result output = base.TransferPoint(point);
			// One point is enough, so AtLeastOneStep is turned into Success to finish the tool;
			// all other results pass through unchanged.
			if (output == Result.AtLeastOneStep)
			{
				// AtLeastOneStep - halt, wenn nur ein Punkt benoetigt wird
				MyAddBLegend(point);
				return Result.Success;
			}
			return output;
		}
	}
}
