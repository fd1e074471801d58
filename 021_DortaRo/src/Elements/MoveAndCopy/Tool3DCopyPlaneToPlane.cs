/*
 * Copy tool for the in-plane move workflow: its fifth step shows the move-and-copy dialog and,
 * only on OK, takes the dialog's relative offset as the tool's extra translation and inserts
 * transformed copies of the selection through the base class. On cancel nothing is copied.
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
	public class Tool3DCopyPlaneToPlane : Tool3DMoveInPlane
	{
        public Tool3DCopyPlaneToPlane(global::Brivelin.CyCore.Document doc, BFoil foil, string undoText, global::Brivelin.CyCore.Cursors.Cursor cursor, ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode)
		{
            this.mainStatusText = ResourceHelper.GetString(VN.L(294));
		}
        protected override void DoStep5()
		{
			DlgMoveAndCopy dlgMoveAndCopy = new DlgMoveAndCopy(this);
			if (dlgMoveAndCopy.ShowDialog() == DialogResult.OK)
			{
				// The offset must be stored before copying, because GetTransformMatrix in the base
				// class reads relMovements.
				base.relMovements = dlgMoveAndCopy.RelMovements;
				base.CopyAndInsertTheSelectedObjects();
			}
		}
	}
}
