/*
 * Models a circular-arc piece of a stair path. Positions are distances along the whole path, and
 * this piece covers mStartX to mStartX plus mLength. SetElement fixes the start point and
 * direction, and SetArc has to follow it, because SetArc reads mDirection and the start point to
 * derive the signed radius, sweep, length and center. GetPositionXY turns a distance into a plan
 * point by rotating a local arc offset into the start direction. GetDistanceXY works the other
 * way, from a plan point back to a distance, and FindLineIntersection uses both to return where a
 * line crosses the arc.
 */
using System;
using Brivelin.CyAEC.Elements.Stair.StairMath;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;

namespace A
{
    class ArcStairCurve : CurveBaseEle
    {
        #region Elements of curve
        /// <summary>
        /// Arc length of this piece, set by SetArc as the absolute radius times mAngle.
        /// </summary>
        public double mLength;
        /// <summary>
        /// Signed radius as set by SetArc: positive for a clockwise turn, negative for
        /// counter-clockwise. Most methods use its absolute value for size and its sign for the
        /// side the center lies on.
        /// </summary>
        public double mRadius;//радиус
        /// <summary>
        /// Sweep of the arc in radians; SetArc leaves it non-negative for any input angle.
        /// </summary>
        public double mAngle;//угол поворота лестницы
        /// <summary>
        /// Center in plan. SetArc places it one radius to the right of the start direction for a
        /// positive radius and to the left for a negative one.
        /// </summary>
        public Vector2 mCenter = new Vector2();//координаты центра

        #endregion

        #region Constructors
        public ArcStairCurve()
        {
        }

        public ArcStairCurve(ArcStairCurve other)
        {
            mCenter = new Vector2();
            this.CopyFrom(other);
        }


        public void CopyFrom(ArcStairCurve other)
        {
            base.CopyFrom(other);
            mLength = other.mLength;
            mRadius = other.mRadius;
            mAngle = other.mAngle;
            // The copy receives a clone of the other curve's center, not the same object.
            mCenter = other.mCenter.Clone() as Vector2;
        }
        #endregion

        public double CenterX
        {
            get
            {
                return mCenter.x;
            }

            set
            {
                mCenter.x = value;
            }
        }
        public double CenterY
        {
            get
            {
                return mCenter.y;
            }

            set
            {
                mCenter.y = value;
            }
        }

        /// <summary>
        /// The setter stores the given object itself, so later edits to that object move this arc's
        /// center too.
        /// </summary>
        public Vector2 Center
        {
            get
            {
                return mCenter;
            }

            set
            {
                mCenter = value;
            }
        }

        public override object Clone()
        {
            return new ArcStairCurve(this);
        }
        public override double GetElemLenght()
        {
            return mLength;
        }
        /// <summary>
        /// Half-open test on path distance: a value belongs here from 1e-8 before mStartX up to,
        /// but not including, 1e-8 before the end, so the exact end falls to the next piece.
        /// Example: mStartX 2 and mLength 3 give true for 2 and 4.9 and false for 5.
        /// </summary>
        internal override bool ContainsX(double distance)
        {
            double d = mStartX + mLength;
            double d1 = this.mStartX - 1E-08;
            double d2 = d - 1E-08;
            if (distance >= d1 && distance < d2)
                return true;
            return false;
        }


        /// <summary>
        /// Splits the arc into equal parts whose count depends on the sweep and the given angle
        /// step in degrees, and returns the length of one part.
        /// </summary>
        public override double GetStepDistance(double dAngle)
        {
            // An angle step with magnitude below 0.0017 degrees is replaced by 10 degrees, so the
            // division below never uses zero.
            if (Util.Abs(dAngle) < 0.0017)
            {
                dAngle = 10;
            }
            // The part count is the whole number of steps that fit in the sweep, plus one.
            // Example: mAngle 1 rad with dAngle 10 degrees gives 1 / 0.1745 = 5.73, so 6 parts of
            // mLength / 6 each.
            int num = (int)(mAngle / (dAngle * Math.PI / 180)) + 1;
            return mLength / num;
        }
        /// <summary>
        /// Maps a profile whose x is path distance and whose y is height into 3D. Each point is
        /// placed separately on the arc, with y becoming z. Any exception during the walk discards
        /// the partial list and yields null.
        /// </summary>
        internal override Vector3List ProfileTo3D(Vector2List points)
        {
            Vector3List vector1 = new Vector3List();
            try
            {
                IVector2Enumerator ivector2 = points.GetEnumerator();
                try
                {
                    while (ivector2.MoveNext())
                    {
                        Vector2 vector2 = ivector2.Current;
                        double y = vector2.y;
                        Vector2 vector = new Vector2();
                        // Points whose plan position cannot be found are dropped, so the rest of
                        // the profile is still mapped.
                        if (GetPositionXY(vector2.x, ref vector))
                        {
                            int num = vector1.Add(new Vector3(vector.x, vector.y, y));
                        }
                    }
                }
                finally
                {
                    IDisposable ivector21 = ivector2 as IDisposable;
                    if (ivector21 != null)
                    {
                        ivector21.Dispose();
                    }
                }
                return vector1;
            }
            catch
            {
                return null;
            }
        }
        public override bool GetPositionXY(double dDistance, ref Vector2 pt)
        {
            try
            {
                // The distance is made local to this segment by subtracting mStartX, then turned into a
                // swept angle by dividing by the absolute radius.
                double d = dDistance - mStartX;
                double d1 = Util.Abs(mRadius);
                double d2 = d / d1;
                // num is the sideways offset, and its sign follows mRadius, which picks the
                // turning side; num1 is the offset along the start direction. Example: mRadius 2,
                // local distance pi and mDirection pi/2 give (2, 2), which is exactly 2 from the
                // center at start plus (2, 0).
                double num = mRadius - mRadius * Util.Cos(d2);
                double num1 = d1 * Util.Sin(d2);
                // The local offset is rotated by the start direction minus 90 degrees, so that at
                // zero distance the curve leaves the start point along direction mDirection.
                d2 = mDirection - Math.PI / 2;
                double d3 = Util.Sin(d2);
                double num2 = Util.Cos(d2);
                double d4 = num * num2 - num1 * d3;
                double d5 = num * d3 + num1 * num2;
                pt.x = mStartPointX + d4;
                pt.y = mStartPointY + d5;
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Returns a straight chord between the first and last points of the clipped base spline,
        /// not points along the arc. The clipped list needs at least one point.
        /// </summary>
        public override Vector2List CreateRailSplineParts(Vector2List baseSpline)
        {
            Vector2List vector2s = ClippSpline(baseSpline);
            Vector2 vector = vector2s[0];
            Vector2 vector1 = vector2s[vector2s.Count - 1];
            int num = 5;
            Vector2List vector2List = new Vector2List();
            // One fifth of the chord; the loop runs i from 0 to 5, so six points are laid
            // including both ends.
            Vector2 point1P = (vector1 - vector) / num;
            for (int i = 0; i <= num; i++)
            {
                vector2List.Add(vector + point1P * i);
            }
            return vector2List;
        }

        /// <summary>
        /// The base receives the two points in reverse order, and the direction it sets is then
        /// turned half a turn and kept in the range 0 to 2pi.
        /// </summary>
        public override bool SetElement(double x1, double y1, double x2, double y2)
        {
            if (base.SetElement(x2, y2, x1, y1))
            {
                double pIDOUBLE = 2 * Math.PI;
                mDirection += Math.PI;
                // A result past 2pi by more than 1e-8 is brought back by one turn, and a result
                // within 1e-8 of 2pi becomes 0. Example: 3pi/2 plus pi gives 5pi/2, which wraps to
                // pi/2.
                if (mDirection - 1E-08 > pIDOUBLE)
                {
                    mDirection = mDirection - pIDOUBLE;
                }
                if (Util.Abs(mDirection - pIDOUBLE) < 1E-08)
                {
                    mDirection = 0;
                }
                return true;
            }
            return false;
        }
        /// <summary>
        /// Derives the signed radius, sweep, length and center from the given radius and angle. It
        /// relies on mDirection and the start point already being set.
        /// </summary>
        internal override void SetArc(double radius, double angle)
        {
            // Angles above pi give a counter-clockwise arc with negative radius and sweep angle -
            // pi; others give clockwise with sweep pi - angle. Example: 3pi/2 gives a sweep of
            // pi/2 with radius -radius.
            if (angle > Math.PI)
            {
                //ccw
                mRadius = -radius;
                mAngle = angle - Math.PI;
            }
            else
            {
                //cw
                mRadius = radius;
                mAngle = Math.PI - angle;
            }
            mLength = Util.Abs(mRadius) * mAngle;
            // The center lies along mDirection - pi/2 scaled by the signed radius, so a negative
            // radius puts it on the opposite side.
            double d = mDirection - Math.PI / 2;
            CenterX = mStartPointX + mRadius * Util.Cos(d);
            CenterY = mStartPointY + mRadius * Util.Sin(d);
        }

        /// <summary>
        /// Reports only whether the point lies on the arc within tolerance; the distance found is
        /// thrown away.
        /// </summary>
        public bool IsOnCurve(double x, double y, double tolerance)
        {
            double d1 = 0;
            return this.GetDistanceXY(x, y, tolerance, ref d1);
        }
        /// <summary>
        /// Three-way sign helper. Zero counts as neither side, so an angle of exactly 0 is never
        /// wrapped below.
        /// </summary>
        private static int Sign(double value)
        {
            if (value < 0)
                return -1;
            if (value > 0)
                return 1;
            return 0;
        }
        /// <summary>
        /// Finds the local distance along this arc, measured from its start, for a plan point. It
        /// returns true only if the point is within tolerance of the circle and inside the sweep.
        /// </summary>
        internal override bool GetDistanceXY(double x, double y, double tolerance, ref double distance)
        {
            double d = 57.29577951308232;
            double d2 = 0.017453292519943295;
            double d1 = x - mStartPointX;
            double d3 = y - mStartPointY;
            // The start and end points are matched first, within 1e-8, and give local distances 0
            // and mLength without any angle work.
            if (Util.Sqrt(d1 * d1 + d3 * d3) < 1E-08)
            {
                distance = 0;
                return true;
            }
            Vector2 vector = new Vector2(0, 0);
            double num = mStartX + mLength;
            GetPositionXY(num, ref vector);
            d1 = x - vector.x;
            d3 = y - vector.y;
            if (Util.Sqrt(d1 * d1 + d3 * d3) < 1E-08)
            {
                distance = mLength;
                return true;
            }
            d1 = x - CenterX;
            d3 = y - CenterY;
            double num1 = Util.Sqrt(d1 * d1 + d3 * d3);
            // A point off the circle by more than the tolerance (plus 1e-8) is rejected.
            if (Util.Abs(num1 - Util.Abs(mRadius)) > tolerance + 1E-08)
            {
                return false;
            }
            // Angles are compared in degrees in the range -180 to 180, from the center to the
            // point and from the center to the start.
            double num2 = Util.Atan2(d3, d1) * d;
            d1 = mStartPointX - CenterX;
            d3 = mStartPointY - CenterY;
            double num3 = Util.Atan2(d3, d1) * d;
            double num4 = mAngle * d;
            double num5 = 0;
            // Clockwise (positive radius) measures the sweep as start angle minus point angle,
            // shifting the point by 360 when the pair straddles plus and minus 180. Example: start
            // -170 and point 170 become -170 and -190, so the sweep is 20. Counter-clockwise
            // mirrors this: start 170 and point -170 give 190 - 170 = 20.
            if (mRadius > 1E-08)
            {
                if ((Sign(num3) < 0) && (Sign(num2) > 0))
                {
                    num2 = num2 - 360;
                }
                num5 = num3 - num2;
            }
            else
            {
                if ((Sign(num3) > 0) && (Sign(num2) < 0))
                {
                    num2 = num2 + 360;
                }
                num5 = num2 - num3;
            }
            // A negative sweep means the point lies before the arc start.
            if (num5 < -1E-08)
            {
                return false;
            }
            // The length uses the point's own distance from the center, not the radius, so it is
            // written even when the range test below fails.
            distance = num1 * num5 * d2;
            return num5 < num4 + 1E-08;
        }
        internal override double GetSignedRadius()
        {
            return mRadius;
        }
        internal override double GetMiddleX()
        {
            return mStartX + mLength / 2;
        }
        /// <summary>
        /// The tangent direction turns by distance over signed radius, decreasing for a clockwise
        /// arc. A zero radius gives false.
        /// </summary>
        internal override bool GetDirectionAt(double distance, ref double angle)
        {
            if (Util.Abs(mRadius) < 1E-08)
            {
                return false;
            }
            double num = (distance - mStartX) / mRadius;
            angle = mDirection - num;
            // A single turn is added when the result drops below zero; larger negative overshoots
            // are not wrapped further.
            if (angle < -1E-08)
            {
                angle = angle + 2 * Math.PI;
            }
            return true;
        }
        /// <summary>
        /// The line from start to end is intersected with this arc. When both circle hits lie on
        /// the arc, the one nearer to start wins, and distance is returned as an absolute distance
        /// (mStartX plus the arc length).
        /// </summary>
        internal override bool FindLineIntersection(Vector2 start, Vector2 end, ref double distance, ref Vector2 point, double tolerance)
        {
            Vector2 vector = mCenter.Clone() as Vector2;
            Line2 line2 = new Line2(start, end);
            double num = Util.Abs(mRadius);
            // A line farther from the center than the radius, plus 1e-8, cannot meet the circle.
            if (line2.GetDistanceTo(vector) > num + 1E-08)
            {
                return false;
            }
            double num1 = end.x - start.x;
            double num2 = end.y - start.y;
            double num3 = Util.Sqrt(num1 * num1 + num2 * num2);
            // Start and end closer than 1e-8 give no direction, so no line can be formed.
            if (num3 < 1E-08)
            {
                return false;
            }
            num1 = num1 / num3;
            num2 = num2 / num3;
            double num4 = -num2;
            double num5 = num1;
            // vector1 and vector2 are the ends of the diameter perpendicular to the line: the
            // center plus and minus the radius times the unit normal (-dy, dx).
            Vector2 vector1 = new Vector2(vector.x - num2 * num, vector.y + num1 * num);
            Vector2 vector2 = new Vector2(vector.x + num2 * num, vector.y - num1 * num);
            Vector2 vector3 = new Vector2();
            // The line crosses that diameter at the foot of the perpendicular from the center,
            // which is the midpoint of the two circle hits. It must lie on the diameter within
            // tolerance.
            if (line2.IntersectLine(new Line2(vector1, vector2), vector3) != Line2.IntersectLineResult.None)
            {
                if (StairGeometry.IsOnSegment(vector3, new Line2(vector1, vector2), tolerance))
                {
                    // The center is moved to the origin and the frame rotated using the normal
                    // components. The steps below treat the line as x = vector3.x in this frame,
                    // and matrix341 takes the results back to plan.
                    Matrix34 matrix34 = Matrix34.Translation(-vector.x, -vector.y, 0) * Matrix34.RotationZ(num4, num5);
                    Matrix34 matrix341 = Matrix34.Invert(matrix34);
                    vector1 = matrix34.MultPointUV(vector1.x, vector1.y, 0);
                    vector2 = matrix34.MultPointUV(vector2.x, vector2.y, 0);
                    vector3 = matrix34.MultPointUV(vector3.x, vector3.y, 0);
                    Vector2 vector4 = new Vector2();
                    Vector2 vector5 = new Vector2();
                    // A foot at either diameter end means the line only touches the circle, so
                    // both candidates become that end point.
                    if (vector3.GetDistanceTo(vector1) < tolerance + 1E-08)
                    {
                        vector5.y = vector4.y = vector1.y;
                        vector5.x = vector4.x = vector1.x;
                    }
                    else if (vector3.GetDistanceTo(vector2) < tolerance + 1E-08)
                    {
                        vector5.y = vector4.y = vector2.y;
                        vector5.x = vector4.x = vector2.x;
                    }
                    else
                    {
                        // Otherwise the hits are (x, +sqrt(r² − x²)) and (x, −sqrt(r² − x²)), and
                        // a negative root term means no crossing. Example: r 2 and x 1.2 give y =
                        // ±1.6.
                        double d2 = num * num - vector3.x * vector3.x;
                        if (d2 < 0)
                        {
                            return false;
                        }
                        vector5.x = vector4.x = vector3.x;
                        vector5.y = Util.Sqrt(d2);
                        vector4.y = -Util.Sqrt(d2);
                    }
                    vector5 = matrix341.MultPointUV(vector5.x, vector5.y, 0);
                    vector4 = matrix341.MultPointUV(vector4.x, vector4.y, 0);
                    double num6 = 0;
                    double ci1 = 0;
                    double ci2 = 0;
                    // Each candidate is checked against the arc's sweep, which also gives its
                    // local distance along the arc.
                    bool flag = GetDistanceXY(vector5.x, vector5.y, tolerance, ref ci1);
                    bool flag1 = GetDistanceXY(vector4.x, vector4.y, tolerance, ref ci2);
                    if (flag && flag1)
                    {
                        double distanceTo = start.GetDistanceTo(vector5);
                        double num7 = start.GetDistanceTo(vector4);
                        if (distanceTo < num7)
                        {
                            point.x = vector5.x;
                            point.y = vector5.y;
                            num6 = ci1;
                        }
                        else
                        {
                            point.x = vector4.x;
                            point.y = vector4.y;
                            num6 = ci2;
                        }
                    }
                    else
                    {
                        // When just one hit lies on the arc it is taken regardless of its distance
                        // from start. If neither does, the result is false and point is left
                        // unchanged.
                        if (flag)
                        {
                            point.x = vector5.x;
                            point.y = vector5.y;
                            num6 = ci1;
                        }
                        else
                        {
                            if (!flag1)
                            {
                                return false;
                            }
                            point.x = vector4.x;
                            point.y = vector4.y;
                            num6 = ci2;
                        }
                    }
                    distance = mStartX + num6;
                    return true;
                }
            }
            return false;
        }
    }
}
