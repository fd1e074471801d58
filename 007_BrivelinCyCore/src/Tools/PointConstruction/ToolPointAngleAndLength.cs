namespace Brivelin.CyCore.Tools.PointConstruction
{
    using System;
    using System.Windows.Forms;
    using System.Drawing;
    using Brivelin.CyMath;
    using Brivelin.CyCore.Cursors;
    using Brivelin.CyGUI;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyCore.Tools.PointConstruction;
    using Brivelin.CyMath.Geo2D;

    using Brivelin.CyCore.Tools.Lines;

    using static Brivelin.CyMath.Util;

    /// <summary>
    /// Ein <see cref="Tool" /> das dazu dient ein zweites Punkt durch spezifizieren eines
    /// Winkels und distanz anzusprechen.
    /// </summary>
    public class ToolPointAngleAndLength : Tool
    {
        private Tool m_parentTool;
        private Brivelin.CyMath.Vector3 m_pt2;

        /// <summary>
        /// Initialisiert eine neue Instanz der <see cref="Brivelin.CyCore.Tools.PointConstruction.ToolPointAngleAndLength" /> Klasse
        /// </summary>
        public ToolPointAngleAndLength(Tool tool, Document doc, BFoil foil, string undoText, CyCore.Cursors.Cursor cursor, Tool.ExclusiveMode exclusiveMode, Brivelin.CyMath.Vector3 point, Brivelin.CyMath.Vector3 point2)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        {
            currentPoint = point;
            m_pt2 = point2.Clone() as Brivelin.CyMath.Vector3;

            m_parentTool = tool;
        }

        private void SetAngleAndLengthOfToolPoint()
        {
            Form form = CurrentViewMap.View as Form;
            // pt is a copy that the dialog works on; currentPoint changes only when the dialog
            // returns OK.
            Brivelin.CyMath.Vector3 pt = new Vector3(currentPoint);
            Vector2 diff = new Brivelin.CyMath.Vector2(m_pt2 - currentPoint);

            double angle = 0;
            double length = 0;

            // Below this length the direction is undefined, so the dialog opens with angle 0 and
            // length 0. For example, diff (3, 4) gives length 5 and angle atan2(4, 3), about 0.927
            // rad.
            if (diff.Length > 0.0001)
            {
                angle = Math.Atan2(diff.y, diff.x);
                length = diff.Length;
            }

            if (new EditAngleAndLengthDialog(pt, angle, length, this).ShowDialog(form) == DialogResult.OK)
            {
                currentPoint = pt;

                ToolStack stack = document.ToolStack;

                if (stack != null)
                {
                    // Popping with Point hands currentPoint back to the tool below; cancelling
                    // pops with Done, so no point is passed on.
                    stack.Pop(Tool.Result.Point);
                }
            }
            else
            {
                ToolStack stack = document.ToolStack;

                if (stack != null)
                {
                    stack.Pop(Tool.Result.Done);
                }
            }
        }


        /// <summary>
        /// Called directly after the tool has been pushed on a tool stack.
        /// Opens the dialog for entering angle and length of the point.
        /// </summary>
        public override void OnActivate()
        {
            // do basic tasks
            base.OnActivate();

            // The whole tool runs inside this modal dialog, and the tool pops itself before
            // OnActivate returns.
            SetAngleAndLengthOfToolPoint();
        }


        /// <summary>
        /// Accepts the transferred point.
        /// </summary>
        /// <param name="point">Transferred point</param>
        protected override Tool.Result TransferPoint(Brivelin.CyMath.Vector3 point)
        {
            return Tool.Result.Point;
        }
    }
}
