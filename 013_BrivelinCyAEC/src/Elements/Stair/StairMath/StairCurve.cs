/*
 * Models a stair's walking line as an ordered chain of line and arc elements plus a table of step
 * rows. From these it computes positions, directions, fillets and height profiles. Elements are
 * appended or replaced by index, each taking its start offset from the running length field; Calc
 * can instead relink them and recompute every offset and the total. Distance queries first map a
 * distance to an element index with GetEleBeiPos and then delegate to that element. The position
 * field is a cursor shared by the stepwise samplers, which reset it to 0 when they run out, and
 * CreatePolyPoints fills points and pointCount for GetPolyHeight to read.
 */
using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using A;
using GarmeZo;

namespace Brivelin.CyAEC.Elements.Stair.StairMath {
    public partial class StairCurve {
        /// <summary>
        /// Total length of the chain. The appending methods use it as the next element's start
        /// offset and then add that element's length, so offsets begin at 0 only when it is 0
        /// before a chain is built.
        /// </summary>
        private double length;
        /// <summary>
        /// Sampling cursor, a distance along the chain. GetPointsXY(ref) and GetPointEqualInterval
        /// advance it and reset it to 0 when they stop; a value past length marks a finished run.
        /// </summary>
        private double position;
        /// <summary>
        /// Radius that GetRadius returns for turn angles up to π; for larger angles it is
        /// subtracted from width instead.
        /// </summary>
        private double distance;
        /// <summary>
        /// Signed. GetRadius switches to an absolute-value formula when it is negative, and dAskE
        /// and dAskP use its absolute value as helper length and fallback radius.
        /// </summary>
        private double width;
        /// <summary>
        /// Passed to each element's GetStepDistance to get the sampling step, so the spacing can
        /// differ from element to element.
        /// </summary>
        private double stepWidth;
        private CurveBaseEleCollection elements;
        private StepPointCollection steps;
        /// <summary>
        /// Number of leading entries in points that CreatePolyPoints wrote; GetPolyHeight walks
        /// only this many.
        /// </summary>
        private int pointCount;
        /// <summary>
        /// Profile polygon vertices in the plane of distance along the curve (x) and height (y).
        /// Entries never written keep 1e99, which GetPolyHeight skips.
        /// </summary>
        private Vector2[] points;

        /// <summary>
        /// Tolerance for spline simplification and for treating a signed radius as positive in
        /// jaMoved.
        /// </summary>
        internal const double Precision = 1e-6;
        /// <summary>
        /// Tolerance handed to Line2.IntersectLine when CreateSpline decides whether two profile
        /// lines are parallel.
        /// </summary>
        internal const double ParallelPrecision = 1e-12;
        /// <summary>
        /// Limit on the cross product of two unit directions, which equals the sine of the angle
        /// between them. Used for tangency and turn tests, and as the distance tolerance in
        /// GetElePos.
        /// </summary>
        internal const double DirectionPrecision = 0.0001;

        internal StairCurve() {
        }
        /// <summary>
        /// Builds an independent copy through Clone, which clones every element, step row and
        /// polygon point of the source.
        /// </summary>
        internal StairCurve(StairCurve source) {
            Clone(source);
        }

        public StepPointCollection Stairs {
            get { return steps; }
        }

        public CurveBaseEleCollection Elements {
            get { return elements; }
        }

        /// <summary>
        /// The step table holds one trailing landing row after the real steps, as dAskAnzahlung
        /// builds it, so the count leaves that row out. A null table gives 0; an empty, non-null
        /// table gives -1.
        /// </summary>
        public int CntSteps {
            get {
                if (steps == null) {
                    return 0;
                } else {
                    return steps.Count - 1;
                }
            }
        }

        /// <summary>
        /// Total length as last set by Calc or by the appending methods.
        /// </summary>
        public double Lenght {
            get { return length; }
        }

        public double Distance {
            get { return distance; }
            set { distance = value; }
        }

        /// <summary>
        /// Write-only; read by GetRadius and by the arc helpers dAskE and dAskP.
        /// </summary>
        public double Width {
            set { width = value; }
        }


        //-------------------- Erzeugen einer Spline

        #region Spline

        internal static Vector2List CreateSpline(Vector2List list) {
            // End tangents come from the first two and last two points and are normalized in
            // place, so the list needs at least two points. The final call interpolates the list
            // with these end directions and a fixed count of 40.
            Vector2 p0 = list[1] - list[0];
            double dDirLength0 = p0.Normalize();

            int n = list.Count;
            Vector2 v = list[n - 1] - list[n - 2];
            double dDirLength1 = v.Normalize();

            return C1SplineInterPara3.Create(p0, v, 40, list);
        }

        /// <summary>
        /// Returns the intersection point, or null when the lines count as parallel within the
        /// given tolerance. Any exception is logged as a warning with its stack trace and also
        /// yields null, so callers only need to test for null.
        /// </summary>
        internal static Vector2 IntersectLine(Line2 line1, Line2 line2, double parallel) {
            try {
                Vector2 pRes = new Vector2();
                Line2.IntersectLineResult result = line1.IntersectLine(line2, parallel, pRes);
                if (result == Line2.IntersectLineResult.Parallel) {
                    return null;
                }
                return pRes;
            } catch (Exception ex) {
                CyUtil.Logging.Log(null, ex.StackTrace, CyUtil.LoggingType.Warning);
                return null;
            }
        }

        // Innerer Schnittpunkt berechnen
        internal static Vector2 FindFirstInnerIntersection(Vector2List innerList, Line2 thisLine, double parallel) {
            // Takes the first point, in list order, whose x is smaller than the start x of
            // thisLine, and intersects the segment from it to the following point with thisLine.
            // IndexOf finds the first equal entry, so a repeated point resolves to its first
            // occurrence. Returns null when no such point has a successor or when the lines are
            // parallel.
            foreach (Vector2 vecB in innerList) {
                if (thisLine.p1.x > vecB.x) {
                    int idxB = innerList.IndexOf(vecB);
                    if (idxB + 1 >= innerList.Count) continue; // kein weiterer Punkt
                    // der Schnittpunkt bzw. Null falls parallel
                    return IntersectLine(new Line2(innerList[idxB], innerList[idxB + 1]), thisLine, parallel);
                }
            }
            return null;
        }

        /// <summary>
        /// Builds a height profile of the flight in the plane of distance along the walking line
        /// and height, then smooths it into a spline. Each step row except the trailing landing row
        /// becomes a line that starts at the step's distance and runs over its going, optionally
        /// shifted sideways by parallelDistance. Needs at least two step rows; with fewer, indexing
        /// the first row or first profile line throws.
        /// </summary>
        public Vector2List CreateSpline(double parallelDistance, bool top) {
            double dPrecision = StairCurve.Precision;
            double parallel = StairCurve.ParallelPrecision;
            StepPointCollection stairList = this.Stairs;
            double dLowZ = stairList[0].mKoord.z;
            Line2List pLine2List = new Line2List();
            for (int i = 0; i < stairList.Count - 1; i++) {
                StepPoint pStep = stairList[i];
                Line2 step = new Line2(pStep.mDistance, pStep.mKoord.z - dLowZ, pStep.mDistance + pStep.mGoing, pStep.mKoord.z);
                if (parallelDistance != 0.0) {
                    step.CreateParallel(parallelDistance, step);
                }
                pLine2List.Add(step);
            }
            Vector2List pList = new Vector2List();
            // With top set, the first start point is raised by the first step's height, and every
            // later vertex gets the same shift below.
            if (top) pLine2List[0].p1.Translate(0.0, dLowZ);
            pList.Add(pLine2List[0].p1);
            // The vertices are the first line's start, the intersection of each pair of
            // neighbouring lines (or the earlier line's end when they are parallel), and the last
            // line's end. Two step lines, for instance, give start, one corner and end: three
            // points.
            for (int i = 0; i <= pLine2List.Count - 1; i++) {
                if (i == pLine2List.Count - 1) {
                    if (top) pLine2List[i].p2.Translate(0.0, dLowZ);
                    pList.Add(pLine2List[i].p2);
                } else {
                    Vector2 vec = IntersectLine(pLine2List[i], pLine2List[i + 1], parallel);
                    if (vec != null) {
                        if (top) vec.Translate(0.0, dLowZ);
                        pList.Add(vec);
                    } else {
                        if (top) pLine2List[i].p2.Translate(0.0, dLowZ);
                        pList.Add(pLine2List[i].p2);
                    }
                }
            }
            // The spline needs at least three vertices. A single step line yields two, which are
            // returned unsmoothed.
            if (pList.Count < 3) {
                return pList;
            }

            Vector2List pOutPoint2List = CreateSpline(pList);
            // Thins the dense spline output, dropping points that add nothing within Precision.
            pOutPoint2List = A.StairGeometry.SimplifyPoints(2, pOutPoint2List, dPrecision, dPrecision);
            return pOutPoint2List;
        }

        #endregion

        // Nachbarelemente miteinander verketten
        internal void LinkElements() {
            // Each element's links are cleared before being set, so the first element ends with no
            // previous element and the last with no next one, whatever they held before.
            int iLast = elements.Count - 1;
            for (int i = 0; i < elements.Count; i++) {
                CurveBaseEle ele = elements[i];
                ele.mNextElement = null;
                ele.mPrevElement = null;
                if (i < iLast) {
                    ele.mNextElement = elements[i + 1];
                }
                if (i > 0) {
                    ele.mPrevElement = elements[i - 1];
                }
            }
        }

        // Parameter neu berechnen: Elemente verketten, Startpositionen und Gesamtlaenge
        internal void Calc() {
            // Relinks first, then assigns start offsets as a running sum: element lengths 3 and 2
            // give offsets 0 and 3 and a total of 5. Needs a non-null elements collection.
            LinkElements();
            length = 0.0;
            foreach (CurveBaseEle ele in elements) {
                ele.SetStartX(length);
                length = length + ele.GetElemLenght();
            }
        }

        //-------------------- Kopieren innerhalb der Klasse

        internal void Clone(StairCurve source) {
            // Copies the scalars, then deep-copies elements, step rows and polygon points one by
            // one through their Clone methods. A null or empty collection in the source leaves the
            // copy's collection null, not empty. This method does not call LinkElements.
            position = source.position;
            length = source.length;
            distance = source.distance;
            width = source.width;
            stepWidth = source.stepWidth;
            pointCount = source.pointCount;
            // Stairs
            {
                this.elements = null;
                if (source.elements != null) {
                    if (source.elements.Count > 0) {
                        elements = new CurveBaseEleCollection();
                        for (int i = 0; i < source.elements.Count; i++) {
                            int index = elements.Add((CurveBaseEle)source.elements[i].Clone());
                        }
                    }
                }
            }

            // stepPointCollection
            {
                this.steps = null;
                if (source.steps !=  null ) {
                    if (source.steps.Count > 0) {
                        steps = new StepPointCollection();
                        for (int i = 0; i < source.steps.Count; i++) {
                            int index = steps.Add((StepPoint)source.steps[i].Clone());
                        }
                    }
                }
            }
            
            // Points
            {
                this.points = null;
                if (source.points != null && source.points.Length != 0) {
                    points = new Vector2[source.points.Length];
                    for (int i = 0; i < source.points.Length; i++) {
                        this.points[i] = (Vector2)source.points[i].Clone();
                    }
                }
            }
        }

        /// <summary>
        /// Only iNum below 1 is rejected. Any other value replaces both collections with new empty
        /// ones, dropping their content, and returns true.
        /// </summary>
        internal bool SetNullSurfaces(int iNum) {
            if (iNum < 1) {
                return false;
            }
            this.elements = new CurveBaseEleCollection();
            this.steps = new StepPointCollection();
            return true;
        }

        //-------------------- Methoden zum Erzeugen und Auslesen einer GSP

        public Poly2 GetPointsXY() {
            // Restarts the cursor at 0 and collects one sample per step. A new Vector2 is made for
            // each point because pts is reused as the output buffer on every call.
            Poly2 dPointsXY = new Poly2();
            Vector2 pts = new Vector2();
            position = 0.0;
            while (GetPointsXY(ref pts)) {
                dPointsXY.Points.Add(new Vector2(pts));
            }
            return dPointsXY;
        }

        /// <summary>
        /// Returns the first element whose range contains the distance. A distance within 1e-8 of
        /// the total length maps to the last element, so the very end of the chain still resolves.
        /// A null collection or any exception yields -1.
        /// </summary>
        public int GetEleBeiPos(double dDistance) {
            try {
                if (elements == null) { return -1; }
                for (int i = 0; i < elements.Count; i++) {
                    if (elements[i].ContainsX(dDistance)) {
                        return i;
                    }
                }
                if (Util.Abs(dDistance - length) < 1e-8) // letzter element
                {
                    return (elements.Count - 1);
                }
                return -1;
            } catch {
                return -1;
            }
        }

        // Punkte auf Distanz
        internal int GetPointsXY(double dDistance, ref Vector2 pts) {
            // Returns the index of the element the point came from, or -1 when no element covers
            // the distance or the element cannot evaluate it.
            int I = GetEleBeiPos(dDistance);
            if (I < 0) { return -1; }
            if (!elements[I].GetPositionXY(dDistance, ref pts)) {
                return -1;
            }
            return I;
        }

        // Richtung auf Distanz
        internal int GetHorizontDir(double dDistance, ref double pts) {
            // Same lookup as the position variant, but writes the element's direction angle at
            // that distance.
            int I = GetEleBeiPos(dDistance);
            if (I < 0) { return -1; }
            if (!elements[I].GetDirectionAt(dDistance, ref pts)) {
                return -1;
            }
            return I;
        }

        // Punkte auf Distanz (Schrittweite)
        internal bool GetPointsXY(ref Vector2 pts) {
            // One step of the sampler: evaluates at position, then advances by the current
            // element's step. Once position is past the end by more than 1e-8, pts receives the
            // end point, the cursor resets to 0 and the call returns false, so the loop in
            // GetPointsXY() stops there.
            if (position > length + 1e-8) {
                int i = GetPointsXY(length, ref pts);
                position = 0;
                return false;
            }
            int I = GetPointsXY(position, ref pts);

            if (I < 0) {
                position = 0;
                return false;
            }
            // The step comes from the element that holds the current point, so after crossing into
            // the next element, the following call uses that element's own step.
            position = position + elements[I].GetStepDistance(stepWidth);
            return true;
        }

        /// <summary>
        /// Writes the start offset of element iRows. An invalid index ends in the catch and returns
        /// false.
        /// </summary>
        internal bool GetStartxNumber(int iRows, ref double pts) {
            try {
                pts = elements[iRows].StartX;
                return true;
            } catch {
                return false;
            }
        }

        //	Punkte zwischen Start und stop verteilen
        internal bool GetPointEqualInterval(int iStep, double dStart, double dStop, ref Vector2 T) {
            // Samples between dStart and dStop over several calls. The first call must pass iStep
            // 0: it returns the point at dStart and puts the cursor on the element's step grid,
            // which starts at that element's start offset, not at dStart. Later calls return grid
            // points up to dStop, then dStop itself, then false. If either bound lies past the
            // total length, the call returns false and resets the cursor.
            if (dStart > length + 1e-8) {
                position = 0;
                return false;
            }
            double i = length + 1e-8;
            if (dStop > i) {
                position = 0;
                return false;
            }
            if (position > length + 1e-8) {
                position = 0;
                return false;
            }
            T = new Vector2();
            int I;
            if (iStep == 0) {
                I = GetPointsXY(dStart, ref T);
                if (I < 0) {
                    return false;
                }
                // Grid alignment: with an element starting at 2, step 0.5 and dStart 3.2, position
                // goes to 2.5, then 3.0, and stops at 3.5, the first grid point beyond dStart.
                bool bNix = GetStartxNumber(I, ref position);
                position = position + elements[I].GetStepDistance(stepWidth);
                double h = dStart + 1e-8;
                if (position < h) {
                    while (position < dStart + 1e-8) {
                        position = position + elements[I].GetStepDistance(stepWidth);
                    }
                }
                return true;
            }
            // Once the cursor has reached dStop, dStop itself is emitted and the cursor is pushed
            // far beyond length. The next call then takes the early exit at the top, returning
            // false and resetting to 0.
            if (position > dStop - 1e-8) {
                I = GetPointsXY(dStop, ref T);
                if (I < 0) {
                    return false;
                }
                position = length + 9999999;
                return true;
            }
            I = GetPointsXY(position, ref T);
            if (I < 0) {
                position = 0;
                return false;
            }
            position = position + elements[I].GetStepDistance(stepWidth);
            return true;
        }

        //-------------------- Hilfsmethoden 

        // Winkel zwischen 2 Strecken
        internal static double dGetAngle(WalkingLineSegment SC1, WalkingLineSegment SC2) {
            // Measures the turn from SC1 (start to end) to SC2 by subtracting SC1's angle from
            // SC2's reversed direction, folded into roughly (0, 2π]. With SC1 along +x: SC2 along
            // +x gives π, a straight run; SC2 along +y gives 3π/2; SC2 along -y gives π/2. A
            // segment whose deltas are both below 1e-8 returns 500, which callers detect by
            // testing for a value above 499.
            double dPI2 = Math.PI * 2;
            double dDelX = SC1.EndX - SC1.StartX;
            double dDelY = SC1.EndY - SC1.StartY;
            if (Util.Abs(dDelX) < 1e-8) {
                if (Util.Abs(dDelY) < 1e-8) {
                    return 500;
                }
            }
            double dPEins = Util.Atan2(dDelY, dDelX);

            dDelX = SC2.StartX - SC2.EndX;
            dDelY = SC2.StartY - SC2.EndY;

            if (Util.Abs(dDelX) < 1e-8) {
                if (Util.Abs(dDelY) < 1e-8) {
                    return 500;
                }
            }

            double dPZwei = Util.Atan2(dDelY, dDelX);
            double dRet = (dPZwei - dPEins);
            if (dRet > dPI2) {
                dRet = dRet - dPI2;
            }
            // Differences below 1e-8, including 0 for a full reversal, are raised by 2π.
            if (dRet < 1e-8) {
                dRet = dRet + dPI2;
            }
            return dRet;
        }

        // Bogenradius
        internal double GetRadius(double dA) {
            // Returns 0 for a straight run (angle π) and for the 500 marker. Otherwise the radius
            // is distance for angles up to π and width minus distance above π; with negative width
            // it becomes |width| minus the absolute value of that result. With width 1.2 and
            // distance 0.4: π/2 gives 0.4 and 3π/2 gives 0.8. With width -1.2, π/2 gives 0.8.
            double dPres = 0;
            if (Util.Abs(dA - Math.PI) < 1e-8) {
                return 0;
            }
            if (dA > 499) {
                return 0;
            }
            if (dA > Math.PI) {
                dPres = width - distance;
            } else {
                dPres = distance;
            }
            if (width < -1e-8) {
                dPres = Util.Abs(width) - Util.Abs(dPres);
            }
            return dPres;
        }

        /// <summary>
        /// Static counterpart: returns dR unchanged except in the same two zero cases.
        /// </summary>
        internal static double GetRadius(double dR, double dA) {
            double dPres = 0;
            if (Util.Abs(dA - Math.PI) < 1e-8) {
                return 0;
            }
            if (dA > 499) {
                return 0;
            }
            if (dA > Math.PI) {
                dPres = dR;
            } else {
                dPres = dR;
            }
            return dPres;
        }

        // an MJKurve den bogen setzen (Radius, Winkel)
        internal bool dAskE(double dRadius, double dA, ref WalkingLineSegment SC1) {
            // Trims the start of SC1 by the tangent length of a fillet with the given radius, so
            // an arc can end where SC1 now begins. The angle is folded into [0, π], and the
            // tangent length is |radius|·tan((π − angle)/2); at a right-angle turn (3π/2 folds to
            // π/2) it equals the radius. Returns false and changes nothing for a zero radius, the
            // 500 marker, a straight run, an inactive segment or a zero-length one.
            if (Util.Abs(dRadius) < 1e-8) {
                return false;
            }
            if (dA > 499) {
                return false;
            }
            if (Util.Abs(dA - Math.PI) < 1e-8) {
                return false;
            }
            if (SC1.Active == false) {
                return false;
            }
            double dWin = dA;
            if (dWin > Math.PI) {
                dWin = 2 * Math.PI - dWin;
            }
            double dD1 = Math.PI - dWin;
            double dBrt = Util.Abs(dRadius) * Util.Tan(dD1 / 2);

            double dx = SC1.EndX - SC1.StartX;
            double dy = SC1.EndY - SC1.StartY;
            double dLen = Math.Sqrt(dx * dx + dy * dy);
            if (dLen < 1e-8) {
                return false;
            }
            double dXC1 = dx / dLen;
            double dYC1 = dy / dLen;
            SC1.StartX = SC1.StartX + dBrt * dXC1;
            SC1.StartY = SC1.StartY + dBrt * dYC1;

            if (dLen < (dBrt - 1e-8)) // kurze Linie, Spitz !!!!
            {
                // SC1 is marked inactive and its end is moved by the same amount. Later calls such
                // as dAskW then reject it.
                SC1.Active = false;
                SC1.EndX = SC1.EndX + dBrt * dXC1;
                SC1.EndY = SC1.EndY + dBrt * dYC1;
            }
            return true;
        }

        /// <summary>
        /// Mirror of dAskE: trims the end of SC1 back toward its start by the same tangent length,
        /// for an arc that begins where SC1 now ends. A segment shorter than the trim is not marked
        /// inactive here; its start is moved back by the same amount instead.
        /// </summary>
        internal bool dAskEP(double dRadius, double dA, ref WalkingLineSegment SC1) {
            if (Util.Abs(dRadius) < 1e-8) {
                return false;
            }
            if (dA > 499) {
                return false;
            }
            if (Util.Abs(dA - Math.PI) < 1e-8) {
                return false;
            }
            if (SC1.Active == false) {
                return false;
            }
            double dWin = dA;
            if (dWin > Math.PI) {
                dWin = 2 * Math.PI - dWin;
            }
            double dD1 = Math.PI - dWin;
            double dBrt = Util.Abs(dRadius) * Util.Tan(dD1 / 2);

            double dx = SC1.StartX - SC1.EndX;
            double dy = SC1.StartY - SC1.EndY;
            double dLen = Math.Sqrt(dx * dx + dy * dy);
            if (dLen < 1e-8) {
                return false;
            }
            double dXC1 = dx / dLen;
            double dYC1 = dy / dLen;
            SC1.EndX = SC1.EndX + dBrt * dXC1;
            SC1.EndY = SC1.EndY + dBrt * dYC1;

            if (dBrt > (dLen - 1e-8)) // kurze Linie, Spitz !!!!
            {
                SC1.StartX = SC1.StartX + dBrt * dXC1;
                SC1.StartY = SC1.StartY + dBrt * dYC1;
            }
            return true;
        }

        // an curve eine Gerade setzen
        internal bool dAskW(int I, WalkingLineSegment SC1) {
            try {
                if (!SC1.Active) { return false; }
                if (I == elements.Count) {
                    int add = elements.Add(new LinearStairCurve());
                } else {
                    elements[I] = new LinearStairCurve();
                }
                bool b = elements[I].SetElement(SC1.StartX, SC1.StartY, SC1.EndX, SC1.EndY);
                elements[I].SetStartX(length);
                length = length + elements[I].GetElemLenght();
                return true;
            } catch {
                return false;
            }
        }

        // an curve einen Bogen zum Endpunkt setzen
        internal bool dAskLinie(int iRows, double dEndeX, double dEndeY, WalkingLineSegment T) {
            // Fits an arc from T's start toward the given end point. Two helper segments,
            // perpendicular to the chords from T's start and from T's end to the end point, carry
            // the turn angle. The radius passed on is the distance from T's end to the end point.
            // T's own length must be positive and no larger than the distance from T's start to
            // the end point.
            try {
                double dDelX = dEndeX - T.StartX;
                double dDelY = dEndeY - T.StartY;
                double dLen = Math.Sqrt(dDelX * dDelX + dDelY * dDelY);
                if (dLen < 1e-8) {
                    return false;
                }

                double dRadius = T.GetLength();
                if (dRadius < 1e-8) {
                    return false;
                }
                if (dRadius > dLen) {
                    return false;
                }
                WalkingLineSegment SC1 = new WalkingLineSegment();
                SC1.EndX = T.StartX;
                SC1.EndY = T.StartY;
                // SC1 ends at T's start and begins one chord length to the side, the chord (dx,
                // dy) turned to (−dy, dx).
                SC1.StartX = T.StartX - dDelY;
                SC1.StartY = T.StartY + dDelX;

                dDelX = dEndeX - T.EndX;
                dDelY = dEndeY - T.EndY;
                dLen = Math.Sqrt(dDelX * dDelX + dDelY * dDelY);
                if (dLen < 1e-8) {
                    return false;
                }
                WalkingLineSegment SC2 = new WalkingLineSegment();
                SC2.StartX = T.EndX;
                SC2.StartY = T.EndY;
                // SC2 leaves T's end in the opposite perpendicular sense, (dy, −dx), so dGetAngle
                // measures the turn between the two normals.
                SC2.EndX = T.EndX + dDelY;
                SC2.EndY = T.EndY - dDelX;

                return dAskBogenRadius(iRows, dLen, SC1, SC2);
            } catch {
                return false;
            }
        }

        // Bogen setzen (Radius, Winkel)
        internal bool dAskBogen(int iRows, WalkingLineSegment dwl1, double dRadius, double dA) {
            // Arc version of dAskW, with the same index rule and length bookkeeping. The element
            // is placed from dwl1's end points and shaped by SetArc with the radius and angle.
            try {
                if (iRows == elements.Count) {
                    int add = elements.Add(new ArcStairCurve());
                } else {
                    elements[iRows] = new ArcStairCurve();
                }
                bool b = elements[iRows].SetElement(dwl1.StartX, dwl1.StartY, dwl1.EndX, dwl1.EndY);
                elements[iRows].SetArc(dRadius, dA);
                elements[iRows].SetStartX(length);
                length = length + elements[iRows].GetElemLenght();
                return true;
            } catch {
                return false;
            }
        }

        // Tangente an 2 Boegen
        internal bool dAskLW(ArcStairCurve wr1, ArcStairCurve wr2, out WalkingLineSegment dl1) {
            // Finds a line that touches both arcs, trying candidates in order. First come the two
            // crossing tangents, which exist only when the circles are apart (r1 + r2 < centre
            // distance). Then come the two outer tangents, which need |r1 − r2| < centre distance.
            // The first candidate whose touch points lie on both arcs within 1e-8 is returned in
            // dl1. With radii 1 and 1 and centres 4 apart, the crossing tangents leave at 60° from
            // the centre line and the outer ones at 90°. Coinciding centres return false.
            dl1 = new WalkingLineSegment();

            Vector2 wr1e = new Vector2(wr1.Center);
            Vector2 wr2a = new Vector2(wr2.Center);
            Vector2 pm = new Vector2();

            WalkingLineSegment dl1a = new WalkingLineSegment();
            WalkingLineSegment dl1e = new WalkingLineSegment();
            WalkingLineSegment dl1m = new WalkingLineSegment();
            WalkingLineSegment dl1m1 = new WalkingLineSegment();

            double drwr1 = Util.Abs(wr1.mRadius);
            double drwr2 = Util.Abs(wr2.mRadius);

            pm.x = wr2a.x - wr1e.x;
            pm.y = wr2a.y - wr1e.y;
            double dlength = Util.Sqrt(pm.x * pm.x + pm.y * pm.y);
            if (dlength < 1e-8) {
                return false;
            }

            // Einheitsvektoren
            Vector2 worig = new Vector2();
            // worig points from the first centre to the second, and wnorm is worig turned by +90°.
            Vector2 wnorm = new Vector2();

            worig.x = pm.x / dlength;
            worig.y = pm.y / dlength;

            wnorm.x = -1 * worig.y;
            wnorm.y = worig.x;

            Vector2 wa = new Vector2();
            if (drwr1 + drwr2 < dlength - 1e-8) {
                double dcos = (drwr1 + drwr2) / dlength;
                double dsin = Util.Sqrt(1 - dcos * dcos);

                wa.x = dcos * worig.x + dsin * wnorm.x;
                wa.y = dcos * worig.y + dsin * wnorm.y;

                // Crossing tangent: the touch point on the first circle lies along wa and the one
                // on the second against wa, so the line passes between the centres.
                dl1m.StartX = wr1e.x + drwr1 * wa.x;
                dl1m.StartY = wr1e.y + drwr1 * wa.y;

                dl1m.EndX = wr2a.x - drwr2 * wa.x;
                dl1m.EndY = wr2a.y - drwr2 * wa.y;
                if (wr1.IsOnCurve(dl1m.StartX, dl1m.StartY, 1e-8)) {
                    if (wr2.IsOnCurve(dl1m.EndX, dl1m.EndY, 1e-8)) {
                        dl1 = dl1m;
                        return true;
                    }
                }
                wa.x = dcos * worig.x - dsin * wnorm.x;
                wa.y = dcos * worig.y - dsin * wnorm.y;
                dl1m1.StartX = wr1e.x + drwr1 * wa.x;
                dl1m1.StartY = wr1e.y + drwr1 * wa.y;

                dl1m1.EndX = wr2a.x - drwr2 * wa.x;
                dl1m1.EndY = wr2a.y - drwr2 * wa.y;

                if (wr1.IsOnCurve(dl1m1.StartX, dl1m1.StartY, 1e-8)) {
                    if (wr2.IsOnCurve(dl1m1.EndX, dl1m1.EndY, 1e-8)) {
                        dl1 = dl1m1;
                        return true;
                    }
                }
            }
            // Outer tangents cannot exist when one circle lies inside the other.
            if (Util.Abs(drwr1 - drwr2) + 1e-8 > dlength) {
                return false;
            }

            double ndcos = (drwr1 - drwr2) / dlength;
            double ndsin = Util.Sqrt(1 - ndcos * ndcos);

            wa.x = ndcos * worig.x + ndsin * wnorm.x;
            wa.y = ndcos * worig.y + ndsin * wnorm.y;

            // Outer tangent: both touch points lie along the same wa, so the line stays on one
            // side of both centres.
            dl1a.StartX = wr1e.x + drwr1 * wa.x;
            dl1a.StartY = wr1e.y + drwr1 * wa.y;
            dl1a.EndX = wr2a.x + drwr2 * wa.x;
            dl1a.EndY = wr2a.y + drwr2 * wa.y;

            if (wr1.IsOnCurve(dl1a.StartX, dl1a.StartY, 1e-8)) {
                if (wr2.IsOnCurve(dl1a.EndX, dl1a.EndY, 1e-8)) {
                    dl1 = dl1a;
                    return true;
                }
            }
            wa.x = ndcos * worig.x - ndsin * wnorm.x;
            wa.y = ndcos * worig.y - ndsin * wnorm.y;

            dl1e.StartX = wr1e.x + drwr1 * wa.x;
            dl1e.StartY = wr1e.y + drwr1 * wa.y;
            dl1e.EndX = wr2a.x + drwr2 * wa.x;
            dl1e.EndY = wr2a.y + drwr2 * wa.y;

            if (wr1.IsOnCurve(dl1e.StartX, dl1e.StartY, 1e-8)) {
                if (wr2.IsOnCurve(dl1e.EndX, dl1e.EndY, 1e-8)) {
                    dl1 = dl1e;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Builds an arc element that ends at the start of segment a. A helper segment of length
        /// |width| is placed ending at a's start, pointing along a's direction minus 180° plus
        /// twice dR, with dR taken in degrees. The turn from helper to a sets the radius through
        /// GetRadius, and dAskEP trims the helper's end so the arc is tangent. B is always a new
        /// ArcStairCurve, even when the method returns false.
        /// </summary>
        internal bool dAskE(double dR, WalkingLineSegment a, out CurveBaseEle B) {
            B = new ArcStairCurve();
            if (a.GetLength() < 1e-8) {
                return false;
            }

            double dDelx = 0;
            double dDely = 0;
            a.GetDelta(out dDelx, out dDely);
            // With dR 0 the helper lies straight behind a, the turn is π and GetRadius returns 0,
            // so the fallback branch below is taken.
            double dW = A.StairGeometry.Angle(dDely, dDelx) * 180.0 / Math.PI - 180.0 + 2 * dR;
            WalkingLineSegment di1 = new WalkingLineSegment();
            WalkingLineSegment filar = new WalkingLineSegment(a);
            if (filar.GetLength() < 1e-8) {
                return false;
            }
            di1.EndX = filar.StartX;
            di1.EndY = filar.StartY;

            // Einheitsvektoren
            di1.StartX = filar.StartX + Util.Cos(dW * Math.PI / 180.0) * Util.Abs(width);
            di1.StartY = filar.StartY + Util.Sin(dW * Math.PI / 180.0) * Util.Abs(width);

            double dA = dGetAngle(di1, filar);
            double dR0 = this.GetRadius(dA);
            // Fallback when the turn gives no radius: the radius becomes |width|, and the helper
            // is rebuilt to end at its old start, coming in from a direction turned by 90° from
            // dW, before the angle is measured again.
            if (Util.Abs(dR0) < 1e-8) {
                dR0 = Util.Abs(width);
                dDelx = Util.Cos((dW + 90) * Math.PI / 180) * dR0;
                dDely = Util.Sin((dW + 90) * Math.PI / 180) * dR0;
                di1.EndX = di1.StartX;
                di1.EndY = di1.StartY;
                di1.StartX = di1.EndX + dDelx;
                di1.StartY = di1.EndY + dDely;
                dA = dGetAngle(di1, filar);
                if (dAskEP(dR0, dA, ref di1)) {
                    B.SetElement(di1.StartX, di1.StartY, di1.EndX, di1.EndY);
                    B.SetArc(dR0, dA);
                    return true;
                }
            } else {
                if (dAskEP(dR0, dA, ref di1)) {
                    bool bNix = B.SetElement(di1.StartX, di1.StartY, di1.EndX, di1.EndY);
                    B.SetArc(dR0, dA);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Counterpart of dAskE for an arc that starts at the end of segment a. The helper leaves
        /// a's end along a's direction plus twice dR degrees. The trim is applied to a itself
        /// through dAskEP, and the arc is placed on a's trimmed end. With dR 0 the helper continues
        /// a straight, so the fallback is used.
        /// </summary>
        internal bool dAskP(double dR, WalkingLineSegment a, out CurveBaseEle B) {
            B = new ArcStairCurve();
            if (a.GetLength() < 1e-8) {
                return false;
            }

            double dDelx;
            double dDely;
            a.GetDelta(out dDelx, out dDely);
            double dW = A.StairGeometry.Angle(dDely, dDelx) * 180.0 / Math.PI + 2 * dR;
            WalkingLineSegment filar = new WalkingLineSegment(a);
            WalkingLineSegment di1 = new WalkingLineSegment();
            di1.StartX = filar.EndX;
            di1.StartY = filar.EndY;


            // Einheitsvektoren
            di1.EndX = di1.StartX + Util.Cos(dW * Math.PI / 180.0) * Util.Abs(width);
            di1.EndY = di1.StartY + Util.Sin(dW * Math.PI / 180.0) * Util.Abs(width);

            double dA = dGetAngle(filar, di1);
            double dR0 = this.GetRadius(dA);
            // Fallback: the radius becomes |width|, the helper moves to begin at its old end and
            // turn 90° from dW, and a is extended to meet it before the angle is measured again.
            if (Util.Abs(dR0) < 1e-8) {
                dR0 = Util.Abs(width);
                dDelx = Util.Cos((dW + 90) * Math.PI / 180) * dR0;
                dDely = Util.Sin((dW + 90) * Math.PI / 180) * dR0;
                di1.StartX = di1.EndX;
                di1.StartY = di1.EndY;
                di1.EndX = di1.StartX + dDelx;
                di1.EndY = di1.StartY + dDely;
                filar.EndX = di1.StartX;
                filar.EndY = di1.StartY;
                dA = dGetAngle(filar, di1);
                if (dAskEP(dR0, dA, ref filar)) {
                    B.SetElement(filar.StartX, filar.StartY, filar.EndX, filar.EndY);
                    B.SetArc(dR0, dA);
                    return true;
                }
            } else {
                if (dAskEP(dR0, dA, ref filar)) {
                    bool bNix = B.SetElement(filar.StartX, filar.StartY, filar.EndX, filar.EndY);
                    B.SetArc(dR0, dA);
                    return true;
                }
            }
            return false;
        }

        internal bool dAskL(WalkingLineSegment dw1, WalkingLineSegment dw2, out CurveBaseEle B) {
            // Arc between two segments: the turn angle sets the radius through GetRadius, then the
            // end of a segment built from dw1 is trimmed and used to place the arc. Returns false
            // when dAskEP refuses, as for a straight run.
            B = new ArcStairCurve();
            WalkingLineSegment a = new WalkingLineSegment(dw1);
            WalkingLineSegment b = new WalkingLineSegment(dw2);
            double dA = dGetAngle(a, b);       // Winkel
            double dR = GetRadius(dA);         // Radius
            if (dAskEP(dR, dA, ref a)) {
                bool l = B.SetElement(a.StartX, a.StartY, a.EndX, a.EndY);
                B.SetArc(dR, dA);
                return true;
            }
            return false;
        }

        // hier wird ein Bogen eingesetzt
        internal bool dAskLWrechts(int iRows, WalkingLineSegment dw1, WalkingLineSegment dw2) {
            // Inserts an arc at iRows only when GetRadius gives a positive value. A true result
            // then reports that a radius was found, independent of dAskBogen's own result.
            double dA = dGetAngle(dw1, dw2);       // Winkel
            double dR = this.GetRadius(dA);        // Radius
            if (dR > 0) {
                bool bNix = dAskBogen(iRows, dw1, dR, dA);
                return true;
            }
            return false;
        }

        // hier wird ein Bogen mit vorgegebenem Radius eingesetzt
        internal bool dAskBogenRadius(int iRows, double dRadius, WalkingLineSegment dw1, WalkingLineSegment dw2) {
            // Same as dAskLWrechts but with a given radius, which must exceed 1e-8.
            double dA = dGetAngle(dw1, dw2);       // Winkel
            if (dRadius > 1e-8) {
                bool bNix = dAskBogen(iRows, dw1, dRadius, dA);
                return true;
            }
            return false;
        }

        // Bogen halbieren
        internal bool snackelt(double dRadius, ArcStairCurve pArc) {
            // Keeps the second half of an arc as the only element. The collection is cleared
            // first, even when a later check returns false. The half starts at the arc's midpoint,
            // found from the centre and the point at half length, and has half the length and half
            // the angle. Its direction is the radial angle at the midpoint turned by −90° for a
            // positive radius and +90° for a negative one. The total length grows by half the arc
            // length.
            elements.Clear();
            if (Util.Abs(dRadius) < 1e-8) {
                return false;
            }
            WalkingLineSegment SCN = new WalkingLineSegment();

            double dble = 2.0 * Math.PI;
            if (Util.Abs(pArc.mRadius) < 1e-8) {
                return false;
            }
            SCN.p1.CopyValuesFrom(pArc.Center);
            if (!pArc.GetPositionXY(pArc.mLength / 2.0, ref SCN.p2)) {
                return false;
            }
            double dd;
            if (pArc.mRadius > 1e-8) // Linksbogen
            {
                dd = A.StairGeometry.Angle(SCN.EndY - SCN.StartY, SCN.EndX - SCN.StartX) - Math.PI * 0.5;
                if (Util.Abs(dd) < 1e-8) {
                    dd = 0;
                }
                if (dd < -1e-8) {
                    dd = dd + dble; // Quadrant 3, 4 -> Win >= 0  < 360
                }
            } else {
                dd = A.StairGeometry.Angle(SCN.EndY - SCN.StartY, SCN.EndX - SCN.StartX) + Math.PI * 0.5;
                if (Util.Abs(dd) < 1e-8) {
                    dd = 0;
                }
                if (dd > dble + 1e-8) {
                    dd = dd - dble; // Quadrant 1, 2 -> Win >= 0  < 360
                }
            }
            ArcStairCurve R1 = new ArcStairCurve(pArc);
            R1.mStartPointX = SCN.p2.x;
            R1.mStartPointY = SCN.p2.y;
            R1.mLength = pArc.mLength / 2;
            R1.mAngle = pArc.mAngle / 2;
            R1.mDirection = dd;
            length = length + pArc.mLength / 2;
            int a = elements.Add(R1);
            return true;
        }

        // Bogen Veraendern
        internal bool SetBowCurve(int iRows, double dHalb, ArcStairCurve pBo) {
            // Replaces element iRows with a new arc built from pBo, with length and angle halved
            // and start offset set to the current total; its start point is not changed here. The
            // total then grows by that half. dHalb is only checked to be non-zero. An invalid
            // index returns false through the catch.
            try {
                if (Util.Abs(dHalb) < 1e-8) {
                    return false;
                }
                WalkingLineSegment SCN = new WalkingLineSegment();

                if (Util.Abs(pBo.mRadius) < 1e-8) {
                    return false;
                }
                elements[iRows] = new ArcStairCurve(pBo);
                ArcStairCurve BO = (ArcStairCurve)elements[iRows];
                BO.mLength = pBo.mLength / 2.0;
                BO.mAngle = pBo.mAngle / 2.0;
                BO.mStartX = length;
                length = length + pBo.mLength / 2.0;
                return true;
            } catch {
                return false;
            }
        }

        /// <summary>
        /// Fillets the corner between dw1 and dw2 in place. Both are marked active and extended or
        /// cut to their intersection. Then dw1's end and dw2's start are pulled back by the tangent
        /// length of the radius GetRadius picks. Parallel or zero-length segments return false.
        /// When only the second trim fails, dw1 has already been changed.
        /// </summary>
        internal bool dAskWirkung(WalkingLineSegment dw1, WalkingLineSegment dw2) {
            if (dw1.GetLength() < 1e-8) {
                return false;
            }
            if (dw2.GetLength() < 1e-8) {
                return false;
            }
            dw1.Active = true;
            dw2.Active = true;
            Vector2 pt = new Vector2();
            if (dw1.IntersectLine((Line2)dw2, pt) != Line2.IntersectLineResult.Parallel) {
                dw1.EndX = dw2.StartX = pt.x;
                dw1.EndY = dw2.StartY = pt.y;

                double dA = dGetAngle(dw1, dw2);       // Winkel
                double dR = GetRadius(dA);             // Radius
                if (dAskEP(dR, dA, ref dw1)) {
                    if (dAskE(dR, dA, ref dw2)) {
                        return true;
                    }
                }


            }
            return false;
        }

        /// <summary>
        /// Same fillet with the fixed radius dR. A straight run still returns false because the
        /// radius becomes 0.
        /// </summary>
        internal bool dAskWirkung(double dR, WalkingLineSegment dw1, WalkingLineSegment dw2) {
            if (dw1.GetLength() < 1e-8) {
                return false;
            }
            if (dw2.GetLength() < 1e-8) {
                return false;
            }
            dw1.Active = true;
            dw2.Active = true;
            Vector2 pt = new Vector2();
            if (dw1.IntersectLine((Line2)dw2, pt) != Line2.IntersectLineResult.Parallel) {
                dw1.EndX = dw2.StartX = pt.x;
                dw1.EndY = dw2.StartY = pt.y;

                double dA = dGetAngle(dw1, dw2);
                double dW = GetRadius(dR, dA);
                if (dAskEP(dW, dA, ref dw1)) {
                    if (dAskE(dW, dA, ref dw2)) {
                        return true;
                    }
                }

            }
            return false;
        }

        // Pruefung der Linienliste auf zu kurze oder sich schneidende Linien
        internal static bool ckMDL(WalkingLineSegmentList MDLList) {
            // Returns true when the list has a problem: a segment shorter than 1e-8, or any two
            // segments that cross. Each pair is tested once; an empty list returns false.
            int n = MDLList.Count;
            for (int i = 0; i < n; i++) {
                if (MDLList[i].GetLength() < 1e-8) {
                    return true;
                }
                for (int j = i + 1; j < n; j++) {
                    if (i != j) {
                        if (MDLList[j].GetLength() < 1e-8) {
                            return true;
                        }
                        if (WalkingLineSegment.Crosses(MDLList[i], MDLList[j])) {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Checks that every arc meets both of its neighbours without a kink, comparing one
        /// element's end direction with the next element's start direction. The cross product of
        /// the two unit directions is the sine of the angle between them. A gap of 0.01 rad (sine
        /// about 0.01) therefore exceeds DirectionPrecision and fails, while a full reversal by π
        /// has sine 0 and passes. Joints between two lines are not checked, and a direction that
        /// cannot be evaluated fails.
        /// </summary>
        public bool AreAllArcElementsTangential() {
            Vector3 pDirVec1 = new Vector3();
            Vector3 pDirVec2 = new Vector3();
            for (int idx = 0; idx < this.Elements.Count; idx++) {
                ArcStairCurve pArcElement = this.Elements[idx] as ArcStairCurve;
                if (pArcElement != null) {
                    if (idx < this.Elements.Count - 1) {
                        CurveBaseEle pNextLine = this.Elements[idx + 1];
                        {
                            double dNextAngle = 0.0;
                            double dThisAngle = 0.0;
                            if (!pArcElement.GetDirectionAt((pArcElement.mStartX + pArcElement.GetElemLenght()), ref dNextAngle)) {
                                return false;
                            }
                            if (!pNextLine.GetDirectionAt(pNextLine.mStartX, ref dThisAngle)) {
                                return false;
                            }
                            pDirVec1.x = Util.Cos(dNextAngle);
                            pDirVec1.y = Util.Sin(dNextAngle);
                            pDirVec2.x = Util.Cos(dThisAngle);
                            pDirVec2.y = Util.Sin(dThisAngle);
                            if (Util.Abs(pDirVec1.x * pDirVec2.y - pDirVec1.y * pDirVec2.x) > DirectionPrecision) {
                                return false;
                            }
                        }
                    }
                    if (idx > 0) {
                        CurveBaseEle pPrevLine = this.Elements[idx - 1];
                        {
                            double dThisAngle = 0.0;
                            double dPrevAngle = 0.0;
                            if (!pArcElement.GetDirectionAt(pArcElement.mStartX, ref dThisAngle)) {
                                return false;
                            }
                            if (!pPrevLine.GetDirectionAt((pPrevLine.mStartX + pPrevLine.GetElemLenght()), ref dPrevAngle)) {
                                return false;
                            }
                            pDirVec1.x = Util.Cos(dThisAngle);
                            pDirVec1.y = Util.Sin(dThisAngle);
                            pDirVec2.x = Util.Cos(dPrevAngle);
                            pDirVec2.y = Util.Sin(dPrevAngle);
                            if (Util.Abs(pDirVec1.x * pDirVec2.y - pDirVec1.y * pDirVec2.x) > DirectionPrecision) {
                                return false;
                            }
                        }
                    }
                }
            }
            return true;
        }


        // Ist aktuelles Element ein Bogen
        internal bool IsArc(int I) {
            // An index beyond the end gives false; a negative index or a null collection ends in
            // the catch and also gives false.
            try {
                if (I >= elements.Count) { return false; }
                return (elements[I] is ArcStairCurve);
            } catch {
                return false;
            }
        }

        // Ist aktuelles Element eine Gerade
        internal bool IsLine(int I) {
            // Same bounds handling as IsArc, testing for a straight element.
            try {
                if (I >= elements.Count) { return false; }
                return (elements[I] is LinearStairCurve);
            } catch {
                return false;
            }
        }

        // Laenge vom aktuellen Element
        internal double dGetElemDistance(int I) {
            // Length of element I; 0 for an invalid index or a null collection.
            try {
                return elements[I].GetElemLenght();
            } catch {
                return 0;
            }
        }

        // Pruefung, ob die Elemente richtungstangential zueinander stehen
        internal bool dElemState(int A, int B) {
            // Any pair that is not two arcs passes. Two arcs pass only when their signed radii
            // cancel within 1e-8: 2 and −2 pass, 2 and 2 do not.
            try {
                if (!IsArc(A)) { return true; }
                if (!IsArc(B)) { return true; }
                return (Util.Abs(elements[A].GetSignedRadius() + elements[B].GetSignedRadius()) < 1e-8);
            } catch {
                return false;
            }
        }


        /// <summary>
        /// Replaces the step table with iRows equal steps plus one landing row. Step i sits at
        /// distance i·dLange, with going dLange and height (i+1)·dBreite. With iRows 3, dLange 280
        /// and dBreite 180, the steps sit at distances 0, 280 and 560, and the landing sits at 840
        /// with height 720. Fewer than one step returns false and leaves the table unchanged.
        /// </summary>
        internal bool dAskAnzahlung(int iRows, double dLange, double dBreite) {
            if (iRows < 1) {
                return false;
            }
            steps = new StepPointCollection();

            int i = 0;
            for (i = 0; i <= iRows; i = i + 1) {
                steps.Add(new StepPoint());
            }
            // CntSteps already counts the new table, so this loop covers the real steps and leaves
            // i equal to iRows, the landing row's index.
            for (i = 0; i < CntSteps; i = i + 1) {
                steps[i].mIsDiv = false;
                steps[i].mGoing = dLange;
                steps[i].mDistance = i * dLange;
                steps[i].Z = (i + 1) * dBreite;
                steps[i].mStepNum = i;
            }
            // Podestzeile
            steps[i].mIsDiv = true;
            steps[i].mGoing = 0.0;
            steps[i].mDistance = i * dLange;
            steps[i].Z = (i + 1) * dBreite;
            steps[i].mStepNum = i;

            return true;
        }

        /// <summary>
        /// Height Z of row iRows; 0 for an invalid index. CreatePolyPoints reads row 0 as the rise
        /// per step.
        /// </summary>
        internal double dFGetAnfZeit(int iRows) {
            try {
                return steps[iRows].Z;
            } catch {
                return 0;
            }
        }

        /// <summary>
        /// Going of row iRows; 0 when the index is invalid.
        /// </summary>
        internal double dGetEwigkeit(int iRows) {
            try {
                return steps[iRows].mGoing;
            } catch {
                return 0;
            }
        }

        /// <summary>
        /// Result of the element's GetMiddleX; 0 for an invalid index.
        /// </summary>
        internal double dGetBahnLaenge(int iRows) {
            try {
                return elements[iRows].GetMiddleX();
            } catch {
                return 0;
            }
        }

        /// <summary>
        /// Convenience overload with bTop set to true.
        /// </summary>
        internal void jaMoved(double dStart, double dMove, double dOrientY, ref Vector2 dpos, ref Vector2 dorient, ref int iRows) {
            jaMoved(dStart, dMove, dOrientY, true, ref dpos, ref dorient, ref iRows);
        }

        /// <summary>
        /// Places dpos on the curve at dStart and dorient at distance dOrientY from it, along the
        /// curve direction turned by dMove degrees plus or minus 90°. The +90° side is used only
        /// when bTop is set and the element's signed radius exceeds Precision. iRows receives the
        /// element index, or -1 when the distance is off the curve, the direction fails or anything
        /// throws. dpos and dorient must be existing objects.
        /// </summary>
        internal void jaMoved(double dStart, double dMove, double dOrientY, bool bTop, ref Vector2 dpos, ref Vector2 dorient, ref int iRows) {
            try {
                iRows = GetPointsXY(dStart, ref dpos);
                if (iRows < 0) { return; }
                double dRef = 0;
                if (!elements[iRows].GetDirectionAt(dStart, ref dRef)) {
                    iRows = -1;
                    return;
                }

                if (bTop && elements[iRows].GetSignedRadius() > Precision) {
                    dRef = dRef + dMove * Math.PI / 180 + Math.PI * 0.5;
                } else {
                    dRef = dRef + dMove * Math.PI / 180 - Math.PI * 0.5;
                }
                dorient.x = dpos.x + dOrientY * Util.Cos(dRef);
                dorient.y = dpos.y + dOrientY * Util.Sin(dRef);

            } catch {
                iRows = -1;
            }
        }

        // Element zu zwei Punkten suchen, sonst das Element mit dem naechsten Endpunkt
        internal int GetEleBeiPos(Vector2 p1, Vector2 p2, ref double dDist, ref Vector2 px, double dDistTol) {
            // Picks the element that the line through p1 and p2 meets closest to p1, and reports
            // the curve position in dDist and the point in px. Elements the line does not meet
            // still compete through the distance of their start and end points to p1. With no
            // elements, returns -1 and leaves dDist and px unchanged.
            try {
                int iRows = -1;
                int iNearest = -1;
                double dPos = 0;
                double dCutDist = 0;
                double dMinCutDist = 1e99;
                double dNearestPos = 0;
                double dMinEndDist = 1e99;
                Vector2 pCut = new Vector2();
                Vector2 pNearest = new Vector2();
                Vector2 pStart = new Vector2();
                Vector2 pEnd = new Vector2();
                for (int i = 0; i < elements.Count; i++) {
                    CurveBaseEle ele = elements[i];
                    if (ele.FindLineIntersection(p1, p2, ref dPos, ref pCut, dDistTol)) {
                        dCutDist = p1.GetDistanceTo(pCut);
                        if (dCutDist < dMinCutDist) {
                            iRows = i;
                            dDist = dPos;
                            dMinCutDist = dCutDist;
                            px.CopyValuesFrom(pCut);
                        }
                    } else {
                        bool bStart = ele.GetPositionXY(ele.StartX, ref pStart);
                        bool bEnd = ele.GetPositionXY(ele.EndX, ref pEnd);
                        double dStartDist = pStart.GetDistanceTo(p1);
                        if (dStartDist < dMinEndDist) {
                            iNearest = i;
                            dNearestPos = ele.StartX;
                            dMinEndDist = dStartDist;
                            pNearest.CopyValuesFrom(pStart);
                        }
                        double dEndDist = pEnd.GetDistanceTo(p1);
                        if (dEndDist < dMinEndDist) {
                            iNearest = i;
                            dNearestPos = ele.EndX;
                            dMinEndDist = dEndDist;
                            pNearest.CopyValuesFrom(pEnd);
                        }
                    }
                }
                if (iNearest >= 0) {
                    // The nearest end point replaces the cut when no cut was found, or when the
                    // cut element is at least two indices away (the 1.99 test on an integer
                    // difference) and the end point is closer. A cut on element 0 at distance 5
                    // from p1 loses to element 3's end at distance 1, but would be kept against
                    // element 1's end.
                    if ((iRows < 0 || Util.Abs(iRows - iNearest) > 1.99) && dMinEndDist < dMinCutDist) {
                        dDist = dNearestPos;
                        iRows = iNearest;
                        px.CopyValuesFrom(pNearest);
                    }
                }
                return iRows;
            } catch {
                return -1;
            }
        }

        internal int GetStepCount() {
            return CntSteps;
        }

        /// <summary>
        /// Step row by index; null when the index is out of range.
        /// </summary>
        internal StepPoint GetStep(int iRows) {
            try {
                return steps[iRows];
            } catch {
                return null;
            }
        }

        #region Berechnen von Poly Linien

        /// <summary>
        /// Uses a minimum going of 0, so no joint gets the short-step height adjustment.
        /// </summary>
        private bool CreatePolyPoints(double dOffset, double dEndExtension) {
            return CreatePolyPoints(0.0, dOffset, dEndExtension);
        }

        // Pruefung, ob zwei Linien nicht parallel sind
        private static bool AreNotParallel(WalkingLineSegment line1, WalkingLineSegment line2, double dTol) {
            // Directions are normalized, so the cross product is the sine of the angle; false
            // means parallel within dTol.
            Vector2 dir1 = line1.p2 - line1.p1;
            Vector2 dir2 = line2.p2 - line2.p1;
            double dLen = dir1.Normalize();
            dir2.Normalize();
            if (Util.Abs(dir1.CrossProduct(dir2)) < dTol) {
                return false;
            }
            return true;
        }

        // Stufenlinien parallel versetzen und daraus die Polygonpunkte bilden
        internal bool CreatePolyPoints(double dMinGoing, double dOffset, double dEndExtension) {
            // Builds the offset profile polygon of the flight, in the distance-height plane, into
            // points. Each step with a going over 1.0 becomes a sloped line that rises by the
            // height of row 0. Joints are matched, each line is offset by dOffset, corners come
            // from intersecting neighbouring offset lines, and the last point is extended by
            // dEndExtension. Returns false when no step qualifies, a corner cannot be formed, or
            // anything throws.
            try {
                int i = 0;
                int iCount = 0;
                int iSteps = CntSteps;
                // Two slots beyond the step count; slots that stay unused keep the 1e99 marker.
                points = new Vector2[iSteps + 2];
                for (i = 0; i < points.Length; i++) {
                    points[i] = new Vector2();
                    points[i].x = points[i].y = 1e99;
                }
                WalkingLineSegment[] stepLines = new WalkingLineSegment[iSteps + 2];
                WalkingLineSegment[] offsetLines = new WalkingLineSegment[iSteps + 2];
                for (i = 0; i < stepLines.Length; i++) {
                    stepLines[i] = new WalkingLineSegment();
                    offsetLines[i] = new WalkingLineSegment();
                }
                double[] heights = new double[iSteps + 2];
                double dStart = 0.0;
                double dEnd = 0.0;
                double dFirstX = 0.0;
                double dFirstY = 0.0;
                double dFirstGoing = 0.0;
                double dRise = this.dFGetAnfZeit(0);
                iCount = 0;
                double dDelta, dx, dy, dLen;
                Vector2 pCut;
                double dLineOffset;
                int iPrev, iLast;
                for (i = 0; i < iSteps; i++) {
                    StepPoint step = GetStep(i);
                    if (step != null) {
                        dStart = step.mDistance;
                        dEnd = step.mDistance + step.mGoing;
                        // Steps with a going of 1.0 or less are left out, and their index is not
                        // reused, so each later line's heights still follow its own step number.
                        if (dEnd - dStart > 1.0) {
                            stepLines[iCount].p1.x = dStart;
                            stepLines[iCount].p1.y = i * dRise;
                            if (iCount == 0) {
                                dFirstX = stepLines[0].p1.x;
                                dFirstY = stepLines[0].p1.y;
                                // p2 of the first line is still unset here, so the going is
                                // taken from dEnd.
                                dFirstGoing = dEnd - dFirstX;
                            }
                            stepLines[iCount].p2.x = dEnd;
                            stepLines[iCount].p2.y = (i + 1) * dRise;
                            iCount++;
                        }
                    }
                }
                if (iCount < 1) {
                    return false;
                }
                pCut = new Vector2();
                offsetLines[0].p1.x = stepLines[0].p1.x;
                offsetLines[0].p1.y = stepLines[0].p1.y;
                for (i = 0; i < iCount; i++) {
                    if (i < iCount - 1) {
                        // When either going at a joint is shorter than dMinGoing, the joint is
                        // raised by half the height of the lines' intersection above line i's
                        // start. That half is kept in heights for the offset below.
                        if (stepLines[i].p2.x - stepLines[i].p1.x < dMinGoing - 1e-8 || stepLines[i + 1].p2.x - stepLines[i + 1].p1.x < dMinGoing - 1e-8) {
                            if (stepLines[i].IntersectLine((Line2)stepLines[i + 1], pCut) != Line2.IntersectLineResult.Parallel) {
                                dDelta = pCut.y - stepLines[i].p1.y;
                                offsetLines[i].p2.x = offsetLines[i + 1].p1.x = stepLines[i].p2.x;
                                offsetLines[i].p2.y = offsetLines[i + 1].p1.y = stepLines[i].p2.y + dDelta / 2.0;
                                heights[i] = 0.5 * dDelta;
                            }
                        } else {
                            // Otherwise the joint is the end of line i, and the next offset line
                            // starts there.
                            offsetLines[i].p2.x = offsetLines[i + 1].p1.x = stepLines[i].p2.x;
                            offsetLines[i].p2.y = offsetLines[i + 1].p1.y = stepLines[i].p2.y;
                            heights[i] = 0.0;
                        }
                    } else {
                        offsetLines[i].p2.x = stepLines[i].p2.x;
                        offsetLines[i].p2.y = stepLines[i].p2.y;
                        heights[i] = 0.0;
                    }
                }
                dLineOffset = 0.0;
                for (i = 0; i < iCount; i++) {
                    if (Util.Abs(heights[i]) > 1e-8) {
                        dx = offsetLines[i].p2.x - offsetLines[i].p1.x;
                        dy = offsetLines[i].p2.y - offsetLines[i].p1.y;
                        dLen = Util.Sqrt(dx * dx + dy * dy);
                        if (dLen > 1e-8) {
                            // A raised joint enlarges the offset by its height times the line's
                            // horizontal share dx/dLen.
                            dLineOffset = dOffset + heights[i] * (dx / dLen);
                        } else {
                            dLineOffset = dOffset;
                        }
                    } else {
                        dLineOffset = dOffset;
                    }
                    bool bNix = A.StairGeometry.TryOffsetSegment(offsetLines[i], dLineOffset, ref offsetLines[i]);
                }
                // The first vertex is where the first offset line crosses the vertical at the
                // first step's start, so the polygon begins exactly at that distance even after
                // offsetting.
                if (offsetLines[0].IntersectLine(new Line2(dFirstX, dFirstY, dFirstX, dFirstY + 100.0), pCut) != Line2.IntersectLineResult.Parallel) {
                    points[0].x = pCut.x;
                    points[0].y = pCut.y;
                    points[1].x = pCut.x + dFirstGoing;
                    points[1].y = pCut.y + dRise;
                } else {
                    // Logs an error and gives up when the first offset line is vertical and cannot
                    // cross that vertical.
                    CyUtil.Logging.Log(this, A.PP.L(52460), CyUtil.LoggingType.Error);
                    return false;
                }
                iLast = iCount;
                i = 1;
                iCount = 1;
                for (; i < iLast; i++) {
                    iPrev = i - 1;
                    // Zero-length offset lines add no vertex and are passed over.
                    if (!(offsetLines[iPrev].p1.GetDistanceTo(offsetLines[iPrev].p2) < 1e-8)) {
                        dDelta = A.StairGeometry.TurnSine(offsetLines[iPrev].p1, offsetLines[iPrev].p2, offsetLines[i].p2);
                        // A turn below DirectionPrecision counts as straight and takes the next
                        // line's start; a real turn takes the intersection of the two lines.
                        if (Util.Abs(dDelta) > DirectionPrecision) {
                            if (offsetLines[iPrev].IntersectLine((Line2)offsetLines[i], pCut) == Line2.IntersectLineResult.Parallel) {
                                // IntersectLine may report parallel for nearly parallel lines. If
                                // the directions still differ, the next line's start is used;
                                // truly parallel lines abort with an error.
                                if (AreNotParallel(offsetLines[iPrev], offsetLines[i], 1e-8)) {
                                    points[iCount].x = offsetLines[i].p1.x;
                                    points[iCount].y = offsetLines[i].p1.y;
                                } else {
                                    CyUtil.Logging.Log(this, A.PP.L(52460), CyUtil.LoggingType.Error);
                                    return false;
                                }
                            } else {
                                points[iCount].x = pCut.x;
                                points[iCount].y = pCut.y;
                            }
                        } else {
                            points[iCount].x = offsetLines[i].p1.x;
                            points[iCount].y = offsetLines[i].p1.y;
                        }
                        iCount++;
                    }
                }
                // The last point is the end of the last offset line. It
                // is pushed by dEndExtension along the direction of the last segment.
                points[iCount].x = offsetLines[iLast - 1].p2.x;
                points[iCount].y = offsetLines[iLast - 1].p2.y;
                if (dEndExtension > 1e-8) {
                    dx = points[iCount].x - points[iCount - 1].x;
                    dy = points[iCount].y - points[iCount - 1].y;
                    dLen = Util.Sqrt(dx * dx + dy * dy);
                    // The extension is skipped when the last two vertices coincide, since no
                    // direction can be formed.
                    if (dLen > 1e-8) {
                        double dDirX = dx / dLen;
                        double dDirY = dy / dLen;
                        points[iCount].x += dEndExtension * dDirX;
                        points[iCount].y += dEndExtension * dDirY;
                    }
                }
                // Counts the vertices written, which is the range GetPolyHeight reads.
                pointCount = iCount + 1;
                stepLines = null;
                offsetLines = null;
                heights = null;
                return true;
            } catch {
                return false;
            }
        }

        // Hoehe des Polygons an der Stelle x
        internal double GetPolyHeight(double dX) {
            // Height of the polygon at distance dX: the first segment that a vertical line through
            // dX crosses within 1e-8 gives the y value. Segments touching an unset vertex are
            // skipped. Returns 0 when no segment matches, including before CreatePolyPoints has
            // run.
            int i;
            double dRet = 0.0;
            Line2 vertical = new Line2(dX, 0.0, dX, 100.0);
            Vector2 pCut = new Vector2();
            for (i = 1; i < pointCount; i++) {
                if (!(points[i - 1].x > 1e29) && !(points[i].x > 1e29)) {
                    Line2 segment = new Line2(points[i - 1].x, points[i - 1].y, points[i].x, points[i].y);
                    if (segment.IntersectLine(vertical, pCut) != Line2.IntersectLineResult.Parallel && A.StairGeometry.IsOnSegment(pCut, segment, 1e-8)) {
                        dRet = pCut.y;
                        break;
                    }
                }
            }
            return dRet;
        }

        // Element und Position zu einem Punkt suchen
        internal int GetElePos(double dX, double dY, ref double dPos) {
            // The first element whose GetDistanceXY finds the point within DirectionPrecision
            // writes the position along the curve, and its index is returned. No match or any
            // exception gives -1.
            try {
                int iRows = -1;
                double dElePos = 0.0;
                double dTol = DirectionPrecision;
                for (int i = 0; i < elements.Count; i++) {
                    if (elements[i].GetDistanceXY(dX, dY, dTol, ref dElePos)) {
                        dPos = dElePos;
                        return i;
                    }
                }
                return iRows;
            } catch {
                return -1;
            }
        }

        /// <summary>
        /// Looks the point up on first, then on second, and reads the height from that curve's
        /// polygon at the found distance; 0 when neither curve holds the point.
        /// </summary>
        internal static double GetPolyHeight(double dX, double dY, StairCurve first, StairCurve second) {
            double dRet = 0.0;
            double dPos = 0.0;
            if (first.GetElePos(dX, dY, ref dPos) >= 0) {
                dRet = first.GetPolyHeight(dPos);
                return dRet;
            }
            if (second.GetElePos(dX, dY, ref dPos) >= 0) {
                dRet = second.GetPolyHeight(dPos);
                return dRet;
            }
            return dRet;
        }

        // Radius auf knapp die halbe Linienlaenge begrenzen
        internal static double LimitRadius(double dRadius, WalkingLineSegment line1, WalkingLineSegment line2) {
            double dLen1 = line1.Length * 0.49;
            double dLen2 = line2.Length * 0.49;
            double dMin = Util.Min(dLen1, dLen2);
            if (dRadius < dMin) {
                return dRadius;
            }
            return dMin;
        }

        // Radius des Bogens, der beide Linien an ihren Enden tangiert
        internal static double GetTangentRadius(WalkingLineSegment line1, WalkingLineSegment line2) {
            // Intersects the left normals raised at line1's end and line2's start; the cut is the
            // centre, accepted only when it is equally far from both feet within 1e-8. Example:
            // line1 (0,0)-(1,0) and line2 (2,1)-(2,2) have normals x = 1 and y = 1, which meet at
            // (1,1), 1 away from each foot, so the radius is 1. Zero-length lines, parallel
            // normals or unequal distances give 0.
            if (line1.GetLength() < 1e-8) {
                return 0.0;
            }
            if (line2.GetLength() < 1e-8) {
                return 0.0;
            }
            double dx = 0.0;
            double dy = 0.0;
            double dDelX = 0.0;
            double dDelY = 0.0;
            double dRadius = 0.0;
            WalkingLineSegment normal1 = new WalkingLineSegment();
            WalkingLineSegment normal2 = new WalkingLineSegment();
            normal1.StartX = line1.EndX;
            normal1.StartY = line1.EndY;
            dx = (line1.EndX - line1.StartX) / line1.Length;
            dy = (line1.EndY - line1.StartY) / line1.Length;
            normal1.EndX = normal1.StartX - 100.0 * dy;
            normal1.EndY = normal1.StartY + 100.0 * dx;
            normal2.StartX = line2.StartX;
            normal2.StartY = line2.StartY;
            dx = (line2.EndX - line2.StartX) / line2.GetLength();
            dy = (line2.EndY - line2.StartY) / line2.GetLength();
            normal2.EndX = normal2.StartX - 100.0 * dy;
            normal2.EndY = normal2.StartY + 100.0 * dx;
            Vector2 pCut = new Vector2();
            if (normal1.IntersectLine((Line2)normal2, pCut) != Line2.IntersectLineResult.Parallel) {
                dDelX = normal1.StartX - pCut.x;
                dDelY = normal1.StartY - pCut.y;
                double dDist1 = Util.Sqrt(dDelX * dDelX + dDelY * dDelY);
                dDelX = normal2.StartX - pCut.x;
                dDelY = normal2.StartY - pCut.y;
                double dDist2 = Util.Sqrt(dDelX * dDelX + dDelY * dDelY);
                if (Util.Abs(dDist1 - dDist2) > 1e-8) {
                    return 0.0;
                }
                dRadius = dDist1;
            }
            return dRadius;
        }

        // Stufe zur Distanz suchen
        private int GetStepIndex(double dDistance) {
            // Returns the first real step whose range, from its distance to distance plus going
            // and widened by 1e-8 on both sides, holds dDistance; the landing row is never
            // matched. At a shared boundary the earlier step wins. Returns -1 otherwise.
            try {
                for (int i = 0; i < CntSteps; i++) {
                    StepPoint step = GetStep(i);
                    if (!(dDistance > step.mDistance + step.mGoing + 1e-8)) {
                        if (dDistance > step.mDistance - 1e-8) {
                            return i;
                        }
                    }
                }
                return -1;
            } catch {
                return -1;
            }
        }

        /// <summary>
        /// Overwrites one polygon vertex; an invalid index or a null array is ignored without any
        /// signal.
        /// </summary>
        internal void SetPoint(int index, double dX, double dY) {
            try {
                points[index].x = dX;
                points[index].y = dY;
            } catch {
            }
        }
        #endregion
    }
}
