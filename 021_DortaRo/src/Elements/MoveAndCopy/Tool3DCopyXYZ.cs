/*
 * Copy tool for the XYZ move workflow: it keeps the handle-point and destination-point picking of
 * Tool3DMoveXYZ and replaces only its final step. That step shows the move-and-copy dialog and, on
 * OK, inserts transformed copies of the selected objects while the originals stay where they are.
 */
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
using Brivelin.CyGUI.Controls;
using DortaRo;
using DortaRo.Common.Tools;
using A;

namespace DortaRo.Elements.MoveAndCopy
{
	public class Tool3DCopyXYZ : Tool3DMoveXYZ
	{
            public Tool3DCopyXYZ(global::Brivelin.CyCore.Document doc, BFoil foil, string undoText, global::Brivelin.CyCore.Cursors.Cursor cursor, ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode)
		{
            mainStatusText = ResourceHelper.GetString(VN.L(5323));
		}

		/// <summary>
		/// Called by Tool3DMoveXYZ.TransferPoint once the destination point is picked;
		/// TransferPoint resets the tool afterwards whatever the dialog result.
		/// </summary>
		protected override void DoStep3()
		{
			DlgMoveAndCopy dlgMoveAndCopy = new DlgMoveAndCopy(this);
			if (dlgMoveAndCopy.ShowDialog() == DialogResult.OK)
			{
				base.relMovements = dlgMoveAndCopy.RelMovements;
				base.CopyAndInsertTheSelectedObjects();
			}
		}
	}
}
