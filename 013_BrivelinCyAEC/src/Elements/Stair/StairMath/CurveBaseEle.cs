using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;



namespace Brivelin.CyAEC.Elements.Stair.StairMath
{
	/// <summary>Base element of closed algebraic lines.</summary>
	public class CurveBaseEle
	{
        #region members

        /// <summary>
        /// Lines of this length or shorter are rejected by SetElement as degenerate.
        /// </summary>
        internal const double MinLineLen       = 1E-8;
		internal double      mDirection, mStartX;
		internal double      mStartPointX,mStartPointY;
        internal object      mTag;
        internal CurveBaseEle mPrevElement, mNextElement;
        internal bool        mEven = false;

        /// <summary>
        /// Shortest clipped spline accepted by ClippSpline when testEleOnSpline is set; that check
        /// writes the literal 0.02 instead of this constant.
        /// </summary>
        internal const double MinSplineLen = 0.02;

        #endregion

        #region Konstruktoren

        internal CurveBaseEle()
        {
        }

        internal CurveBaseEle (CurveBaseEle e)
        {
            this.CopyFrom (e);
        }

		#endregion

        #region Functions

        /// <summary>
        /// Copies geometry, tag and ignore flag but not the prev and next chain links, so a copied
        /// element is not linked into any chain.
        /// </summary>
        internal void CopyFrom(CurveBaseEle src)
        {
            mStartX = src.mStartX; mStartPointY = src.mStartPointY; mStartPointX = src.mStartPointX; mDirection = src.mDirection;
            mTag = src.mTag;
            mEven = src.mEven;
        }

        public virtual Object Clone ()
        {
            return new CurveBaseEle(this);
        }

		/// <summary>Sets a line element.</summary>
		/// <param name="x1">Startpoint (x value).</param>
		/// <param name="y1">Startpoint (y value).</param>
		/// <param name="x2">Endpoint (x value).</param>
		/// <param name="y2">Endpoint (y value).</param>
		/// <returns>True if the element isn't too short, else false.</returns>
		public virtual Boolean SetElement(Double x1, Double y1, Double x2, Double y2)
		{
			Double dx = x2-x1;
			Double dy = y2-y1;
			Double dlen=Util.Sqrt(dx*dx+dy*dy);
			mStartPointX=x1;mStartPointY=y1;
			if(dlen>MinLineLen)
			{
				mDirection = Util.Atan2 (dy, dx);
				return true;
			}
			else
				return false;
		}
		/// <summary>Sets the starting abscissa.</summary>
		/// <param name="dStartX">Starting abscissa.</param>
		public virtual void SetStartX(Double dStartX)
		{
			mStartX = dStartX;
		}

		/// <summary>Gets the length of the element.</summary>
		/// <returns>Length of the element.</returns>
		public virtual Double GetElemLenght()
		{
			return 0.0;
		}

		/// <summary>Checks if x lies within the coordinates of the element.</summary>
		/// <param name="x">x ordinate.</param>
		/// <returns>True if x is a valid ordinate of the element, else false.</returns>
		internal virtual Boolean ContainsX(Double x)
		{
			return false;
		}

		/// <summary>Sets the radius and the sweep of an arc element from a radius and a turn angle.</summary>
		/// <param name="a0"></param>
		/// <param name="a1"></param>
		internal virtual void SetArc(Double a0, Double a1)
		{
		}

		/// <summary>Claculates the step distance.</summary>
		/// <param name="dAngle"></param>
		/// <returns></returns>
		public virtual Double GetStepDistance(Double dAngle)
		{
			// A very large value means "no step limit" for elements that do not override this.
			return 1E+100;
		}
		
		/// <summary>Sets a certain x,y value within the element.</summary>
		/// <param name="dDistance">Distance parameter (the length of the parameter isn't always equal to the resulting distance).</param>
		/// <param name="pt">(Out) x,y coordinate.</param>
		/// <returns>True on success, else false.</returns>
		public virtual Boolean GetPositionXY(Double dDistance, ref Vector2 pt)
		{
			return false;
		}

		/// <summary>Gets the signed radius of the element (0 for a straight one).</summary>
		/// <returns>The signed radius.</returns>
		internal virtual Double GetSignedRadius()
		{
			return 0;
		}

		/// <summary>Returns the middle abscissa of the element.</summary>
		/// <returns>The middle abscissa of the element</returns>
		internal virtual Double GetMiddleX()
		{
			return 0;
		}

		/// <summary>Gets the direction angle of the element at an abscissa.</summary>
		/// <param name="dOffset">Offset.</param>
		/// <param name="dLen">(Out) Parameter value.</param>
		/// <returns>True if the direction can be found, else false.</returns>
		internal virtual Boolean GetDirectionAt(Double dOffset, ref Double dLen)
		{
			return false;
		}

		/// <summary>Intersects the spline elements.</summary>
		/// <param name="pR1">Point of intersection.</param>
		/// <param name="pR2">Normal vector of the incoming spline part.</param>
		/// <param name="pI1">(Out) Distance parameter.</param>
		/// <param name="pI3">(Out) Projected point of intersection on the incoming spline part.</param>
		/// <param name="dToleranz">Tolerance to look for intersections.</param>
		/// <returns>True if an intersection occured, else false.</returns>
		internal virtual Boolean FindLineIntersection(Vector2 pR1, Vector2 pR2, ref Double pI1, ref Vector2 pI3, Double dToleranz)
		{
			return false;
		}

		/// <summary>Gets the abscissa of a point x, y that lies on the element within a tolerance.</summary>
		/// <param name="p1">First line parameter.</param>
		/// <param name="p2">Second line parameter.</param>
		/// <param name="p3">Third line parameter.</param>
		/// <param name="s">(Out) Distance parameter.</param>
		/// <returns>True if an intersection occured, else false.</returns>
		internal virtual Boolean GetDistanceXY(Double p1, Double p2, Double p3, ref Double s)
		{
			 return false;
		}

        /// <summary>
        /// Transforms the xSpline between distance and parameter space.
        /// </summary>
        /// <param name="commonSpline">the array of intersection points where the spline changes</param>
        internal virtual Vector3List ProfileTo3D(Vector2List commonSpline)
        {
            return null;
        }

        #endregion

        #region auxiliaries

        /// <summary>
        /// Cuts the polyline to the x range startX..endX without first checking that the range lies
        /// on the spline.
        /// </summary>
        public static Vector2List ClippSpline(double startX, double endX, Vector2List commonSpline)
        {
            return ClippSpline(false, startX, endX, commonSpline);
        }

        /// <summary>
        /// Returns the part of the polyline between the vertical lines x = startX and x = endX: the
        /// left intersection, the inner vertices, then the right intersection. The polyline is
        /// expected to be sorted by rising x. Returns null for fewer than two points or when an end
        /// line does not meet its segment.
        /// </summary>
        public static Vector2List ClippSpline(bool testEleOnSpline, double startX, double endX, Vector2List commonSpline)
        {
            double SPLINE_TOL = 1e-6;      //Toleranz=10.0 mm * 0.0001 = 0.001mm 

            if (commonSpline.Count < 2)
            {
                return null;
            }

            Line2 li_start, li_end;
            Vector2List comSplinePart;
            int i;
            double half_pos;
            int j;
            // With the test set, the range is first clamped to the spline ends, and ranges outside
            // the spline or shorter than 0.02 give null. E.g. spline x 0..5 and range -1..3 is
            // clamped to 0..3.
            if (testEleOnSpline)
            {
                int last = commonSpline.Count - 1;
                if (endX < commonSpline[0].x + MinLineLen)
                {
                    return null;
                }
                if (startX > commonSpline[last].x - MinLineLen)
                {
                    return null;
                }
                if (startX < commonSpline[0].x)
                {//Ele begins on left endpoint
                    startX = commonSpline[0].x;
                }
                if (endX > commonSpline[last].x)
                {//Ele ends on right endpoint
                    endX = commonSpline[last].x;
                }
                if (endX < startX + 0.02)
                {
                    return null;
                }
            }
            li_start = new Line2(startX, 0, startX, 1);
            li_end = new Line2(endX, 0, endX, 1);
            comSplinePart = new Vector2List();

            /* skip left part up to element start */
            i = 0;
            // Skips vertices up to startX plus a small tolerance, so a vertex lying exactly on
            // startX is not emitted again next to the intersection point.
            half_pos = startX + SPLINE_TOL;
            for (i = 0; i < commonSpline.Count; i++)
                if (commonSpline[i].x > half_pos)
                    break;

            /* calculate left intersection point */
            int iPnt1 = i - 1;
            if (iPnt1 < 0) iPnt1 = 0;
            int iPnt2 = iPnt1 + 1;
            // When every vertex lies left of startX, the last segment is used, so the intersection
            // extrapolates along it.
            if (iPnt2 >= commonSpline.Count)
            {
                iPnt2 = commonSpline.Count - 1;
                iPnt1 = iPnt2 - 1;
            }

            Vector2 pt0 = StairCurve.IntersectWithLine(
                li_start,
                new Line2(commonSpline[iPnt1], commonSpline[iPnt2]),
                1e-12);

            if (pt0 == null)
                return null;

            comSplinePart.Add(pt0);

            double half_end = endX;
            // Vertices within 0.0001 left of endX are dropped so the right intersection point does
            // not follow a nearly coincident vertex.
            double half_end_small = endX - 0.0001;
            for (j = iPnt2; j < commonSpline.Count; j++)
            {
                if (commonSpline[j].x >= half_end)
                    break;

                if (commonSpline[j].x < half_end_small)
                {
                    // Vertices are cloned so that changes to the result do not alter the source
                    // spline.
                    comSplinePart.Add((Vector2)commonSpline[j].Clone());
                }
            }

            /* calculate right intersection point */
            int last_j = j - 1;
            iPnt2 = last_j + 1;
            // When the loop ran past the end, the last segment is used for the right intersection.
            if (iPnt2 >= commonSpline.Count)
            {
                iPnt2 = commonSpline.Count - 1;
                last_j = iPnt2 - 1;
            }
            Vector2 pt1 = StairCurve.IntersectWithLine(
                li_end,
                new Line2(commonSpline[last_j], commonSpline[iPnt2]),
                1e-12);

            if (pt1 == null)
                return null;

            comSplinePart.Add(pt1);

            return comSplinePart;
        }

        /// <summary>
        /// Can the Line be clipped with the curve
        /// </summary>
        /// <returns>Projected Points</returns>
        public virtual Vector2List ClippSpline(Vector2List commonSpline)
        {
            return ClippSpline(StartX, EndX, commonSpline);
        }

        /// <summary>
        /// virtual function which creates the Rail part. for the underlying element inside a curve
        /// </summary>
        /// <param name="commonSpline"></param>
        /// <returns></returns>
        public virtual Vector2List CreateRailSplineParts(Vector2List commonSpline)
        {
            return this.ClippSpline(commonSpline);
        }

        #endregion

        #region AccessorFunctions

        public CurveBaseEle NextChainLink
		{
			get
			{
				return mNextElement;
			}
		}

		public Double StartX
		{
			get
			{
				return mStartX;
			}
		}

		public Double EndX
		{
			get
			{ 
				return mStartX+GetElemLenght();
			}
		}
        public Object Tag
        {
            get
            {
                return mTag;
            }
            set
            {
                mTag = value;
            }
        }
        #endregion

    }
}
