/*
 * Takes a start point and a second picked point, then replaces the second point with one at a
 * typed distance from the start, in the same direction. After the first point the cursor line
 * turns lime green. After the second point, a dialog opens filled in with the picked distance. OK
 * moves the point and returns it as the result; cancel aborts.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using static Brivelin.CyMath.Util;
using Brivelin.CyCore.Cursors;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Tools.Lines;
using Brivelin.CyCore.Tools.PointConstruction;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyCore.Tools.PointConstruction
{
    public class ToolPointWithOffset : ToolTwoPoints
    {
        private Tool m_parentTool;

        public ToolPointWithOffset(Tool tool, Document doc, BFoil foil, string undoText) :
            base(doc, foil, undoText, null, Tool.ExclusiveMode.Nestable)
        {
            // Points may be picked outside the working plane.
            restrictToWorkingPlane = false;
            m_parentTool = tool;
            cursor = new Brivelin.CyCore.Cursors.CursorStandard(this,
                                        Brivelin.CyCore.Cursors.CursorStandard.CursorType.RubberArrow);
        
        }


        protected override Tool.Result TransferPoint(Brivelin.CyMath.Vector3 point)
        {
            Tool.Result result = base.TransferPoint(point);

            if (Count == 1)
            {
                cursor.LineColor = Color.LimeGreen;

            }
            if (Count >= 2)
            {
                Form form = CurrentViewMap.View as Form;
                // Example: start (0,0,0) and picked (3,4,0) fill in 5. Entering 10 scales the
                // offset (3,4,0) to length 10, which gives (6,8,0).
                double distance = startPoint.GetDistanceTo(currentPoint);
                EditValueDialog dialog = new EditValueDialog(distance);
                 dialog.Title = ResourceHelper.GetString(CyCore.CoreStringNames.TOOLBOINTWITHOFFSET);
                dialog.ValueType = CyGUI.Controls.NumericValueType.Length;

                if (dialog.ShowDialog(form) == DialogResult.OK)
                {
                    distance = dialog.CurrentValue;

                    Vector3 trans = currentPoint - startPoint;
                    trans.Length = distance;
                    currentPoint = startPoint.Translated(trans);

                    return Tool.Result.Point;
                }
                else
                {
                    return Tool.Result.Abort;
                }
            } 
            // With fewer than two points, the tool keeps collecting.
            return Tool.Result.GoOn;
        }

        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            if (startViewMap != viewMap)
            {
                return;
            }
        }

        /// <summary>
        /// There are prompts only for no point and for one point. From the second point on, the
        /// status bar text is left as it is.
        /// </summary>
        public override void SetStatusbarText()
        {
            if (count == 0)
            {
                Application.StatusbarText =
                    ResourceHelper.GetString(Brivelin.CyCore.CoreStringNames.STATUSBARPROMPTMULTICOPYSTART);
            }
            else if (count == 1)
            {
                Application.StatusbarText =
                ResourceHelper.GetString(Brivelin.CyCore.CoreStringNames.STATUSBARPROMPTMULTICOPYINCREASE);
            }

        }

        /// <summary>
        /// Returns the tool given to the constructor.
        /// </summary>
        public Tool ParentTool
        {
            get
            {
                return m_parentTool;
            }
        }
    }
}
