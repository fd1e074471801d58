/*
 * Edits a material picked with one click in a 3D view. It finds the material and the object under
 * the cursor, lets the user change a clone in a list dialog and, on OK, has the document replace
 * the original on that object at the hit position. Any failed lookup beeps and keeps the tool
 * waiting for another click.
 */
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Cursors;
using Cursor = Brivelin.CyCore.Cursors.Cursor;

namespace Brivelin.CyCore.Tools
{
    public class ToolEditMaterial : ToolOnePoint
	{
		#region Constructors and Destructors

		public ToolEditMaterial(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode)
			: base(doc, foil, undoText, cursor, exclusiveMode)
		{
			// Falls back to the material cursor when no cursor is passed in.
			if(cursor == null)
				this.cursor = new CursorMaterial(this);

			this.restrictToWorkingPlane = false;
		}

		#endregion

		#region overridden Methods
		protected override Result TransferPoint(Vector3 point)
		{
			base.TransferPoint(point);

			ViewMap3D activeViewMap = this.currentViewMap as ViewMap3D;
			if(activeViewMap == null)
			{
				Brivelin.PrilaZo.Win32.User32Api.MessageBeep(0x00000030);
				return Result.GoOn;
			}

			Transform3D objectTransform = null;
			IMaterial material = activeViewMap.MaterialUnderCursor(this.currentPixPoint, ref objectTransform);
			if(material == null)
			{
				Brivelin.PrilaZo.Win32.User32Api.MessageBeep(0x00000030);
				return Result.GoOn;
			}

			// detArgs goes to ObjectUnderCursor, and its HitPosition later locates where the
			// replacement applies.
			ObjectDetectionArgs detArgs = new ObjectDetectionArgs();
			BaseObject baseObject = (BaseObject) activeViewMap.ObjectUnderCursor(this.currentPixPoint, detArgs);
			if(baseObject == null)
			{
				Brivelin.PrilaZo.Win32.User32Api.MessageBeep(0x00000030);
				return Result.GoOn;
			}

			// The dialog edits a clone, so Cancel leaves the original material unchanged; the
			// clone is passed to DisposeMaterial on either outcome.
			IMaterial newMaterial = (IMaterial) material.Clone();
            MaterialHandler gmat = new MaterialHandler(newMaterial);
            CyListDialog matDialog = new CyListDialog();
            DialogResult res = DialogResult.Cancel;
			res = matDialog.ShowDialog(Application.MDIWindow, gmat);

			if(res == DialogResult.OK)
			{
				document.ReplaceMaterialOnBaseObject(baseObject, material, newMaterial, detArgs.HitPosition, null, null, true);
			}
			SceneManager.DisposeMaterial(newMaterial);
			// Finishes after one dialog, whether it was accepted or cancelled.
			return Result.Done;
		}

        public override void SetStatusbarText()
        {
            Application.StatusbarText = ResourceHelper.GetString("EDIT-MATERIAL-TOOL_STATUS");
        }

        #endregion
    }
}
