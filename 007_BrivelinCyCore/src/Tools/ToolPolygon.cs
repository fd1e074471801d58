/*
 * Collects the vertices of a polygon into a Poly3, closed only for PolyType.Closed and its
 * aliases. Each pick appends a new Vector3 built from the cursor point. The first pick records the
 * start point and creates the options control. A later pick equal to the first vertex returns
 * Done. Done from a key is accepted only for a valid polygon. An abort clears the vertices and
 * keeps the tool running, or exits when no vertex exists. On completion or reset, the options
 * window is closed when ShouldCloseToolOptionsWindow asks for it.
 */
using System;
using System.Text;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Locale = A.UA;
using System.Text;
using System.Windows.Forms;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;


namespace Brivelin.CyCore.Tools
{
    public class ToolPolygon : Tool, INextPointTool
    {
        #region Public enums

        /// <summary>
        /// The aliases share values with Open or Closed, so a test such as polyType ==
        /// PolyType.Closed is also true for Polygon, polygon and ClosedPolygon. None has its own
        /// value and gives an open polygon.
        /// </summary>
        public enum PolyType
        {
            Open,
            Closed,
            // name of another version 006 uses
            None,
            // names of another version 010 uses
            Polygon = Closed,
            PolygonOpen = Open,
            // names of another version 024 uses
            polygon = Closed,
            ClosedPolygon = Closed,
            OpenPolygon = Open
        }

        #endregion

        #region Constructor

        public ToolPolygon(Document doc, BFoil foil, string undoText, Cursors.Cursor cursor, ExclusiveMode exclusiveMode, PolyType polyType)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        {
            // Lets Enter end the input. OnKeyDown then refuses an invalid polygon.
            flags |= ToolFlags.DoneByEnter;

            m_startPoint = null;
            poly = new Poly3();
            this.polyType = polyType;
            // Only Closed and the names that share its value give a closed Poly3.
            poly.Closed = (polyType == PolyType.Closed);
        }

        #endregion

        #region Public Members

        /// <summary>
        /// Returns 0 before the first vertex; otherwise the distance from the last vertex to the
        /// cursor.
        /// </summary>
        public double CurrentDistance
        {
            get
            {
                if (poly.Points.Count > 0)
                    return this.currentPoint.GetDistanceTo(poly.Points[poly.Points.Count - 1]);
                else
                    return 0;
            }
        }

        /// <summary>
        /// Computed as in ToolNPoints, but from the last vertex of the polygon.
        /// </summary>
        public double CurrentAngle
        {
            get
            {
                Vector2 prev = null;
                Vector2 curr = null;
                if (poly.Points.Count > 0)
                {
                    ViewMap2D viewMap2D = currentViewMap as ViewMap2D;
                    if (viewMap2D != null)
                    {
                        prev = new Vector2(viewMap2D.ViewMan2D.WCtoViewManC(poly.Points[poly.Points.Count - 1]));
                        curr = new Vector2(viewMap2D.ViewMan2D.WCtoViewManC(currentPoint));
                    }
                    if (currentViewMap is ViewMap3D)
                    {
                        prev = new Vector2(poly.Points[poly.Points.Count - 1]);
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
            get
            {
                if (poly != null)
                {
                    if (poly.Points.Count > 0)
                    {
                        return poly.Points[poly.Points.Count - 1];
                    }
                }
                return null;
            }
        }

        #endregion

        #region Overridables

        /// <summary>
        /// An abort resets a polygon that has points (GoOn) or exits when it is empty. A normal
        /// Done also closes the options window when required.
        /// </summary>
        public override Result Finish(bool aborted)
        {
            Result result = base.Finish(aborted);

            if (aborted)
            {
                if (Poly.PointCount > 0)
                {
                    Poly.Points.Clear();
                    result = Result.GoOn;
                }
                else result = Result.Exit;
            }
            else if (result == Result.Done)
            {
                if (ShouldCloseToolOptionsWindow)
                {
                    Application.CloseToolOptionsWindow();
                }
            }

            return result;
        }

        /// <summary>
        /// The point is appended before the tests, so PointCount &lt;= 1 means this was the first
        /// vertex. When a later pick equals the first vertex, that closing duplicate stays in the
        /// list. Example: picks A, B, C, A return GoOn three times, then Done with four points
        /// stored.
        /// </summary>
        protected override Result TransferPoint(Vector3 point)
        {
            Result result = base.TransferPoint(point);

            int num = poly.Points.Add(new Vector3(currentPoint));

            if (poly.PointCount <= 1)
            {
                // Stores the CurrentPoint reference itself, not a new vector.
                m_startPoint = CurrentPoint;
                CreateOptionsControl();
            }
            else
            {
                if ((poly.Points[0]).Equals (currentPoint))
                {
                    return Result.Done;
                }
            }

            return Result.GoOn;
        }

        /// <summary>
        /// Count is the vertex count, so the readout uses the last vertex. Unlike ToolNPoints, the
        /// trailing suffix text is always added.
        /// </summary>
        public override void SetStatusbarText()
        {
            if (Count == 0)
            {
                Application.StatusbarText = string.Format(Locale.L(25200), ResourceHelper.GetString(Locale.L(39335)), ResourceHelper.GetString(Locale.L(39022)));
            }
            else
            {
                double dist = poly.Points[Count - 1].GetDistanceTo(CurrentPoint);

                Unit tempUnit = Application.DefaultLengthUnit;
                string s = string.Format( Locale.L(39100), ResourceHelper.GetString(Locale.L(39335)), ResourceHelper.GetString(Locale.L(39022)), ResourceHelper.GetString(Locale.L(39201)),
                    tempUnit.FormatValue(poly.Points[Count - 1].x, false),
                    tempUnit.FormatValue(poly.Points[Count - 1].y, false),
                    tempUnit.FormatValue(poly.Points[Count - 1].z, false),
                    ResourceHelper.GetString(Locale.L(36802)),
                    tempUnit.FormatValue(dist, false) )
                    + Locale.L(39246) + ResourceHelper.GetString(Locale.L(39251));
                
                Application.StatusbarText = s;
            }
        }

        protected override void CreateOptionsControl()
        {
            if (Application.Settings.Tool.ShowOptionsControl(this.GetType()))
                optionsControl = new NextPointOptionsControl(this);
        }

        #endregion

        /// <summary>
        /// A Done from the base for an invalid polygon is turned into GoOn, so picking continues
        /// instead of ending.
        /// </summary>
        public override Result OnKeyDown(object sender, KeyEventArgs e,  IViewMapGeo viewMap)
        {
            Result result = base.OnKeyDown(sender, e, viewMap);

            if (result == Result.Done)
            {
                if (!poly.IsValid)
                {
                    return Result.GoOn;
                }
                if (ShouldCloseToolOptionsWindow)
                {
                    Application.CloseToolOptionsWindow();
                }
            }
            else if (result == Result.Abort)
            {
                // A reset with points also closes the options window when required. An abort with
                // no points exits the tool.
                if (Poly.PointCount > 0)
                {
                    Poly.Points.Clear();
                    result = Result.GoOn;
                    if (ShouldCloseToolOptionsWindow)
                    {
                        Application.CloseToolOptionsWindow();
                    }
                }
                else result = Result.Exit;
            }

            return result;
        }

        /// <summary>
        /// After the base move, the options control's readouts are refreshed. This is skipped
        /// unless the control is a NextPointOptionsControl.
        /// </summary>
        public override Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            Result result = base.OnMouseMove(sender, e, viewMap);

            NextPointOptionsControl optionsControl = this.optionsControl as NextPointOptionsControl;
            if (optionsControl != null)
            {
                optionsControl.CurrentDistance = CurrentDistance;
                optionsControl.CurrentAngle = CurrentAngle;
            }

            return result;
        }

        /// <summary>
        /// Replaces the tool's cursor with a CursorPolygon; show3D is passed on unchanged.
        /// </summary>
        protected virtual void CreateDefaultCursor(bool show3D)
        {
            cursor = new CursorPolygon(this, show3D);
        }

        public virtual Vector3 StartPoint
        {
            get { return m_startPoint; }
            set { m_startPoint = value; }
        }

        /// <summary>
        /// Read straight from the polygon; there is no separate counter to keep in step.
        /// </summary>
        public int Count
        {
            get { return poly.PointCount; }
        }

        /// <summary>
        /// Returns the live polygon, so clearing its points resets the tool.
        /// </summary>
        public virtual Poly3 Poly
        {
            get { return poly; }
        }

        public virtual PolyType Type
        {
            get { return polyType; }
        }

        #region Private Members

        private Vector3 m_startPoint;
        private readonly Poly3 poly;
        private readonly PolyType polyType;

        #endregion
    }
}
