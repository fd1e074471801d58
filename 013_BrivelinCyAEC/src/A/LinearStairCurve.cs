/*
 * Models a straight piece of a stair path that starts at path distance mStartX and runs mLength
 * along mDirection from the start point. It answers the same queries as the arc piece: distance to
 * plan point, plan point back to distance, line crossings and mapping a profile into 3D. Its
 * signed radius is 0 and its direction is the same at every distance.
 */
using System;
using Brivelin.CyAEC.Elements.Stair.StairMath;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;

namespace A
{
    class LinearStairCurve : CurveBaseEle
    {
        #region Elements of curve
        /// <summary>
        /// Straight-line length between the two points given to SetElement.
        /// </summary>
        protected double mLength = 0;

        #endregion

        #region Constructors
        public LinearStairCurve()
        {
        }

        public LinearStairCurve(LinearStairCurve other)
        {
            this.CopyFrom(other);
        }


        public void CopyFrom(LinearStairCurve other)
        {
            base.CopyFrom(other);
            mLength = other.mLength;
        }
        #endregion

        public override Object Clone()
        {
            return new LinearStairCurve(this);
        }
        /// <summary>
        /// The length is the Euclidean distance between the points and is set only when the base
        /// accepts them. Example: (0,0) to (3,4) gives 5.
        /// </summary>
        public override bool SetElement(double x1, double y1, double x2, double y2)
        {
            if (base.SetElement(x1, y1, x2, y2))
            {
                double d = x2 - x1;
                double d1 = y2 - y1;
                mLength = Util.Sqrt(d * d + d1 * d1);
                return true;
            }
            return false;
        }
        public override double GetElemLenght()
        {
            return mLength;
        }
        /// <summary>
        /// Same half-open range as the arc piece: from 1e-8 before mStartX up to just under 1e-8
        /// before the end.
        /// </summary>
        internal override bool ContainsX(double distance)
        {
            double d = mStartX + mLength;
            double d1 = mStartX - 1E-08;
            double d2 = d - 1E-08;
            if (distance >= d1 && distance < d2)
                return true;
            return false;
        }
        /// <summary>
        /// The angle is ignored; a straight piece is never split, so its whole length is one part.
        /// </summary>
        public override double GetStepDistance(double dAngle)
        {
            return mLength;
        }
        internal override Vector3List ProfileTo3D(Vector2List points)
        {
            try
            {
                Vector2 vector = new Vector2();
                Vector2 vector1_0 = new Vector2();
                if (GetPositionXY(StartX, ref vector))
                {
                    if (GetPositionXY(EndX, ref vector1_0))
                    {
                        // One matrix maps the whole profile. x is first shifted so that StartX
                        // becomes 0, then a rotation about X is applied, followed by a frame built
                        // from the plan points at StartX and EndX.
                        Matrix34 matrix = Matrix34.Translation(-StartX, 0, 0) * Matrix34.RotationX(0, -1) * Matrix34.FromTwoPoints(new Vector3(vector), new Vector3(vector1_0));
                        Vector3List vector2s = new Vector3List();
                        IVector2Enumerator ivector2 = points.GetEnumerator();
                        try
                        {
                            while (ivector2.MoveNext())
                            {
                                Vector2 current = ivector2.Current;
                                int num = vector2s.Add(matrix.MultPoint(current.x, current.y, 0));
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
                        return vector2s;
                    }
                }
                // The result is null when either end point cannot be placed; any exception also
                // gives null.
                return null;
            }
            catch
            {
                return null;
            }
        }
        /// <summary>
        /// The distance is made local and stepped along mDirection without a range check, so values
        /// outside this piece extend the line. Example: mStartX 10, direction 0, start (1,1) and
        /// distance 12 give (3,1).
        /// </summary>
        public override bool GetPositionXY(double dDistance, ref Vector2 pt)
        {
            double d = dDistance - mStartX;
            pt.x = mStartPointX + d * Util.Cos(mDirection);
            pt.y = mStartPointY + d * Util.Sin(mDirection);
            return true;
        }
        internal override double GetSignedRadius()
        {
            return 0;
        }
        internal override double GetMiddleX()
        {
            return mStartX + mLength / 2;
        }
        internal override bool GetDirectionAt(double distance, ref double angle)
        {
            angle = mDirection;
            return true;
        }
        internal override bool FindLineIntersection(Vector2 start, Vector2 end, ref double distance, ref Vector2 point, double tolerance)
        {
            // The segment is rebuilt from the start point, direction and length, then intersected
            // with the line through start and end. The hit must lie on the segment within
            // tolerance, but point is written even when false is returned.
            Line2 line2 = new Line2(mStartPointX, mStartPointY, mStartPointX + Util.Cos(mDirection) * mLength, mStartPointY + Util.Sin(mDirection) * mLength);
            Line2 line21 = new Line2(start, end);
            if (line2.IntersectLine(line21, point) != Line2.IntersectLineResult.None)
            {
                if (StairGeometry.IsOnSegment(point, line2.p1, line2.p2, tolerance))
                {
                    // The distance is the unsigned distance from the start point, plus mStartX.
                    double num = point.x - mStartPointX;
                    double num1 = point.y - mStartPointY;
                    double num2 = Util.Sqrt(num * num + num1 * num1);
                    distance = mStartX + num2;
                    return true;
                }
            }
            return false;
        }
        internal override bool GetDistanceXY(double x, double y, double tolerance, ref double distance)
        {
            Line2 line2 = new Line2(mStartPointX, mStartPointY, mStartPointX + Util.Cos(mDirection) * mLength, mStartPointY + Util.Sin(mDirection) * mLength);
            // A point off the line by more than the tolerance (plus 1e-8) is rejected.
            if (StairGeometry.IsOnSegment(new Vector2(x, y), line2, tolerance + 1E-08))
            {
                // The distance is measured straight from the start point to (x, y), not projected
                // onto the line, so a point off to the side within tolerance reads slightly
                // farther along.
                double num = x - mStartPointX;
                double num1 = y - mStartPointY;
                double num2 = Util.Sqrt(num * num + num1 * num1);
                distance = mStartX + num2;
                return true;
            }
            return false;
        }
    }
}
