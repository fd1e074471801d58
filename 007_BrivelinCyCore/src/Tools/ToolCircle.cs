/*
 * Provides the interactive circle tool on top of the N-point tool, plus two static geometry
 * helpers. SetStatusbarText turns the placed points and the cursor into a preview centre and
 * radius according to the CircleType. The three-point case relies on GetCornersFromThreePoints,
 * which finds the circle through three points and returns its bounding square.
 * GetCenterFromThreePoints finds the same centre by intersecting two perpendicular bisectors.
 */
using System;
using System.Text;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Cursors;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.V2D;
using Cursor = Brivelin.CyCore.Cursors.Cursor;

namespace Brivelin.CyCore.Tools
{
    public class ToolCircle : ToolNPoints
    {
        #region Enumerations

        public enum CircleType
        {
            TwoPointsRadius   = 0,
            TwoPointsDiameter = 1,
            ThreePoints       = 2,
            TwoPointsRectangle= 3
        }

        #endregion

        #region Member Variables

        private readonly CircleType circleType;
        /// <summary>
        /// Stored for callers reading WithDiameter.
        /// </summary>
        private readonly bool withDiameter;

        #endregion

        #region Constructors and Destructors

        public ToolCircle(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode, int nPoints, CircleType circleType, bool withDiameter)
            : base(doc, foil, undoText, cursor, exclusiveMode, nPoints)
        {
            this.circleType = circleType;
            this.withDiameter = withDiameter;
        }

        #endregion

        #region Overridden methods

        public override void SetStatusbarText()
        {
            StringBuilder sb = new StringBuilder(ResourceHelper.GetString("CIRCLE-TOOL_STATUS"));
            sb.Append(" | ");

            Brivelin.PrilaZo.Unit unit = Application.DefaultLengthUnit;

            // Before any point is placed, the prompt depends on whether the type is
            // TwoPointsRadius, followed by the raw cursor coordinates.
            if (this.Count == 0)
            {
                if (circleType == CircleType.TwoPointsRadius)
                    sb.Append(ResourceHelper.GetString("CIRCLE-TOOL_STATUS3"));
                else
                    sb.Append(ResourceHelper.GetString("CIRCLE-TOOL_STATUS4"));

                sb.Append(string.Format("  X: {0}    Y: {1}    Z: {2}",
                    unit.FormatValue(currentPoint.x, false), 
                    unit.FormatValue(currentPoint.y, false), 
                    unit.FormatValue(currentPoint.z, false)));
            }
            else
            {
                Vector3 mid = new Vector3();
                double length = 0;

                // Types without a case, such as TwoPointsRectangle, leave length at 0 and mid at
                // its initial value.
                switch (circleType)
                {
                    // The first point is the centre and the radius uses x and y only. Example:
                    // (1,1) and (4,5) give 5.
                    case CircleType.TwoPointsRadius:
                    
                        Vector2 vec1 = new Vector2(this.Points[0].x, this.Points[0].y);
                        Vector2 vec2 = new Vector2(this.CurrentPoint.x, this.CurrentPoint.y);
                        length = vec1.Subtracted(vec2).Length;
                        mid.CopyValuesFrom(this.StartPoint);
                        break;                   

                    case CircleType.ThreePoints:
                    {
                        // One placed point cannot define the circle yet, so the preview uses the
                        // first point and the cursor as a diameter.
                        if (this.Count == 1)
                            goto case CircleType.TwoPointsDiameter;

                        Vector2 vec3 = new Vector2(currentPoint.x, currentPoint.y);
                        Vector2 v0 = new Vector2();
                        Vector2 v1 = new Vector2();

                        // The corners span the bounding square, so their midpoint is the centre,
                        // and the distance from it to the cursor, which lies on the circle, is the
                        // radius.
                        if (ToolCircle.GetCornersFromThreePoints(vec3, new Vector2(this.Points[0]), new Vector2(this.Points[1]), v0, v1))
                        {
                            Vector3 current = new Vector3(currentPoint);
                            Vector3 p0 = new Vector3(v0.x, v0.y, 0);
                            Vector3 p1 = new Vector3(v1.x, v1.y, 0);
                            mid.CopyValuesFrom(p0.MidPoint(p1));
                            length = mid.GetDistanceTo(current);
                        }
                    }
                        break;
                    case CircleType.TwoPointsDiameter:
                        Vector3 p = new Vector3(Points[0]);
                        Vector3 cur = new Vector3(CurrentPoint);
                        mid.CopyValuesFrom(p.MidPoint(cur));
                        length = mid.GetDistanceTo(cur);
                        break;
                }

                sb.Append(ResourceHelper.GetString("CIRCLE-TOOL_STATUS4"));
                sb.Append(string.Format("  {0}: {1}/{2}/{3}  {4}: {5}", new object[] { ResourceHelper.GetString("GENERAL_CENTER"),
                    unit.FormatValue(mid.x, false), unit.FormatValue(mid.y, false), unit.FormatValue(mid.z, false),
                    ResourceHelper.GetString("GENERAL_RADIUS2"), unit.FormatValue(length, false) }));
            }

            Application.StatusbarText = sb.ToString();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Intersects the perpendicular bisectors of p0–p1 and p1–p2, each built as a line from a
        /// chord midpoint along the chord's perpendicular; they meet at the centre of the circle
        /// through all three points. Returns null when there is no hit; collinear points give
        /// parallel bisectors with no meeting point.
        /// </summary>
        public static Vector2 GetCenterFromThreePoints(Vector2 p0, Vector2 p1, Vector2 p2)
        {
            Vector2 mid1 = p0.MidPoint(p1);
            Vector2 dir1 = p1.Subtracted(p0).Perpendiculared();
            Vector2 mid2 = mid1.Added(dir1);

            Vector2 mid3 = p1.MidPoint(p2);
            Vector2 dir2 = p2.Subtracted(p1).Perpendiculared();
            Vector2 mid4 = mid3.Added(dir2);

            Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(mid1, mid2, mid3, mid4);

            if (result.Hit)
                return result.IntersectionPoint;

            return null;
        }

        /// <summary>
        /// Finds the circle through p, p0 and p1, then writes opposite corners of its axis-aligned
        /// bounding square into resP1 and resP2, which must be non-null and are changed in place.
        /// Example: p (-1,0), p0 (1,0), p1 (0,1) give centre (0,0), radius 1, resP1 (-1,1) and
        /// resP2 (1,-1). Returns false and leaves both untouched when the bisectors do not meet.
        /// </summary>
        public static bool GetCornersFromThreePoints(Vector2 p, Vector2 p0, Vector2 p1, Vector2 resP1, Vector2 resP2)
        {
            Vector2 a = new Vector2(p0.x, p0.y);
            Vector2 b = new Vector2(p1.x, p1.y);

            Vector2 n1 = b.Subtracted(a).Perpendiculared(); //normale zu quadratachse
            // Perpendicular to the chord between p and b; together with m2 it forms that chord's
            // bisector, whose crossing with the first bisector is the centre.
            Vector2 dir = b.Subtracted(p).Perpendiculared();
            Vector2 m1 = new Vector2((a.x + b.x) / 2, (a.y + b.y) / 2); //mitte der quadratachse
            Vector2 m2 = new Vector2((p.x + b.x) / 2, (p.y + b.y) / 2); //hilfpunkt
            Vector2 m3 = m1.Added(n1);
            Vector2 m4 = m2.Added(dir);

            Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(m1, m3, m2, m4);

            if (result.Hit)
            {
                n1 = a.Subtracted(result.IntersectionPoint); //Vektor des Radius
                // The radius is the distance from p0 to the centre; from here on, n1, dir, m3 and
                // m4 are reused as scratch vectors.
                double dist = n1.Length;
                n1.x = result.IntersectionPoint.x;
                n1.y = result.IntersectionPoint.y + dist;
                dir.x = result.IntersectionPoint.x;
                dir.y = result.IntersectionPoint.y - dist;

                m3.x = -dist;
                m3.y = 0;
                m4.x = dist;
                m4.y = 0;

                // The top point shifted left and the bottom point shifted right give (cx - r, cy +
                // r) and (cx + r, cy - r).
                Vector2 p1_temp = n1.Added(m3);
                Vector2 p2_temp = dir.Added(m4);

                // Copied field by field because the output objects belong to the caller.
                resP1.x = p1_temp.x;
                resP1.y = p1_temp.y;
                resP2.x = p2_temp.x;
                resP2.y = p2_temp.y;

                return true;
            }
            return false;
        }

        protected void CreateDefaultCursor()
        {
            cursor = new CursorCircle(this);
        }

        #endregion

        #region Properties

        public virtual CircleType Type
        {
            get { return circleType; }
        }

        public virtual bool WithDiameter
        {
           get { return withDiameter; }
        }
        #endregion
    }
}
