/*
 * Models a radial snap grid: one horizontal line and copies of it rotated in equal angular steps,
 * with an optional rounding of distances along those lines. The public constructor builds the
 * lines from the grid settings. SnapToClosestLine then projects a point onto the nearest line and,
 * if a length step is set, rounds the point's distance from origin to that step. The V2DObject
 * overrides for bounds, drawing, selection and snapping return empty boxes, null or false, so the
 * grid neither shows nor reacts through them; only SnapToClosestLine reads the lines for snapping,
 * and Transform moves them.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.CyCore.Settings;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.V2D
{
    /// <summary>Implements a 2D radial grid.</summary>
    [Serializable]
    public class V2DGridRadial : V2DObject
    {
        //	*****
        //	*	PROTECTED
        protected V2DGridRadial(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Each field is read back under the key GetObjectData uses for it, so the two sets of
            // keys must stay matched.
            angleOrigin = (double)info.GetValue(KeyManager.Key(55), typeof(double));
            angleDivision = (double)info.GetValue(KeyManager.Key(56), typeof(double));
            lengthDivision = (double)info.GetValue(KeyManager.Key(57), typeof(double));
            usePointProjection = (bool)info.GetValue(KeyManager.Key(58), typeof(bool));
            origin = (Vector2)info.GetValue(KeyManager.Key(51), typeof(Vector2));
            gridLines = (Line2List)info.GetValue(KeyManager.Key(59), typeof(Line2List));
        }

        //	*****
        //	*	PUBLIC
        public V2DGridRadial(V2DObjectBehaviorFlags behaviorFlags)
            : base(behaviorFlags)
        {
            GridSettings settings = Application.Settings.Grid;
            angleOrigin = 0.0;
            angleDivision = settings.RadialDivision;
            // Zero turns off the length rounding in SnapToClosestLine.
            lengthDivision = settings.RadialLengthDivision ? settings.GridSize : 0.0;
            usePointProjection = settings.RadialProjectPoint;
            origin = new Vector2();
            gridLines = new Line2List();

            // The base line runs 200 units along the x axis, from -100 to 100; every other line is
            // a rotated copy of it.
            Line2 initialLine = new Line2(new Vector2(-100.0, 0.0), new Vector2(100.0, 0.0));
            int indexLine = gridLines.Add(initialLine);
            
            double angle = angleDivision;
            // Adds one copy per step until a full turn; the NearZero check also stops the loop
            // when the angle is just short of 2π, so no copy lands back on the start angle. With
            // angleDivision = π/2, the copies are at π/2, π and 3π/2, giving four lines in all.
            while (angle < 2.0 * Math.PI && !Util.NearZero(2.0 * Math.PI - angle))
            {
                Line2 rotatedLine = new Line2(initialLine);
                rotatedLine.Rotate(angle);
                gridLines.Add(rotatedLine);
                angle += angleDivision;
            }
        }
        public V2DGridRadial(V2DGridRadial source)
            : base(source)
        {
            angleOrigin = source.angleOrigin;
            angleDivision = source.angleDivision;
            lengthDivision = source.lengthDivision;
            usePointProjection = source.usePointProjection;
            origin = new Vector2(source.origin);
            gridLines = source.gridLines.Copy();
        }

        public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap)
        {
            // An empty box: the grid has no extent of its own.
            return new V2DBoundingBox(new BBox2());
        }

        public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap)
        {
            return GetBoundingBox(viewMan, viewMap);
        }

        public override Line2List GetLines()
        {
            return null;
        }

        /// <summary>
        /// A grid is a drawing aid of the view, not an object of the document, so it yields none.
        /// </summary>
        public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
        {
            return null;
        }

        public override void Draw(ViewMap2D viewMap, Graphics graphics, V2DObjectDrawingFlags drawingFlags)
        {
        }

        public override void DrawSelected(ViewMap2D viewMap, Graphics graphics)
        {
        }

        /// <summary>
        /// Projects point onto every grid line and keeps the nearest foot point. snapLine is a new
        /// Line2 built from the winning line, and distance is the perpendicular distance to it.
        /// viewMap is only checked for null.
        /// </summary>
        public void SnapToClosestLine(ViewMap2D viewMap, Vector2 point,
            out Vector2 snapPoint, out Line2 snapLine, out double distance)
        {
            if (viewMap is null)
            {
                throw new BaseArgumentNullException(nameof(viewMap));
            }
            if (point is null)
            {
                throw new BaseArgumentNullException(KeyManager.Key(1));
            }
            Vector2 closestPoint = null;
            int closestLine = -1;
            double minDist = double.MaxValue;
            for (int index = 0; index < gridLines.Count; index++)
            {
                Vector2 perpPoint = gridLines[index].PerpendicularPoint(point);
                double dist = point.GetDistanceTo(perpPoint);
                // Strict < keeps the first line on ties, so of two equally near lines the one with
                // the lower index wins.
                if (dist < minDist)
                {
                    minDist = dist;
                    closestPoint = perpPoint;
                    closestLine = index;
                }
            }
            snapPoint = closestPoint;
            snapLine = (closestLine >= 0 && closestLine < gridLines.Count) ? new Line2(gridLines[closestLine]) : default;
            distance = minDist;
            // Rounds the snapped point's distance from origin to the nearest multiple of
            // lengthDivision, keeping its direction; distance still holds the perpendicular
            // distance, not the distance to the moved point. For example, with step 10 and
            // distance 23: count is 2, low 20, high 30, and 3 < 7, so the point moves to 20 from
            // origin. At exactly 25 the tie goes to high, 30.
            if (!Util.NearZero(lengthDivision))
            {
                Vector2 vector = snapPoint - origin;
                double dist = vector.Length;
                int count = (int)Math.Floor(dist / lengthDivision);
                double low = count * lengthDivision;
                double high = (count + 1) * lengthDivision;
                double value = (Util.Abs(dist - low) < Util.Abs(dist - high)) ? low : high;
                vector.Length = value;
                snapPoint = origin.Translated(vector);
            }
        }

        public override bool SnapToPoint(ViewMap2D viewMap, Vector2 point, Vector2 snapPoint, double distance)
        {
            return false;
        }

        public override bool SnapToLine(ViewMap2D viewMap, Vector2 point, Line2 snapLine, Vector2 snapPoint, double distance)
        {
            return false;
        }

        public override bool SelectByPoint(ViewMap2D viewMap, Vector2 point, ref double distance)
        {
            return false;
        }

        public override bool SelectByRect(ViewMap2D viewMap, BBox2 rect, ref double distance)
        {
            return false;
        }

        public override object Clone()
        {
            return new V2DGridRadial(this);
        }

        /// <exclude />
        public override void Transform(Matrix4 matrix)
        {
            // Moves the origin and every grid line by the same matrix; the fields are readonly,
            // but the objects they hold are changed in place.
            origin.Transform(matrix);
            gridLines.Transform(matrix);
        }

        /// <exclude />
        [SecurityPermission(SecurityAction.LinkDemand, Flags = SecurityPermissionFlag.SerializationFormatter)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue(KeyManager.Key(55), angleOrigin);
            info.AddValue(KeyManager.Key(56), angleDivision);
            info.AddValue(KeyManager.Key(57), lengthDivision);
            info.AddValue(KeyManager.Key(58), usePointProjection);
            info.AddValue(KeyManager.Key(51), origin);
            info.AddValue(KeyManager.Key(59), gridLines);
        }

        //	*****
        //	*	DATA MEMBERS
	    private readonly double angleOrigin;
        private readonly double angleDivision;
        private readonly double lengthDivision;
        private readonly bool usePointProjection;
        private readonly Vector2 origin;
        private readonly Line2List gridLines;
    }
}
