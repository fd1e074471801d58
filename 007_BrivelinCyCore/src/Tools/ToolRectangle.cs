/*
 * Rectangle input built on ToolNPoints, which handles point collection, aborts and the options
 * control. This class adds a RectType and its own status-bar readout. With no points it shows a
 * prompt. After the first point it shows the start point and two distances that depend on the
 * type. From the second point on it shows the distance from the second point to the cursor and the
 * length of the first edge. All values are rounded to three decimals, not formatted in a length
 * unit.
 */
using System;
using System.Text;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Locale = A.UA;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Cursors;


namespace Brivelin.CyCore.Tools
{
    public class ToolRectangle : ToolNPoints
    {
        #region Public enums

        /// <summary>
        /// Rect, free, CornerBased, OutsideRect and TWOPOINT_RECTANGLE equal TwoPoints, and
        /// THREEPOINT_RECTANGLE equals ThreePoints, so they take those branches. Trim, Square,
        /// orthogonal and Extrude have their own values and show zero distances after one point.
        /// </summary>
        public enum RectType
        {
            TwoPoints,
            ThreePoints,
            // names of another version 010 uses
            THREEPOINT_RECTANGLE = ThreePoints,
            TWOPOINT_RECTANGLE = TwoPoints,
            Trim,
            // names of another version 024 uses
            Rect = TwoPoints,
            free = TwoPoints,
            CornerBased = TwoPoints,
            OutsideRect = TwoPoints,
            Square,
            orthogonal,
            Extrude
        }

        #endregion

        #region Constructor

        /// <summary>
        /// nPoints becomes the count at which ToolNPoints returns Done.
        /// </summary>
        public ToolRectangle(Document doc, BFoil foil, string undoText, Cursors.Cursor cursor, ExclusiveMode exclusiveMode, int nPoints, RectType rectType)
            : base(doc, foil, undoText, cursor, exclusiveMode, nPoints)
        {
            this.rectType = rectType;
        }

        #endregion

        #region Overridables

        public override void SetStatusbarText()
        {
            if (Count == 0)
            {
                Application.StatusbarText = string.Format(Locale.L(25200), ResourceHelper.GetString(Locale.L(39376)), ResourceHelper.GetString(Locale.L(39411)));
            }
            else
            {
                double xDist = 0;
                double yDist = 0;
                // Example for TwoPoints with start (1,2,0) and cursor (4,-2,0): xDist 3, yDist 4.
                if (Count == 1)
                {
                    if (rectType == RectType.TwoPoints)
                    {
                        xDist = Util.Abs(CurrentPoint.x - StartPoint.x);
                        yDist = Util.Abs(CurrentPoint.y - StartPoint.y);
                    }
                    else if (rectType == RectType.ThreePoints)
                    {
                        // ThreePoints shows the first-edge length in yDist and leaves xDist at 0.
                        yDist = this.Points[0].GetDistanceTo(this.currentPoint);
                    }
                    Application.StatusbarText = string.Format( Locale.L(39458), ResourceHelper.GetString(Locale.L(39376)), ResourceHelper.GetString(Locale.L(39632)), ResourceHelper.GetString(Locale.L(39679)),
                        Util.Round(StartPoint.x, 3), Util.Round(StartPoint.y, 3), Util.Round(StartPoint.z, 3),
                        ResourceHelper.GetString(Locale.L(39726)), Util.Round(xDist, 3), ResourceHelper.GetString(Locale.L(39763)), Util.Round(yDist, 3));
                }
                else
                {
                    // Example with Points[0] (0,0,0), Points[1] (5,0,0) and cursor (5,3,0):
                    // xDist2nd 3, yDist2nd 5.
                    double xDist2nd = Points[1].GetDistanceTo(currentPoint);
                    double yDist2nd = Points[0].GetDistanceTo(Points[1]);
                    Application.StatusbarText = string.Format( Locale.L(39458), ResourceHelper.GetString(Locale.L(39376)), ResourceHelper.GetString(Locale.L(39802)), ResourceHelper.GetString(Locale.L(39679)),
                        Util.Round(StartPoint.x, 3), Util.Round(StartPoint.y, 3), Util.Round(StartPoint.z, 3),
                        ResourceHelper.GetString(Locale.L(39726)), Util.Round(xDist2nd, 3), ResourceHelper.GetString(Locale.L(39763)), Util.Round(yDist2nd, 3));
                }
            }
        }

        #endregion

        /// <summary>
        /// Replaces the tool's cursor with a CursorRectangle; show3D is passed on unchanged.
        /// </summary>
        protected virtual void CreateDefaultCursor(bool show3D)
        {
            cursor = new CursorRectangle(this, show3D);
        }

        public virtual RectType Type
        {
            get { return rectType; }
        }

        /// <summary>
        /// Set once in the constructor; it selects the distance branch in SetStatusbarText.
        /// </summary>
        private readonly RectType rectType;
    }
}
