/*
 * Reports live circle geometry in the status bar while an ellipse-drawing tool collects its
 * points. ToolNPoints supplies the points placed so far and the current pointer position.
 * SetStatusbarText picks a center and radius from those according to the EllipseType fixed at
 * construction, and GetDiameterRadius serves the two modes that treat two points as a diameter.
 * Before any point is placed, only the pointer coordinates are shown.
 */
namespace Brivelin.CyCore.Tools
{
    using Brivelin.CyCore;
    using Brivelin.CyCore.Cursors;
    using Brivelin.CyGUI;
    using Brivelin.CyMath;
    using Brivelin.MeltaBex.Public;
    using System;
    using System.Text;
    using ResourceHelper = Brivelin.CyCore.ResourceHelper;

    public class ToolEllipse : ToolNPoints
    {
        /// <summary>
        /// Fixed at construction; it selects which center-and-radius rule SetStatusbarText applies.
        /// </summary>
        private readonly EllipseType type;
        /// <summary>
        /// Only stored and returned through WithDiameter in this class.
        /// </summary>
        private readonly bool withDiameter;

        public ToolEllipse(Document doc, BFoil foil, string undoText, Cursor cursor, Tool.ExclusiveMode exclusiveMode, int nPoints, EllipseType ellipseType, bool showDiameter) : base(doc, foil, undoText, cursor, exclusiveMode, nPoints)
        {
            this.type = ellipseType;
            this.withDiameter = showDiameter;
        }

        protected void CreateDefaultCursor()
        {
            // Swaps in an ellipse-specific cursor bound to this tool. Nothing in this class calls
            // it, so a caller or subclass must invoke it.
            this.cursor = new CursorEllipse(this);
        }

        public override void SetStatusbarText()
        {
            StringBuilder sb = new StringBuilder(ResourceHelper.GetString("T475211"));
            sb.Append("  ");
            Brivelin.PrilaZo.Unit lengthUnit = Application.DefaultLengthUnit;
            // With no point placed yet there is no center or radius, so only the raw X, Y and Z of
            // the pointer are formatted in the default length unit.
            if (this.Count == 0)
            {
                if (this.type == EllipseType.TwoPointsRadius)
                {
                    sb.Append(ResourceHelper.GetString("T475246"));
                }
                else
                {
                    sb.Append(ResourceHelper.GetString("T475306"));
                }
                sb.Append(string.Format("X={0}, Y={1}, Z={2}", lengthUnit.FormatValue(this.currentPoint.x, false), lengthUnit.FormatValue(this.currentPoint.y, false), lengthUnit.FormatValue(this.currentPoint.z, false)));
            }
            else
            {
                // Each case fills midPoint in place and sets radius. A type matching no case, or a
                // failed three-point solve, leaves radius at 0 and midPoint as constructed.
                Vector3 midPoint = new Vector3();
                double radius = 0.0;
                switch (this.type)
                {
                    case EllipseType.TwoPointsRadius:
                        // Radius mode measures in the XY plane only, so z is ignored. For a first
                        // point (0,0) and a pointer at (3,4) the radius is 5, and the first point
                        // becomes the center.
                        Vector2 vector = new Vector2(this.Points[0].x, this.Points[0].y);
                        Vector2 a = new Vector2(this.CurrentPoint.x, this.CurrentPoint.y);
                        radius = vector.Subtracted(a).Length;
                        midPoint.CopyValuesFrom(this.StartPoint);
                        break;

                    case EllipseType.TwoPointsDiameter:
                        radius = this.GetDiameterRadius(midPoint);
                        break;

                    case EllipseType.ThreePoints:
                        // With only one point placed, three-point mode previews the circle as if
                        // the two points were a diameter.
                        if (this.Count == 1)
                        {
                            radius = this.GetDiameterRadius(midPoint);
                            break;
                        }
                        Vector2 pt = new Vector2(this.CurrentPoint.x, this.CurrentPoint.y);
                        Vector2 corner2 = new Vector2();
                        Vector2 corner3 = new Vector2();
                        // The two corner vectors passed in are read afterwards only when the call
                        // returns true.
                        if (ToolCircle.GetCornersFromThreePoints(pt, new Vector2(this.Points[0]), new Vector2(this.Points[1]), corner2, corner3))
                        {
                            Vector3 vector4 = new Vector3(this.CurrentPoint);
                            Vector3 start = new Vector3(corner2.x, corner2.y, 0.0);
                            Vector3 end = new Vector3(corner3.x, corner3.y, 0.0);
                            // The center is the midpoint of the two corners, placed at z = 0. The
                            // radius is the full 3D distance from that center to the pointer, so
                            // the pointer's z counts.
                            midPoint.CopyValuesFrom(start.MidPoint(end));
                            radius = midPoint.GetDistanceTo(vector4);
                        }
                        break;

                    default:
                        break;
                }
                sb.Append(ResourceHelper.GetString("T475306"));
                sb.Append(string.Format("{0}:({1}, {2}, {3}) {4}:{5}", new object[] { ResourceHelper.GetString("T475343"), lengthUnit.FormatValue(midPoint.x, false), lengthUnit.FormatValue(midPoint.y, false), lengthUnit.FormatValue(midPoint.z, false), ResourceHelper.GetString("T475382"), lengthUnit.FormatValue(radius, false) }));
            }
            Application.StatusbarText = sb.ToString();
        }

        /// <summary>
        /// Writes the midpoint of the first point and the pointer into the caller's vector and
        /// returns half their distance. For (0,0,0) and (4,0,0), midPoint becomes (2,0,0) and the
        /// result is 2.
        /// </summary>
        private double GetDiameterRadius(Vector3 midPoint)
        {
            Vector3 point = new Vector3(this.Points[0]);
            Vector3 vector3 = new Vector3(this.CurrentPoint);
            midPoint.CopyValuesFrom(point.MidPoint(vector3));
            return midPoint.GetDistanceTo(vector3);
        }

        public virtual EllipseType Type
        {
            get
            {
                return this.type;
            }
        }

        public virtual bool WithDiameter
        {
            get
            {
                return this.withDiameter;
            }
        }

        public enum EllipseType
        {
            TwoPointsRadius,
            TwoPointsDiameter,
            ThreePoints
        }
    }
}
