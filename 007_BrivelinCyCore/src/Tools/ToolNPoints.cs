using System.Text;
using System.Windows.Forms;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;
using Locale = A.UA;
using Brivelin.CyCore.Cursors;

namespace Brivelin.CyCore.Tools
{
    /// <summary>
    /// Collects a fixed number of points, one per click, and reports Done once that many are taken;
    /// an abort with points pending drops them and keeps the tool running.
    /// </summary>
    public class ToolNPoints : Tool, INextPointTool
    {
        #region Constructor

        public ToolNPoints(Document doc, BFoil foil, string undoText, Cursors.Cursor cursor, ExclusiveMode exclusiveMode, int numberOfPoints)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        {
            this.cursor.Tool = this;
            m_numberOfPoints = numberOfPoints;
            m_count = 0;
            // The list is sized for the expected count up front; it is cleared, never replaced, so
            // references handed out by Points stay valid.
            m_points = new Vector3List(numberOfPoints);
        }

        #endregion

        #region Public Members

        public double CurrentDistance
        {
            get {
                // With no point placed there is nothing to measure from, so the distance reads
                // zero.
                if (this.m_points.Count > 0)
                    return this.currentPoint.GetDistanceTo(m_points[this.m_points.Count - 1]);
                else
                    return 0;
            }
        }

        /// <summary>
        /// Direction from the last placed point to the cursor, measured in view coordinates for 2D
        /// views and in world x/y for 3D views; zero for any other view or when no point exists
        /// yet.
        /// </summary>
        public double CurrentAngle
        {
            get
            {
                Vector2 prev = null;
                Vector2 curr = null;
                if (m_points.Count > 0)
                {
                    ViewMap2D viewMap2D = currentViewMap as ViewMap2D;
                    if (viewMap2D != null)
                    {
                        // 2D views project both points first so the angle matches what the user
                        // sees on screen, not the world plane.
                        prev = new Vector2(viewMap2D.ViewMan2D.WCtoViewManC(m_points[m_points.Count - 1]));
                        curr = new Vector2(viewMap2D.ViewMan2D.WCtoViewManC(currentPoint));
                    }
                    if (currentViewMap is ViewMap3D)
                    {
                        prev = new Vector2(m_points[m_points.Count - 1]);
                        curr = new Vector2(currentPoint);
                    }
                    if (prev != null)
                    {
                        Vector2 diff = curr - prev;
                        return diff.Angle;
                    }
                }
                return 0;
            }
        }

        public Vector3 PreviousPoint
        {
            get {
                if (this.m_points.Count > 0)
                    return m_points[this.m_points.Count - 1];
                else
                    return null;
            }
        }

        #endregion

        #region Overridables

        public override Result Finish(bool aborted)
        {
            Result result = base.Finish(aborted);

            // An abort undoes only the pending sequence: with points taken it resets and returns
            // GoOn, and a second abort on an empty sequence returns Exit.
            if (aborted)
            {
                if (m_count > 0)
                {
                    m_points.Clear();
                    m_count = 0;
                    result = Result.GoOn;
                }
                else result = Result.Exit;
            }

            return result;
        }

        protected override Result TransferPoint(Vector3 point)
        {
            Result result = base.TransferPoint(point);

            // The first click records the start point and opens the options window, so the window
            // appears only once input has begun.
            if (m_count == 0)
            {
                m_startPoint = currentPoint;
                CreateOptionsControl();
            }

            // A copy is stored so later moves of the cursor point do not alter points already
            // taken.
            int ix = m_points.Add(new Vector3(currentPoint));
            ++m_count;

            // For example with three points, the first two clicks return GoOn and the third
            // returns Done.
            if (m_count >= m_numberOfPoints)
                return Result.Done;

            return Result.GoOn;
        }

        public override void SetStatusbarText()
        {
            // A one-point tool has no previous point, so it gets the short prompt without
            // coordinates or distance.
            if (m_numberOfPoints == 1)
            {
                Application.StatusbarText = string.Format(Locale.L(25200), ResourceHelper.GetString(39022), ResourceHelper.GetString(38979));
            }
            else if (m_points.Count == 0)
            {
                Application.StatusbarText = string.Format(Locale.L(25200), ResourceHelper.GetString(39022), ResourceHelper.GetString(39059));
            }
            else
            {
                // The distance is measured from the last placed point, matching CurrentDistance.
                double dist = m_points[m_points.Count - 1].GetDistanceTo(CurrentPoint);

                Unit tempUnit = Application.DefaultLengthUnit;
                string s = string.Format( Locale.L(39100), ResourceHelper.GetString(39022), ResourceHelper.GetString(39059), ResourceHelper.GetString(39201),
                    tempUnit.FormatValue(m_points[m_points.Count - 1].x, false),
                    tempUnit.FormatValue(m_points[m_points.Count - 1].y, false),
                    tempUnit.FormatValue(m_points[m_points.Count - 1].z, false),
                    ResourceHelper.GetString(36802),
                    tempUnit.FormatValue(dist, false) );
                // The input-mode hint is appended only while the input mode is toggled.
                s += this.IsInputModeToggled ? (Locale.L(39246) + ResourceHelper.GetString(39251)) : string.Empty;

                Application.StatusbarText = s;
            }
        }

        protected override void CreateOptionsControl()
        {
            // The options window is created only when the user settings enable it for this tool
            // type.
            if (Application.Settings.Tool.ShowOptionsControl(this.GetType()))
                optionsControl = new NextPointOptionsControl(this);
        }

        #endregion

        public override Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {
            Result result = base.OnKeyDown(sender, e, viewMap);

            // Escape mirrors Finish(aborted): it clears pending points first and exits only when
            // none are left.
            if (result == Result.Abort)
            {
                if (m_count > 0)
                {
                    m_points.Clear();
                    m_count = 0;
                    result = Result.GoOn;
                }
                else result = Result.Exit;
            }

            return result;
        }

        public override Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            Result result = base.OnMouseMove(sender, e, viewMap);

            // Keeps the floating window's distance and angle readouts in step with the cursor on
            // every move.
            NextPointOptionsControl optionsControl = this.optionsControl as NextPointOptionsControl;
            if (optionsControl != null)
            {
                optionsControl.CurrentDistance = CurrentDistance;
                optionsControl.CurrentAngle = CurrentAngle;
            }

            return result;
        }

        public virtual int NumberOfPoints
        {
            get { return m_numberOfPoints; }
        }

        public virtual int Count
        {
            get { return m_count; }
            // Setting Count does not change Points; callers that set it must keep the two in
            // agreement.
            set { m_count = value; }
        }

        public virtual Vector3List Points
        {
            get { return m_points; }
        }

        public virtual Vector3 StartPoint
        {
            get { return m_startPoint; }
            set { m_startPoint = value; }
        }

        #region Private Members

        private readonly int m_numberOfPoints;
        private int m_count;
        private readonly Vector3List m_points;
        private Vector3 m_startPoint;

        #endregion
    }
}
