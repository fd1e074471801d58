/*
 * Nested tool that lets the user type a point in EditPointDialog instead of clicking one. It opens
 * the dialog as soon as it is activated. After OK it pops itself off the document's ToolStack with
 * Result.Point, and after Cancel with Result.Done. The constructor without point2 edits absolute
 * coordinates; the one with point2 sets relativ and edits an offset against that reference point.
 */
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Cursors.PointConstruction;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;


namespace Brivelin.CyCore.Tools.PointConstruction
{
	/// <summary>
	/// Zum Aufbau eines Tools sind 2 Schritte notwendig
	///		Schritt 1: bestimmen welcher Punkt benötigt wird.
	///		Schritt 2: Mit diesem Punkt das eigentliche Tool-Verhalten durchführen.
	/// </summary>
	
	public class ToolPointCoordinates : Tool
	{
		/// <summary>
		/// Konstruktor
		///		Wird bei Done durch Push wieder auf den Stack gelegt und es wird refesht
		/// </summary>
		/// <param name="doc"></param>
		
		public ToolPointCoordinates(Tool tool, Document doc, BFoil foil, string undoText, Brivelin.CyCore.Cursors.Cursor cursor, Tool.ExclusiveMode exclusiveMode, Vector3 point) : base( doc, foil, undoText, cursor, exclusiveMode)
		{
			this.currentPoint = point;
			this.parentTool = tool;
            this.relativ = false;
		}

        public ToolPointCoordinates(Tool tool, Document doc, BFoil foil, string undoText, Brivelin.CyCore.Cursors.Cursor cursor, Tool.ExclusiveMode exclusiveMode, Vector3 point, Vector3 point2)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        {
            this.currentPoint = point;
            this.parentTool = tool;
            this.startPoint = point2.Clone() as Vector3;
            this.relativ = true;
        }



        /// <summary>
        /// Ruft den EditPointDialog auf.
        /// </summary>

        private void ExecuteDialog()
        {
            // The dialog owner is the view when that view is a Form; otherwise form is null.
            Form form = this.CurrentViewMap.View as Form;

            Vector3 editPoint = new Vector3(this.currentPoint);
            if (relativ)
            {
                // In relative mode the dialog shows startPoint minus currentPoint. Example: start
                // (10,0,0) and current (4,0,0) show (6,0,0).
                editPoint = this.startPoint - editPoint;
            }

            EditPointDialog editPointDialog = new EditPointDialog(editPoint, this);
            if (relativ)
            {
                editPointDialog.Title = ResourceHelper.GetString(StringEnvironment.EDITPOINTDIALOG_TEXTUE_OFFSET);
            }
            else
            {
                editPointDialog.Title = ResourceHelper.GetString(StringEnvironment.EDITPOINTDIALOG_TEXTUE_COORD);
            }
            // On OK the value held in editPoint is taken back.
            if (editPointDialog.ShowDialog(form) == DialogResult.OK)
            {
                if (!relativ)
                {
                    this.currentPoint = editPoint;
                }
                else
                {
                    // Example: current (4,0,0) and an entered offset of (6,0,0) give (10,0,0).
                    this.currentPoint += editPoint;     // Offsetwert für relative
                }

                ToolStack toolStack = document.ToolStack;
                if (toolStack != null)
                {
                    // Popping with Result.Point ends this tool; if there is no ToolStack, nothing
                    // is popped.
                    Tool tool = toolStack.Pop(Tool.Result.Point);
                }
            }
            else   // Cancel
            {
                // DONE senden
                ToolStack toolStack = document.ToolStack;
                if (toolStack != null)
                {
                    Tool tool = toolStack.Pop(Tool.Result.Done);
                }
            }
        }
        public override void OnActivate()
        {
            base.OnActivate();
            // The dialog runs modally during activation, so the tool ends inside OnActivate.
            this.ExecuteDialog();
        }
        protected override Tool.Result TransferPoint(Vector3 point)
        {
            // A clicked point is accepted at once with Result.Point.
            return Result.Point;
        }
        private Tool parentTool;
        private Vector3 startPoint;
        /// <summary>
        /// Set to true only by the constructor that takes point2.
        /// </summary>
        private bool relativ;
        public bool Relativ
        {
            get
            {
                return this.relativ;
            }
        }
    }
}
