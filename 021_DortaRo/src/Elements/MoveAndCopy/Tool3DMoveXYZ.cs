/*
 * Move tool that takes the selection to a new position using two picked points. At step 2 the
 * picked point becomes the handle, and at step 3 the second point becomes the destination. The
 * tool then goes to step 4, runs DoStep3 and resets for the next selection. Between the picks the
 * cursor previews solids translated from the handle to the live target point. DoStep3 lets a
 * dialog add a relative offset before the originals are moved; subclasses override it to copy
 * instead.
 */
using System.Collections.Generic;
using System.Windows.Forms;

using Brivelin.AECPlus;
using Brivelin.AECPlus.GeoTools;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using DortaRo.Common.Tools;
using A;

namespace DortaRo.Elements.MoveAndCopy
{
	public class Tool3DMoveXYZ : Tool3DMoveCopyBase
	{
        public Tool3DMoveXYZ(global::Brivelin.CyCore.Document doc, BFoil foil, string undoText, global::Brivelin.CyCore.Cursors.Cursor cursor, ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode)
		{
			mainStatusText = ResourceHelper.GetString(VN.L(210));
		}

        /// <summary>
        /// Starts at startStep with a ready selection, so it can skip the selection tool; startStep
        /// should be 2 or 3 for the point picks in TransferPoint to apply.
        /// </summary>
        public Tool3DMoveXYZ(int startStep, BaseObjectCollList selectedObjects, global::Brivelin.CyCore.Document doc, BFoil foil, string undoText, global::Brivelin.CyCore.Cursors.Cursor cursor, ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode)
		{
			mainStatusText = ResourceHelper.GetString(VN.L(210));
			stepCount = startStep;
			SelectedObjects.Clear();
			SelectedObjects.AddRange(selectedObjects);
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.none;
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.crosswire;
			UniversalCursor3D.CursorFlags |= Cursor3dUniversalFlags.crossWireBoxWithoutCoordinateSymbol;
		}

		/// <summary>
		/// At steps 2 and 3 the solids are shown. At step 3 the destination follows the live target
		/// point and the preview transform is destination times inverse handle; at step 2 no handle
		/// is set yet, so the preview uses identity. Other steps hide the solids.
		/// </summary>
		public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
		{
			base.ModifyCursorOnReplace(viewMap);
			if (stepCount >= 2)
			{
				if (stepCount <= 3)
				{
					cursorShowSolids = true;
					if (stepCount > 2)
					{
						destinationMatrix = Matrix34.Translation(targetPoint.x, targetPoint.y, targetPoint.z);
						deltaTrans = destinationMatrix * Matrix34.Invert(handlePointMatrix);
						return;
					}
					deltaTrans.InitIdentity();
					return;
				}
			}
			cursorShowSolids = false;
		}

		public override void SetStatusbarText()
		{
			base.SetStatusbarText();
			if (stepCount == 2)
			{
				Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString(VN.L(579));
			}
			else if (stepCount == 3)
			{
                Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString(VN.L(1494));
			}
			else
			{
				Brivelin.CyCore.Application.StatusbarText = mainStatusText;
			}
		}

		/// <summary>
		/// Sets the same cursor flags as the preset constructor, adding the crosswire box to those
		/// the base class just set.
		/// </summary>
		public override void OnDataReceived(Tool.Result result)
		{
			base.OnDataReceived(result);
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.none;
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.crosswire;
			UniversalCursor3D.CursorFlags |= Cursor3dUniversalFlags.crossWireBoxWithoutCoordinateSymbol;
		}

		/// <summary>
		/// Shows the offset dialog and moves the originals only on OK; the dialog is disposed
		/// either way.
		/// </summary>
		protected virtual void DoStep3()
		{
			using (DlgTranslations dlgTranslations = new DlgTranslations(this))
			{
				if (dlgTranslations.ShowDialog() == DialogResult.OK)
				{
	                base.relMovements = dlgTranslations.RelMovements;
	                base.TransformObjects();
				}
			}
		}

		/// <summary>
		/// At step 2 the point becomes the handle and the tool waits for a second point. At step 3
		/// the point becomes the destination, DoStep3 runs and the tool resets. At any other step
		/// the tool only resets. Any exception, including one raised in DoStep3, aborts the tool.
		/// </summary>
		protected override Tool.Result TransferPoint(Vector3 point)
		{
			try
			{
                Tool.Result result = base.TransferPoint(point);
				if (stepCount == 2)
				{
					SetTargetPoint(base.CurrentViewMap as ViewMapGeo);
					handlePointMatrix = Matrix34.Translation(targetPoint.x, targetPoint.y, targetPoint.z);
					stepCount = 3;
					UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.none;
					UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.crosswire;
				}
				else
				{
					if (stepCount == 3)
					{
						SetTargetPoint(base.CurrentViewMap as ViewMapGeo);
						destinationMatrix = Matrix34.Translation(targetPoint.x, targetPoint.y, targetPoint.z);
						stepCount = 4;
						DoStep3();
						// Reset happens even when the dialog was cancelled, so each run ends back
						// at step 0.
						return ResetTool();
					}
					return ResetTool();
				}
				return Tool.Result.GoOn;
			}
			catch
			{
				return Tool.Result.Abort;
			}
		}

		/// <summary>
		/// Keeps the base reset but always continues the tool.
		/// </summary>
		protected override Tool.Result ResetTool()
		{
            base.ResetTool();
			return Tool.Result.GoOn;
		}
	}
}
