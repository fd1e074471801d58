/*
 * Provides the interactive arc tool on top of the N-point tool. It holds the chosen ArcType, a
 * circle flag and two radius values for other code to read, and builds the status bar text as
 * points are placed. Before the first point, the status shows a prompt and the cursor position.
 * After that, it shows a preview centre and radius worked out from the placed points and the
 * current cursor point; the three-point case uses ToolCircle.GetCornersFromThreePoints. When
 * drawXorGDIPlus is set, mouse moves also invalidate the screen rectangle covering the placed
 * points and the cursor.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Cursors;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Cursor = Brivelin.CyCore.Cursors.Cursor;


namespace Brivelin.CyCore.Tools
{
	public class ToolArc : ToolNPoints
	{
		/// <summary>
		/// Chosen at construction and fixed afterwards; selects how SetStatusbarText derives the
		/// preview centre and radius.
		/// </summary>
		private readonly ToolArc.ArcType type;
        private readonly bool arcCircle;
        /// <summary>
        /// Gates the invalidation in OnMouseMove; being readonly, only the constructor can change
        /// it.
        /// </summary>
        private readonly bool drawXorGDIPlus = false;

        private double radiusX = 0;
        private double radiusY = 0;

        public ToolArc(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode, int nPoints, ToolArc.ArcType arcType, bool circle)
            : base(doc, foil, undoText, cursor, exclusiveMode, nPoints)
        {
            drawXorGDIPlus = false;

            arcCircle = circle;
            // Both radii start at 0 through their properties; other code may set them later
            // through the public setters.
            RadiusX = 0;
            RadiusY = 0;

            type = arcType;
		}
		

		#region overridden Methods

        public override void SetStatusbarText()
        {
            StringBuilder sb = new StringBuilder(ResourceHelper.GetString("ARC-TOOL_STATUS1"));
            sb.Append(" | ");

            Brivelin.PrilaZo.Unit unit = Application.DefaultLengthUnit;

            // With no point placed there is no centre to show, so only the prompt and the raw
            // cursor coordinates appear; the prompt key depends on whether the type is
            // ThreePointsRadius.
            if (this.Count == 0)
            {
                if (type == ArcType.ThreePointsRadius)
                    sb.Append(ResourceHelper.GetString("ARC-TOOL_STATUS3"));
                else
                    sb.Append(ResourceHelper.GetString("ARC-TOOL_STATUS4"));

                sb.Append(string.Format("  X: {0}    Y: {1}    Z: {2}",
                    unit.FormatValue(currentPoint.x, false), unit.FormatValue(currentPoint.y, false), unit.FormatValue(currentPoint.z, false)));
            }
            else
            {
                Vector3 mid = new Vector3();
                double length = 0;

                switch (type)
                {
                    // The first point acts as centre and the radius is the distance in x and y
                    // only, ignoring z. Example: (0,0) and (3,4) give 5.
                    case ArcType.ThreePointsRadius:

                        Vector2 vec1 = new Vector2(this.Points[0].x, this.Points[0].y);
                        Vector2 vec2 = new Vector2(this.CurrentPoint.x, this.CurrentPoint.y);
                        length = vec1.Subtracted(vec2).Length;
                        mid.CopyValuesFrom(this.StartPoint);

                        break;
                    case ArcType.ThreePoints:
                        {
                            // With only one point placed the three-point arc cannot be solved yet,
                            // so the preview treats the first point and the cursor as a diameter.
                            if (this.Count == 1)
                                goto case ArcType.ThreePointsDiameter;

                            Vector2 vec3 = new Vector2(currentPoint.x, currentPoint.y);
                            Vector2 v0 = new Vector2();
                            Vector2 v1 = new Vector2();

                            // Fills v0 and v1 with opposite corners of the square bounding the
                            // circle through the cursor and both placed points, so their midpoint
                            // is the centre. If no centre is found, mid and length keep their
                            // initial values.
                            if (ToolCircle.GetCornersFromThreePoints(vec3, new Vector2(this.Points[0]), new Vector2(this.Points[1]), v0, v1))
                            {
                                Vector3 current = new Vector3(currentPoint);
                                Vector3 p0 = new Vector3(v0.x, v0.y, 0);
                                Vector3 p1 = new Vector3(v1.x, v1.y, 0);
                                mid.CopyValuesFrom(p0.MidPoint(p1));
                                // Distance is measured in 3D from the centre, which has z 0, to
                                // the cursor point.
                                length = mid.GetDistanceTo(current);
                            }
                        }
                        break;
                    // Centre is the midpoint of the first point and the cursor, and the radius is
                    // half their distance: (0,0,0) and (4,0,0) give centre (2,0,0) and radius 2.
                    case ArcType.ThreePointsDiameter:
                        Vector3 p = new Vector3(Points[0]);
                        Vector3 cur = new Vector3(CurrentPoint);
                        mid.CopyValuesFrom(p.MidPoint(cur));
                        length = mid.GetDistanceTo(cur);
                        break;
                }

                sb.Append(ResourceHelper.GetString("ARC-TOOL_STATUS4"));
                sb.Append(string.Format("  {0}: {1}/{2}/{3}  {4}: {5}", new object[] { ResourceHelper.GetString("GENERAL_CENTER"),
                    unit.FormatValue(mid.x, false), unit.FormatValue(mid.y, false), unit.FormatValue(mid.z, false),
                    ResourceHelper.GetString("GENERAL_RADIUS2"), unit.FormatValue(length, false) }));
            }

            Application.StatusbarText = sb.ToString();
        }

        public override Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            // Runs only when the flag is set and at least one point exists; GetViewMapPoints reads
            // Points[0], so it needs Count > 0.
            if (drawXorGDIPlus)
            {
                if (Count > 0)
                {
                    InvalidateArea(viewMap);
                }
            }
            return base.OnMouseMove(sender, e, viewMap);
        }

        protected void CreateDefaultCursor()
        {
            cursor = new CursorArc(this);
        }

        #endregion

        #region Properties

        public bool DrawXorGDIPlus
        {
            get { return drawXorGDIPlus; }
        }

        public ArcType Type
        {
            get { return type; }
        }

        public bool ArcCircle
        {
            get { return arcCircle; }
        }

        public double RadiusX
        {
            get { return radiusX; }
            set { radiusX = value; }
        }

        public double RadiusY
        {
            get { return radiusY; }
            set { radiusY = value; }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Computes the axis-aligned world-coordinate bounds of all placed points plus the current
        /// cursor point. It requires Count of at least 1 because it seeds min and max from
        /// Points[0].
        /// </summary>
        private void GetViewMapPoints(out Vector2 min, out Vector2 max)
        {
            min = new Vector2(Points[0].x, Points[0].y);
            max = new Vector2(Points[0].x, Points[0].y);

            for (int i = 1; i < Count; i++)
            {
                if (min.x > Points[i].x) min.x = Points[i].x;
                if (min.y > Points[i].y) min.y = Points[i].y;

                if (max.x < Points[i].x) max.x = Points[i].x;
                if (max.y < Points[i].y) max.y = Points[i].y;
            }

            if (min.x > CurrentPoint.x) min.x = CurrentPoint.x;
            if (min.y > CurrentPoint.y) min.y = CurrentPoint.y;

            if (max.x < CurrentPoint.x) max.x = CurrentPoint.x;
            if (max.y < CurrentPoint.y) max.y = CurrentPoint.y;
        }

        private void InvalidateArea(IViewMapGeo viewMap)
        {
            Vector2 viewMin, viewMax;

            GetViewMapPoints(out viewMin, out viewMax);
            // Pads the bounds by one world unit on each side before mapping them to device pixels.
            Point leftTop = viewMap.WCtoDC(new Vector3(viewMin.x - 1, viewMin.y - 1, 0));
            Point rightBottom = viewMap.WCtoDC(new Vector3(viewMax.x + 1, viewMax.y + 1, 0));

            // Height is leftTop.Y minus rightBottom.Y and the rectangle's top is rightBottom.Y.
            // This assumes device Y runs opposite to world Y, so the world-minimum corner maps to
            // the larger device Y.
            int width = rightBottom.X - leftTop.X;
            int height = leftTop.Y - rightBottom.Y;

            Rectangle rec = new Rectangle(leftTop.X, rightBottom.Y, width, height);

            // Only a view that is a Form gets invalidated; other view types are left as they are.
            if (viewMap.View is System.Windows.Forms.Form f)
            {
                f.Invalidate(rec);
            }
        }

        #endregion

        public enum ArcType
        {
            ThreePointsRadius   = 0,
            ThreePointsDiameter = 1,
            ThreePoints         = 2,
        }

    }
}
