/*
 * Builds polylines by repeating a template of relative steps: either along a straight line of a
 * given length, or as a wave fitted under a second line. It also stores that template as
 * serializable, cloneable dialog data. Each template entry is added to the previous point after
 * multiplying by 0.01, and the mirror flag negates the Y steps. CreateLinePoints(double) walks the
 * template until X passes the length and clips the last segment; CalculateScale calls it with
 * length 1 and rescales the stored template to a requested height. The two-line CreateLinePoints
 * moves the second line into a frame built from the first, fits shrinking template copies under
 * it, and cuts them at the length through DoFillLine.
 */
using System;
using System.Windows;
using System.Drawing;
using System.Runtime.Serialization;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyGUI.Drawing
{
    /// <summary>
    ///  deviation linie 
    /// </summary>
    [Serializable()]
    public class GDIDeviationLineStyle:CyDialogData,ICloneable
    {
        /// <summary>
        /// Template steps: the generators add each point times 0.01 to the previous point, so
        /// entries are relative moves, not absolute coordinates.
        /// </summary>
        BaseList<PointF> deviations = new BaseList<PointF>();
        /// <summary>
        /// When true, CreateLinePoints(double) subtracts the Y steps instead of adding them;
        /// CalculateScale sets it from the sign of the requested height.
        /// </summary>
        bool mirrow;
        /// <summary>
        /// default
        /// </summary>
        public GDIDeviationLineStyle()
        {

        }

        /// <summary>
        /// copy construct
        /// </summary>
        /// <param name="source">copy source object</param>
        public GDIDeviationLineStyle(GDIDeviationLineStyle source)
            : base(source)
        {
            // The base constructor copies base data first; CopyValuesTo then fills the deviation
            // list and mirror flag of this instance.
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// deserialize
        /// </summary>
        /// <param name="info">serialize info</param>
        /// <param name="context">serialize context</param>
        protected GDIDeviationLineStyle(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            deviations = (BaseList<PointF>)(info.GetValue("deviations", typeof(BaseList<PointF>)));
            // A missing or unreadable mirrow entry leaves the flag false, so data lacking that
            // entry still deserializes.
            try
            {
                mirrow = (bool)(info.GetValue("mirrow", typeof(bool)));
            }
                catch
            {
                mirrow = false;
            }
        }

        /// <summary>
        /// Writes the same two keys the deserialization constructor reads, after the base data.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("deviations", deviations);
            info.AddValue("mirrow", mirrow);
        }

        /// <summary>
        /// clone object
        /// </summary>
        /// <returns>cloned object</returns>
        public override object Clone()
        {
            return new GDIDeviationLineStyle(this);
        }
        private static void DoCopyValues(GDIDeviationLineStyle source, GDIDeviationLineStyle dest)
        {
            // A new list object is built from the source list instead of assigning the same
            // reference; PointF is a struct, so the points are values.
            dest.deviations = new BaseList<PointF>(source.deviations);
            dest.mirrow = source.mirrow;
        }

        /// <summary>
        /// copy to dest object
        /// </summary>
        /// <param name="destination">dest object</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            // Null throws, copying onto itself does nothing, and a destination of any other
            // CyDialogData type throws an argument exception.
            if (destination == null)
                throw new BaseArgumentNullException("destination");

            if(destination == this)
                return;

            GDIDeviationLineStyle dest = destination as GDIDeviationLineStyle;
            if (dest == null)
                throw new BaseArgumentException("wrong object is provided as dest", "destination");

            DoCopyValues(this, dest);
        }
      /// <summary>
      /// get/set deviations
      /// </summary>
        public BaseList<PointF> Deviations
        {
            get { return deviations; }
            // The setter stores the given list reference as is, so later changes to that list
            // change this template.
            set { deviations=value; }
        }

        public bool Mirrow
        {
            get { return mirrow; }
            set { mirrow = value; }
        }
        /// <summary>
        /// create line points
        /// </summary>
        /// <param name="dLineLen">line length</param>
        /// <returns>line points</returns>
        public BaseList<PointF> CreateLinePoints(double dLineLen)
        {
            // Any exception is logged and turned into an empty list, so callers must handle an
            // empty result.
            try
            {
                BaseList<PointF> list = new BaseList<PointF>();
                PointF[] line = new PointF[2];
                line[0] = new PointF(0, 0);
                line[1] = new PointF((float)(dLineLen), 0);

                // The walk starts at the origin, and each step is taken from the last point in the
                // list. For example, template (50,10),(50,-10) with length 1 gives (0.5,0.1) and
                // (1,0); a second pass adds (1.5,0.1) and stops because X passed 1.
                list.Add(line[0]);
                float fx = 0;
                
                // The template repeats as often as needed; a negative length skips the loop and
                // returns only the origin.
                while (fx <= line[1].X)
                {
                    float fxPrev = fx;
                    // Both branches do the same walk except for the sign of the Y step, and each
                    // stops as soon as a point passes the length, so at most one point lies beyond
                    // it.
                    if (!mirrow)
                    foreach(PointF p in deviations)
                    {
                        PointF newPoint = new PointF(list[list.Count - 1].X + p.X * 0.01f, list[list.Count - 1].Y + p.Y * 0.01f);
                        list.Add(newPoint);
                        fx = newPoint.X;
                        if (fx > line[1].X) break;
                    }
                    else
                    foreach (PointF p in deviations)
                    {
                        PointF newPoint = new PointF(list[list.Count-1].X+p.X*0.01f,list[list.Count-1].Y-p.Y*0.01f);
                        list.Add(newPoint);
                        fx = newPoint.X;
                        if (fx > line[1].X) break;
                    }
                    // Stops when a full pass did not move X forward, such as an empty template or
                    // a pass whose X steps sum to zero or less, which would otherwise loop
                    // forever.
                    if (fx <= fxPrev) break;
                }

                // Clips the last segment at X = dLineLen, keeping its slope. For example,
                // previous point (0.8,0) and last point (1.2,0) with length 1 give (1,0).
                if (list.Count > 1)
                {
                    PointF lastPoint = list[list.Count - 1];
                    PointF prevLastPoint = list[list.Count - 2];
                    Vector2 frv = new Vector2(prevLastPoint.X, prevLastPoint.Y);

                    Vector2 vend = new Vector2(lastPoint.X, lastPoint.Y) - frv;
                    // A last segment that does not move right is left unclipped, which also avoids
                    // dividing by zero. In the two-pass example, the segment from (1,0) to
                    // (1.5,0.1) clips to (1,0), so that point appears twice.
                    if (vend.x > 0)
                    {
                        double fxx = (dLineLen - frv.x) / vend.x;
                        Vector2 endpoint= frv+vend * fxx;
                        list[list.Count - 1] = new PointF((float)endpoint.x, (float)endpoint.y);
                    }

                }
                return list;
            }
            catch (Exception e)
            {
                // Only the stack trace is logged, not the exception message.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return new BaseList<PointF>();

            }
        }
        /// <summary>
        /// get box of template
        /// </summary>
        /// <param name="minX">minX</param>
        /// <param name="minY">minY</param>
        /// <param name="maxX">maxX</param>
        /// <param name="maxY">maxY</param>
        public void TemplateGetBox(out float minX, out float minY, out float maxX, out float maxY)
        {
            // Box of the raw relative steps, not of a generated line. An empty template leaves the
            // mins at float.MaxValue and the maxes at float.MinValue.
            minX = float.MaxValue;
            maxX = float.MinValue;
            minY = float.MaxValue;
            maxY = float.MinValue;

            foreach (PointF p in deviations)
            {
                minX = Math.Min(minX, p.X);
                maxX = Math.Max(maxX, p.X);

                minY = Math.Min(minY, p.Y);
                maxY = Math.Max(maxY, p.Y);
            }

        }

        /// <summary>
        /// Same box computation as TemplateGetBox for any list; the two-line generator uses it on
        /// accumulated point lists.
        /// </summary>
        private static void DoGetPointListBox(out float minX, out float minY, out float maxX, out float maxY, BaseList<PointF> list)
        {
            minX = float.MaxValue;
            maxX = float.MinValue;
            minY = float.MaxValue;
            maxY = float.MinValue;

            foreach (PointF p in list)
            {
                minX = Math.Min(minX, p.X);
                maxX = Math.Max(maxX, p.X);

                minY = Math.Min(minY, p.Y);
                maxY = Math.Max(maxY, p.Y);
            }

        }
          /// <summary>
        /// get template size
        /// </summary>
        /// <returns>template size</returns>
        public PointF TemplateGetSize()
        {
            float minx, maxx, miny, maxy;
            TemplateGetBox(out minx, out miny, out maxx, out maxy);
            // With an empty template both components become negative infinity, since
            // float.MinValue minus float.MaxValue overflows.
            return new PointF(maxx - minx, maxy - miny);
        }

        private static PointF DoGetPointListSize(BaseList<PointF> list)
        {
            float minx, maxx, miny, maxy;
            DoGetPointListBox(out minx, out miny, out maxx, out maxy,list);
            return new PointF(maxx - minx, maxy - miny);
        }

        /// <summary>
        /// clone template and scale
        /// </summary>
        /// <param name="scaleX">x scale</param>
        /// <param name="scaleY">y scale</param>
        public BaseList<PointF> TemplateCloneAndScale(float scaleX, float scaleY)
        {
            // Returns a scaled copy; the stored template is unchanged.
            BaseList<PointF> list = new BaseList<PointF>();
            foreach (PointF p in deviations)
            {
                list.Add(new PointF(p.X * scaleX, p.Y * scaleY));
            }
            return list;
        }
        /// <summary>
        /// Scaling is about the origin, so a list starting at (0,0) keeps that start and grows or
        /// shrinks toward it.
        /// </summary>
        private static BaseList<PointF> DoScalePointList(float scaleX, float scaleY, BaseList<PointF> _deviations)
        {
            BaseList<PointF> list = new BaseList<PointF>();
            foreach (PointF p in _deviations)
            {
                list.Add(new PointF(p.X * scaleX, p.Y * scaleY));
            }
            return list;
        }
        /// <summary>
        /// Shifts every point by (dx, dy); used to place a scaled template copy at its start X.
        /// </summary>
        private static BaseList<PointF> DoMoveDeviations(float dx,float dy, BaseList<PointF> _deviations)
        {
            BaseList<PointF> list = new BaseList<PointF>();
            foreach (PointF p in _deviations)
            {
                list.Add(new PointF(p.X + dx, p.Y + dy));
            }
            return list;
        }

        /// <summary>
        /// create line points for 2 lines
        /// </summary>
        /// <param name="line1">line 1</param>
        /// <param name="line2">line 2</param>
        /// <returns>new point list</returns>
        public BaseList<PointF> CreateLinePoints(Line2 line1, Line2 line2)
        {
            try
            {
                // The length of line1 is the default cut length; it is replaced below when line2
                // reaches the axis or ends farther out.
                double dLength = line1.Length;

                //uskladime smer useci s x osou, kdyby je secna proti s

                int trys = 0;
                Vector2 p1, p2;
                double dh, tg, ddd;
                bool mirr;
                while (true)
                {
                    double dCos = (line1.p2.x - line1.p1.x);
                    double dAngle = Math.Atan2(line1.p2.y - line1.p1.y, dCos);

                    // Moves line1.p1 to the origin and rotates by line1's Atan2 angle; every later
                    // step treats line1 as the X axis from 0, with line2 expressed in that frame.
                    Matrix34 mat = Matrix34.Translation(-line1.p1.x, -line1.p1.y, 0) * Matrix34.RotationZ(dAngle);
                    p1 = mat.MultPointUV(line2.p1.x, line2.p1.y,0);
                    p2 = mat.MultPointUV(line2.p2.x, line2.p2.y, 0);

                    // Endpoints are ordered by X so the slope and the extension to x = 0 run left
                    // to right.
                    if (p2.x < p1.x)
                    {
                        Vector2 tmp = p1;
                        p1 = p2;
                        p2 = tmp;
                    }


                    // A vertical line2 in this frame gives dh = 0 and an infinite or NaN slope,
                    // since double division does not throw.
                    dh = p2.x - p1.x;
                    tg = (p2.y - p1.y)/dh;

                    ddd = p1.x;
                    
                    // Extends line2 to x = 0, so p1.y becomes its height above line1's start. For
                    // example, p1 (2,3) and p2 (4,2) give tg = -0.5 and p1 becomes (0,4).
                    p1.x = 0;
                    p1.y = p1.y - ddd*tg;


                    // Both ends on the axis means line2 lies on line1, leaving no room for the
                    // wave.
                    if (Math.Abs(p1.y) < 0.00001)
                    {
                        if (Math.Abs(p2.y) < 0.00001)
                        {
                            return new BaseList<PointF>();
                        }
                    }

                    // Line2 starts below and ends above the axis, so the wave can only run to the
                    // crossing: the cut length becomes that X and p2 moves onto the axis there.
                    if (p1.y < -0.00001)
                    {
                        if (p2.y > 0.00001)
                        {
                            dLength = Math.Abs(p1.y/tg);
                            // A crossing at the start leaves nothing to draw, so the result is
                            // empty.
                            if (dLength < 0.00001) 
                            {
                                return new BaseList<PointF>();
                            }
                            else
                            {
                                p2.x = dLength;
                                p2.y = 0;
                            }

                        }
                    }
                    else
                    {
                        // Mirror case of the one above; for example, p1.y = 4 and tg = -2 put the
                        // crossing and the cut length at 2.
                        if (p1.y > 0.00001)
                        {
                            if (p2.y < -0.00001)
                            {
                                dLength = Math.Abs(p1.y/tg);
                                if (dLength < 0.00001)
                                {
                                    return new BaseList<PointF>();
                                }
                                else
                                {
                                    p2.x = dLength;
                                    p2.y = 0;
                                }
                            }
                        }
                    }




                    // A line2 starting below the axis is flipped above it, and DoFillLine uses
                    // this flag to negate the output Y back.
                    mirr = false;
                    if (p1.y < -0.00001)
                    {
                        mirr = true;
                    }

                    if (mirr)
                    {
                        p1.y *= -1;

                        p2.y *= -1;

                    }

                    // A line2 passing through line1's start has zero height there, so line1 is
                    // reversed once and the whole setup retried; a second failure returns empty.
                    if (Math.Abs(p1.y) < 0.00001)
                    {

                        if (trys > 0)
                        {
                            return new BaseList<PointF>();
                        }
                        trys++;
                        Vector2 v = line1.p2;
                        line1.p2 = line1.p1;
                        line1.p1 = v;
                        continue;
                    }
                    break;
                }

                // A line2 reaching past line1's end extends the cut length to its end X.
                if (p2.x > dLength) dLength = p2.x;

                Line2 transformedLine = new Line2(p1,p2);
                dh = p2.x - p1.x;
                tg = (p2.y - p1.y)/dh;
                // Slopes steeper than 2 in this frame are rejected with an empty list.
                if (Math.Abs(tg) > 2) return new BaseList<PointF>();

                ddd = -transformedLine.p1.x;

                // With p1.x set to 0 above, ddd is zero and ddyyt is line2's height at x = 0, the
                // height the first template pass must fit.
                double ddyyt = transformedLine.p1.y + ddd * tg;



                // One pass of the template as absolute points from the origin, with the same 0.01
                // step factor as CreateLinePoints(double) and no mirroring.
                BaseList<PointF> working = new BaseList<PointF>();
                working.Add(new PointF(0, 0));
                float fx1 = 0;
                float fy1 = 0;
                foreach (PointF p in deviations)
                {

                    fx1 += p.X * 0.01f;
                    fy1 += p.Y * 0.01f;
                    working.Add(new PointF(fx1, fy1));
                }

                PointF max = DoGetPointListSize(working);

                // Scales the pass so its Y extent equals the starting height; a template 0.5 tall
                // with ddyyt 2 gives a factor of 4. A zero or negative factor returns empty.
                float scale = (float)ddyyt / max.Y;
                if (scale < 0.00001) return new BaseList<PointF>() ;
                BaseList<PointF> scaledPoints = DoScalePointList(scale, scale, working);

                // Either way working ends up equal to scaledPoints within the 1e-6 tolerance, so
                // later copies scale from the height-fitted pass.
                if (Math.Abs(Math.Abs(scale) - 1.0) > 0.000001)
                {
                    working = scaledPoints = DoScalePointList(scale, scale, working);
                }
               

                float ftg = (float)tg;
                float xoffset = (float)transformedLine.p1.x;
                float yoffset = (float)transformedLine.p1.y;
               float  minX, minY, maxX, maxY;

               DoGetPointListBox(out minX, out minY, out maxX, out maxY, scaledPoints);

               // Height and width of the fitted pass, kept as the reference for the later copies.
               float lastMax = maxY;
               float lastMaxX = maxX;

               // Starts at float.MinValue so the fitting loop runs at least once; it ends after 10
               // rounds or when the tracked gap is within 0.0001.
               float currMax = float.MinValue;
               float fDynOffset = (float)ddyyt;


               for (int i = 0; Math.Abs(currMax) > 0.0001f && i < 10; i++)
               {
                   float fPositiveMaxDelta = 0;
                   float fNegativeMaxDelta = float.MinValue;
                   foreach (PointF p in scaledPoints)
                   {
                       float dx = p.X - xoffset;
                       // dy is line2's height at the point's X, so delta is how far the point lies
                       // above (positive) or below (negative) line2.
                       float dy = yoffset + dx * ftg;

                       float delta = p.Y-dy;
                        if (delta > 0)
                       {
                           fPositiveMaxDelta = Math.Max(fPositiveMaxDelta, delta);
                       }
                       if (delta < 0)
                       {
                           // Taking the max over negative deltas keeps the one closest to zero,
                           // the smallest gap below line2.
                           fNegativeMaxDelta = Math.Max(fNegativeMaxDelta, delta);
                       }
                    }

                   currMax = fPositiveMaxDelta;
                   if (Math.Abs(fPositiveMaxDelta) > 0.0001)
                   {
                       // Shrinks the pass about the origin when any point pokes above line2; for
                       // example, fDynOffset 2 and overshoot 0.5 give a factor of 0.75. fDynOffset
                       // then tracks the new top.
                       scale = (fDynOffset - fPositiveMaxDelta) / fDynOffset;
                       scaledPoints = DoScalePointList(scale, scale, scaledPoints);
                       DoGetPointListBox(out minX, out minY, out maxX, out maxY, scaledPoints);
                       fDynOffset = maxY;
                   } 
                   else if (fNegativeMaxDelta < -0.0001f) 
                {
                    // With nothing above line2, enlarges by the smallest gap so the pass rises
                    // toward the line; a gap of -0.5 with fDynOffset 2 gives 1.25.
                    scale = (fDynOffset - fNegativeMaxDelta) / fDynOffset;
                       scaledPoints = DoScalePointList(scale, scale, scaledPoints);
                       DoGetPointListBox(out minX, out minY, out maxX, out maxY, scaledPoints);
                       fDynOffset = maxY;
                    currMax = fNegativeMaxDelta;
                    }
               }

               // bp collects the result: first the fitted pass cut at dLength, then the smaller
               // copies.
               BaseList<PointF> bp = new BaseList<PointF>();

                // cut from 0 to length
                DoFillLine(mirr, scaledPoints, bp, 0, (float)dLength);

                
                //now deforming line
                float fOffsetY = (fDynOffset / lastMax);

                // fOffsetY is the height change made by the fitting loop, relative to the first
                // fit. The next copy starts near the end of the fitted pass, pulled back by 10% of
                // its width times the slope. yHeight is line2's height there (xoffset is 0); maxX
                // 2, slope -0.25 and yoffset 1 give xStart 1.95 and yHeight 0.5125.
                float xStart = maxX - maxX * 0.1f * Math.Abs(ftg);
                float xStep = xStart - xoffset;
                float yHeight = yoffset + xStep * ftg;

                for (int j = 0; j < 500; j++)
                {
                    // Each copy is the fitted pass scaled so its height is the line height at its
                    // start times fOffsetY; with lastMax 1, fOffsetY 1 and yHeight 0.5125, the
                    // factor is 0.5125.
                    float dynScale = (yHeight / lastMax) * fOffsetY ;

                    BaseList<PointF> working1 = DoScalePointList(dynScale, dynScale, working);
                    working1 = DoMoveDeviations(xStart, 0, working1);

                    // Starting at index 1 skips the copy's own origin point at (xStart, 0); each
                    // copy is also cut at dLength.
                    DoFillLine(mirr, working1, bp, 1, (float)dLength);

                    // The next start moves by this copy's width minus 10% of the previous step
                    // times the slope; continuing the example with lastMaxX 2, the step is 1.025 -
                    // 0.04875 = 0.97625.
                    xStep = lastMaxX * dynScale - xStep * 0.1f * Math.Abs(ftg);

                    xStart += xStep;

                    yHeight = yoffset + xStart * ftg;


                    {
                        // Copies stop once the start passes the cut length or line2's height falls
                        // below 0.001; at most 500 copies are added.
                        if (xStart > (float)dLength) break;
                        if (yHeight < 0.001f) break;
                    }

                }



                return bp;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return new BaseList<PointF>();

            }
        }

        /// <summary>
        /// Appends points from index first up to the first one at or past dLength, replacing that
        /// one with the point at X = dLength on the same segment; when mirr is set, every appended
        /// Y is negated.
        /// </summary>
        private static void DoFillLine(bool mirr, BaseList<PointF> scaledPoints, BaseList<PointF> bp, int first, float dLength)
        {
            if (!mirr)
            {
                for (int i = first; i < scaledPoints.Count; i++)
                {
                    // Index 0 is always kept, which also guarantees scaledPoints[i - 1] exists in
                    // the else branch.
                    if (scaledPoints[i].X < dLength || i == 0)
                    {

                        bp.Add(scaledPoints[i]);
                    }
                    else
                    {
                        float dex = scaledPoints[i].X - scaledPoints[i - 1].X;
                        float dey = scaledPoints[i].Y - scaledPoints[i - 1].Y;
                        // A boundary segment with almost no X span is dropped instead of clipped,
                        // avoiding a near-zero division; either way the rest of the list is
                        // ignored.
                        if (dex > 0.0001)
                        {
                            float tg1 = dey / dex;
                            float deltax = dLength - scaledPoints[i - 1].X;
                                float deltay = scaledPoints[i - 1].Y+deltax * tg1;
                                bp.Add(new PointF(dLength, (deltay)));

                        }
                        break;
                    }
                }
            }
            else
            {
                for (int i = first; i < scaledPoints.Count; i++)
                {
                    if (scaledPoints[i].X < dLength || i == 0)
                    {

                        // Same walk as above with Y negated, undoing the flip made when line2
                        // started below the axis.
                        bp.Add(new PointF(scaledPoints[i].X, -scaledPoints[i].Y));
                    }
                    else
                    {
                        float dex = scaledPoints[i].X - scaledPoints[i - 1].X;
                        float dey = scaledPoints[i].Y - scaledPoints[i - 1].Y;
                        if (dex > 0.0001)
                        {
                            float tg1 = dey / dex;
                                float deltax = dLength - scaledPoints[i - 1].X;
                                float deltay = scaledPoints[i - 1].Y+deltax*tg1;
                                bp.Add(new PointF(dLength, (-deltay)));

                        }
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// calculate scale according to deviation height
        /// </summary>
        /// <param name="deviationHeight">deviation height</param>
        public void CalculateScale(double deviationHeight)
        {
            // The sign of the requested height picks the mirror flag, which stays set even if the
            // method returns early below.
            mirrow = deviationHeight < -0.00001;

            // Measures the height of a unit-length line built from the current template.
            BaseList<PointF> pointList = CreateLinePoints(1);
            Vector2List l = new Vector2List();
            foreach (PointF p in pointList)
            {
                l.Add(new Vector2(p.X, p.Y));

            }

            double x = l.GetBBox().Height;

            // A flat unit line gives no height to scale from, so the template is left unchanged.
            if(Math.Abs(x) < 0.000000001)
            return;

            // Both template axes are scaled by the same factor; a unit-line height of 0.2 and
            // deviationHeight of -0.5 give a factor of 2.5, and mirrow becomes true.
            double scale = Math.Abs(deviationHeight) /x;

            if (Math.Abs(scale) < 0.000000001)
                return ;

            BaseList<PointF> pnts = new BaseList<PointF>();
            for (int i = 0; i < deviations.Count; i++)
            {
                PointF p = deviations[i];
                Vector2 vt = new Vector2(p.X, p.Y);
                vt.Scale(scale, scale);
                pnts.Add(new PointF((float)vt.x, (float)vt.y));
            }
            // Replaces the list reference, so a list obtained earlier from Deviations no longer
            // belongs to this object.
            deviations = pnts;

        }
       
    }
}
