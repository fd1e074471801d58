/*
 * Builds a cumulative dimension: a line from P1 to P2 is marked at a series of points, and each
 * point is labelled with its distance along that line. In auto mode the points are where objects
 * on the active foil cross the P1–P2 line; in N-points mode they are the stored Points.
 * CreateLines fills linePoints and the label positions, CreateTextLocations turns linePoints into
 * label values, and Insert2DRep draws the dimension line, guide lines and margin marks. Child text
 * objects read their text, position, angle, alignment and modifier back through the
 * IChildTextProvider GetAuto* methods by index. The measure also holds
 * MeasureCumulativeProperties, a pass-through properties type, and a small object-plus-index pair
 * class.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Text;

namespace Brivelin.CyCore.Measurement
{
    [Serializable]
    public class BMeasureCumulative : BMeasure, IChildTextProvider
    {
        /// <summary>
        /// Point from which label values are measured; when it matches a line point after the
        /// first, labels before it become negative distances.
        /// </summary>
        Vector3 cumulativeOrigin;
        /// <summary>
        /// Ordered points on the measured line: P1, the sorted crossings, then P2 in auto mode, or
        /// a copy of Points in N-points mode.
        /// </summary>
        Vector3List linePoints;
        /// <summary>
        /// One label value per line point, in the same order, filled by CreateTextLocations().
        /// </summary>
        DoubleList labelValues;
        /// <summary>
        /// World-space label anchor per line point, filled by CreateTextLocations(ViewMan2D).
        /// </summary>
        Vector3List labelPositions;
        /// <summary>
        /// Per-label text modifiers, recreated empty whenever labelValues is rebuilt and filled one
        /// slot at a time by GetAutoText.
        /// </summary>
        V2DTextModifier[] labelModifiers;


        /// <summary>
        /// Auto mode: the points come from crossings with the P1–P2 line, and a null
        /// cumulativeOrigin falls back to a new Vector3 built from p1.
        /// </summary>
        public BMeasureCumulative(Document doc, IView view, bool viewSpecific, Vector3 p1, Vector3 p2, double distance, bool onLeftSide, MeasureCumulativeProperties properties, Vector3 cumulativeOrigin)
            : base(doc, viewSpecific, p1, p2, distance, onLeftSide, MeasureType.CumulativeAuto, properties)
        {
            if (cumulativeOrigin != null)
                this.cumulativeOrigin = cumulativeOrigin;
            else
                this.cumulativeOrigin = new Vector3(p1);
            // Lines must exist before CreateTextObjects, which returns at once when linePoints is
            // empty.
            CreateLines();
            CreateTextObjects();
        }

        /// <summary>
        /// N-points mode: a null cumulativeOrigin falls back to a new Vector3 built from the first
        /// point, so points must hold at least one entry in that case.
        /// </summary>
        public BMeasureCumulative(Document doc, IView view, bool viewSpecific, Vector3List points, double distance, bool onLeftSide, MeasureCumulativeProperties properties, Vector3 cumulativeOrigin)
            : base(doc, viewSpecific, points, distance, onLeftSide, MeasureType.CumulativeNPoints, properties)
        {
            if (cumulativeOrigin != null)
                this.cumulativeOrigin = cumulativeOrigin;
            else
                this.cumulativeOrigin = new Vector3(points[0]);
            CreateLines();
            CreateTextObjects();
        }

        /// <summary>
        /// Neither lines nor labels are rebuilt here; they are filled lazily by Insert2DRep or
        /// GetAutoPosition when first needed.
        /// </summary>
        public BMeasureCumulative(BMeasureCumulative source)
            : base(source)
        {
            this.cumulativeOrigin = source.cumulativeOrigin;
        }

        /// <summary>
        /// Only cumulativeOrigin is read here; linePoints is rebuilt afterwards in
        /// OnDeserializationFinished.
        /// </summary>
        protected BMeasureCumulative(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
            cumulativeOrigin = (Vector3)info.GetValue("cumulativeOrigin", typeof(Vector3));
        }

        /// <summary>
        /// Restores linePoints after loading: stored Points are copied when present, otherwise the
        /// lines are recomputed from the current views.
        /// </summary>
        public override void OnDeserializationFinished()
        {
            base.OnDeserializationFinished();
            if (Points != null)
                if (Points.Count > 0)
                    linePoints = new Vector3List(Points);
                else
                    CreateLines();
            else
                CreateLines();
        }

        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("cumulativeOrigin", cumulativeOrigin);
        }

        /// <summary>
        /// Draws the measure only into view managers whose view-specific preference matches this
        /// measure's own flag.
        /// </summary>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            if ((viewMan.PrefersViewSpecific && !IsViewSpecific) || (!viewMan.PrefersViewSpecific && IsViewSpecific))
                return;

            ViewManSection section = viewMan as ViewManSection;
            // Lines and label positions are built on first draw when they are still missing, using
            // this view manager for the projection.
            if (linePoints == null || linePoints.Count <= 0)
            {
                CreateLines(viewMan);
                CreateTextLocations(viewMan);
                if (linePoints == null || linePoints.Capacity <= 0)
                    return;
            }

            Vector2 p1 = new Vector2(viewMan.WCtoViewManC(P1));
            Vector2 p2 = new Vector2(viewMan.WCtoViewManC(P2));
            // Unit direction from P1 to P2 in view coordinates, with its two perpendiculars for
            // the left and right offset sides.
            Vector2 extendedDirection = p2.SubtractNormalized(p1);
            Vector2 perpendicular = extendedDirection.Perpendiculared();
            Vector2 perpendicularRight = extendedDirection.PerpendicularedRight();
            Vector2 start;
            Vector2 end;

            if (OnLeftSide)
            {
                start = p1.AddedToPoint(Distance, perpendicular);
                end = p2.AddedToPoint(Distance, perpendicular);
            }
            else
            {
                start = p1.AddedToPoint(Distance, perpendicularRight);
                end = p2.AddedToPoint(Distance, perpendicularRight);
            }

            // Dimension line is moved Distance to the chosen side and extended ExtensionLength
            // past both ends, e.g. P1 at x=0, P2 at x=10 and extension 1 give a line from x=-1 to
            // x=11.
            Vector3 wcStart = viewMan.ViewManCtoWC(new Vector3(start + (extendedDirection.Inverted() * Props.ExtensionLength)));
            Vector3 wcEnd = viewMan.ViewManCtoWC(new Vector3(end + (extendedDirection * Props.ExtensionLength)));

            // Section view managers take the NoClip insert variants; all other view managers use
            // the ordinary inserts.
            if (section != null)
                section.InsertLineSegmentNoClip(this, wcStart, wcEnd, LineProperties.Default,
                    V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
            else
                viewMan.InsertLineSegment(this, wcStart, wcEnd, LineProperties.Default,
                    V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);

            // Guide lines
            Vector2 fromPoint, toPoint;

            foreach (Vector3 linePoint in linePoints)
            {
                fromPoint = new Vector2(viewMan.WCtoViewManC(linePoint));
                // Text background starts 0.05 behind the point, is 0.1 wide across the line and
                // reaches distanceToText along it; it is drawn only while the measure is selected.
                toPoint = new Vector2(fromPoint);
                toPoint.AddToPoint(0.05, extendedDirection.Inverted());
                Poly2 textBackground = new Poly2();
                int a1 = textBackground.Points.Add(toPoint.AddedToPoint(0.05, perpendicular));
                int a2 = textBackground.Points.Add(toPoint.AddedToPoint(0.05, perpendicularRight));
                int a3 = textBackground.Points.Add(textBackground.Points[1].AddedToPoint(distanceToText, extendedDirection));
                int a4 = textBackground.Points.Add(textBackground.Points[0].AddedToPoint(distanceToText, extendedDirection));
                textBackground.Closed = true;
                viewMan.InsertPoly2(this, textBackground, LineProperties.Default, fillProps, V2DObjectBehaviorFlags.DrawSelectedOnly);
                // Moves the point onto the offset dimension line so the guide and margin mark are
                // centred there.
                fromPoint.AddToPoint(Distance, OnLeftSide ? perpendicular : perpendicularRight);

                // Guide line crosses the dimension line, GuideLength long and centred on it.
                Vector3 wcGuideStart = viewMan.ViewManCtoWC(new Vector3(fromPoint.AddedToPoint(Props.GuideLength / 2.0, perpendicularRight)));
                Vector3 wcGuideEnd = viewMan.ViewManCtoWC(new Vector3(fromPoint.AddedToPoint(Props.GuideLength / 2.0, perpendicular)));
                if (section != null)
                    section.InsertLineSegmentNoClip(this, wcGuideStart, wcGuideEnd,
                        Props.GuideLineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
                else
                    viewMan.InsertLineSegment(this, wcGuideStart, wcGuideEnd,
                        Props.GuideLineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);

                // Insert blanking line or circle
                if (Props.MarginStyle == MarginStyle.Slash)
                {
                    // Moving equal amounts along two perpendicular unit vectors gives a 45-degree
                    // diagonal, so the slash has length MarginLength and is centred on the
                    // dimension line.
                    Vector2 diag = fromPoint.AddedToPoint(Props.GuideLength / 2.0, extendedDirection).AddedToPoint(Props.GuideLength / 2.0, perpendicular).SubtractNormalized(fromPoint);
                    Vector3 wcCircleStart = viewMan.ViewManCtoWC(new Vector3(fromPoint.AddedToPoint(Props.MarginLength / 2.0, diag)));
                    Vector3 wcCircleEnd = viewMan.ViewManCtoWC(new Vector3(fromPoint.AddedToPoint(Props.MarginLength / 2.0, diag.Inverted())));

                    if (section != null)
                        section.InsertLineSegmentNoClip(this, wcCircleStart, wcCircleEnd, Props.MarginLineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
                    else
                        viewMan.InsertLineSegment(this, wcCircleStart, wcCircleEnd, Props.MarginLineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
                }
                else
                {
                    // Any margin style other than Slash draws an unfilled circle of diameter
                    // MarginLength, approximated by a 32-segment polygon.
                    Circle2 circle = new Circle2(fromPoint, Props.MarginLength / 2.0);
                    Poly2 poly = circle.Discretize(32);
                    if (section != null)
                        section.InsertPoly2ExNoClip(this, new Poly2Ex(poly), LineProperties.Default, FillProperties.Empty,
                        V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
                    else
                        viewMan.InsertPoly2Ex(this, new Poly2Ex(poly), LineProperties.Default, FillProperties.Empty,
                        V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
                }

            }
        }

        /// <summary>
        /// Returns a copy of the stored anchor for one label; building the lines also fills
        /// labelPositions when a 2D view manager can be found.
        /// </summary>
        public Vector3 GetAutoPosition(int childTextIndex)
        {
            if (linePoints == null)
                CreateLines();
            if (labelPositions == null)
                throw new BaseNullReferenceException("Label positions are not initialized!");
            if (childTextIndex >= labelPositions.Count)
                throw new BaseIndexOutOfRangeException("Text Index out of range!");
            return new Vector3(labelPositions[childTextIndex]);
        }

        /// <summary>
        /// Formats the label value for this index through Props.GetFormatedText, building
        /// labelValues first when needed.
        /// </summary>
        public string GetAutoText(int childTextIndex)
        {
            if (labelValues == null)
                CreateTextLocations();
            if (labelValues == null)
                throw new BaseNullReferenceException("Label positions are not initialized!");
            if (labelValues.Count <= childTextIndex)
                throw new BaseIndexOutOfRangeException("Text Index out of range!");
            double value = labelValues[childTextIndex];
            string outputText = Props.GetFormatedText(value);
            // A modifier waiting in Props.TextModifier is moved into this label's slot and then
            // cleared, so it applies only to the first label whose text is requested afterwards.
            if (Props.TextModifier != null && labelModifiers != null)
            {
                try
                {
                    labelModifiers[childTextIndex] = Props.TextModifier;
                    Props.TextModifier = null;
                }
                catch (Exception e)
                {
                    Logging.Log(this, "Error assigning point text modifier!", e, LoggingType.Debug);
                }                
            }
            return outputText;
        }

        /// <summary>
        /// Folds the text angle toward the upright range, e.g. 5.0 rad minus 2π gives -1.28, 2.0
        /// rad minus π gives -1.14, and -π/2 plus π gives π/2.
        /// </summary>
        public double GetAutoAngle(int childTextIndex)
        {
            double angle = Props.TextProps.Angle;
            //normalize angle into (-90;90) interval
            if (angle >= 3.0 / 2.0 * Math.PI && angle <= 2.0 * Math.PI)
                angle -= 2.0 * Math.PI;
            else if (angle < -Math.PI / 2.0 || Util.NearEqual(angle, -Math.PI / 2.0))
                angle += Math.PI;
            else if (angle > Math.PI / 2.0)
                angle -= Math.PI;
            return angle;
        }

        /// <summary>
        /// Left behaviour left-aligns, Bottom right-aligns, and every other behaviour centres.
        /// </summary>
        public HAlignment GetAutoHAlign(int childTextIndex)
        {
            HAlignment hAlign = HAlignment.Center;
            if (Props.TextBehavior == TextBehavior.Left)
                hAlign = HAlignment.Left;
            else if (Props.TextBehavior == TextBehavior.Bottom)
                hAlign = HAlignment.Right;
            return hAlign;
        }

        public VAlignment GetAutoVAlign(int childTextIndex)
        {
            return VAlignment.Center;
        }

        public V2DTextModifier GetAutoModifier(int childTextIndex)
        {
            V2DTextModifier modifier = null;
            if (labelModifiers != null)
                if (labelModifiers.Length > childTextIndex)
                {
                    try
                    {
                        modifier = labelModifiers[childTextIndex];
                    }
                    catch (Exception e)
                    {
                        modifier = null;
                        Logging.Log(this, "Error getting point text modifier!", e, LoggingType.Debug);
                    }
                }
            return modifier;
        }

        /// <summary>
        /// Finds a 2D view manager, first through the active view map and otherwise through the
        /// first document view that has a ViewMap2D, then builds the points and label positions for
        /// the measure's type.
        /// </summary>
        public override void CreateLines()
        {
            ViewMan2D viewMan = null;
            ViewMap2D viewMap = Application.ActiveViewMap as ViewMap2D;

            if (viewMap == null)
            {
                foreach (IView v in this.Document.Views)
                {
                    viewMap = v.ViewMap as ViewMap2D;
                    if (viewMap != null)
                    {
                        viewMan = viewMap.ViewMan as ViewMan2D;
                        break;
                    }
                }
            }
            else
                viewMan = viewMap.ViewMan as ViewMan2D;

            // N-points mode only copies Points; the label positions are still computed, even when
            // Points is null or empty.
            if (Type == MeasureType.CumulativeNPoints)
            {
                if (Points != null)
                    if (Points.Count > 0)
                        linePoints = new Vector3List(Points);
                CreateTextLocations(viewMan);
            }
            else if (Type == MeasureType.CumulativeAuto)
            {
                CreateLines(viewMan);
                CreateTextLocations(viewMan);
            }

        }

        protected override void OnViewCreated(ViewEventArgs e)
        {
        }

        /// <summary>
        /// Builds linePoints for one view manager; it does nothing when there is no manager or when
        /// the manager wants view-specific measures and this one is not.
        /// </summary>
        void CreateLines(ViewMan2D viewMan)
        {
            if (viewMan == null)
                return;
            if (viewMan.PrefersViewSpecific && !IsViewSpecific)
                return;

            if (Type == MeasureType.CumulativeNPoints)
            {
                if (Points != null && Points.Count > 0)
                    linePoints = new Vector3List(Points);
                return;
            }

            // Crossings are searched in the first view map of the manager, and only objects on
            // that map's active foil are counted.
            ViewMap2D viewMap = viewMan[0] as ViewMap2D;
            if (viewMap == null)
                return;

            BaseObjectCollList objects = new BaseObjectCollList();
            Vector3List foundCrossings = new Vector3List();
            Line3 line = new Line3(P1, P2);
            BaseObjectCollList hitList = viewMan.ObjectsIntersectedByLine(viewMap, line, null);

            // With no hit list the measure falls back to just its two end points.
            if (hitList == null)
            {
                linePoints = new Vector3List();
                int ignored = linePoints.Add(P1);
                int ignored2 = linePoints.Add(P2);
                return;
            }
            foreach (BaseObject bob in hitList)
            {
                if (bob.Foil == viewMap.ActiveFoil && bob is IMeasureIntersectionLinesProvider)
                {
                    Vector3List foundPoints = new Vector3List();
                    // An object is recorded whenever the intersection query succeeds, even if that
                    // query added no points.
                    if (viewMap.GetMeasureIntersectionPoints(bob, line, foundPoints))
                    {
                        if (foundPoints.Count > 0)
                            foundCrossings.AddRange(foundPoints);
                        if (!objects.Contains(bob))
                        {
                            int ignored = objects.Add(bob);
                        }
                    }

                }
            }
            //now sort crossings by distance from P1
            Vector3List allPoints = new Vector3List();
            Vector2 pv2 = new Vector2(viewMan.WCtoViewManC(P1));
            Vector2 po2 = new Vector2(viewMan.WCtoViewManC(P2));
            // Selection sort by distance from P1 in view coordinates, one crossing per pass.
            // minDistance starts at the P1-P2 world length, so a crossing not closer than that
            // lies beyond P2 and is never picked; once only such crossings are left, the loop ends.
            while (foundCrossings.Count > 0)
            {
                // Example with P1 at 0 and P2 at 10 and crossings at 7, 3 and 12: the passes pick
                // 3, then 7, then find nothing under 10 and stop, so 12 is dropped.
                bool isStartOrEndPoint = false;
                double minDistance = P1.GetDistanceTo(P2);
                int minIndex = -1;
                for (int i = 0; i < foundCrossings.Count; i++)
                {
                    Vector2 wcViewMan = new Vector2(viewMan.WCtoViewManC(foundCrossings[i]));
                    // A crossing that lands on P1 or P2 is removed without being kept, because
                    // both end points are added explicitly later.
                    isStartOrEndPoint = wcViewMan.NearEqual(pv2) || wcViewMan.NearEqual(po2);
                    if (isStartOrEndPoint)
                    {
                        minIndex = i;
                        break;
                    }
                    if (pv2.GetDistanceTo(wcViewMan) < minDistance)
                    {
                        minDistance = pv2.GetDistanceTo(wcViewMan);
                        minIndex = i;
                    }
                }
                if (minIndex != -1)
                {
                    if (!isStartOrEndPoint)
                    {
                        allPoints.Add(foundCrossings[minIndex]);
                    }
                    foundCrossings.RemoveAt(minIndex);
                }
                else
                    break;
            }
            // Crossings that repeat, such as where two objects meet the line at the same spot, are
            // merged before the end points are added.
            allPoints.RemoveDuplicates();
            linePoints = new Vector3List();
            int ignored3 = linePoints.Add(P1);
            linePoints.AddRange(allPoints);
            int ignored4 = linePoints.Add(P2);


            // Each object that supplied crossings gets one reference from this measure, and
            // duplicate references are skipped.
            foreach (BaseObject bob in objects)
            {
                if (!IsAlreadyReferenced(bob))
                    AddReferenceTo(bob);
            }

        }

        /// <summary>
        /// Creates one BMeasureText per line point, each with a copy of the text properties, and
        /// places it at the point offset by Distance to the chosen side.
        /// </summary>
        void CreateTextObjects()
        {

            if (linePoints == null || linePoints.Count <= 0)
                return;

            ViewMan2D vm = null;
            IView view = null;
            ViewMap2D vmap = Application.ActiveViewMap as ViewMap2D;
            if (vmap == null)
            {
                foreach (IView v in this.Document.Views)
                {
                    vmap = v.ViewMap as ViewMap2D;
                    if (vmap != null)
                    {
                        vm = vmap.ViewMan as ViewMan2D;
                        view = v;
                        break;
                    }
                }
            }
            else
            {
                vm = vmap.ViewMan as ViewMan2D;
                view = vmap.View;
            }

            if (vm == null || view == null)
                return;

            CreateTextLocations();
            Vector2 P1vm = new Vector2(vm.WCtoViewManC(P1));
            Vector2 P2vm = new Vector2(vm.WCtoViewManC(P2));
            Vector2 extendedDirection = P2vm.SubtractNormalized(P1vm);
            bool onLeftSide = OnLeftSide;
            // Perpendicular or PerpendicularRight is called on extendedDirection, which then
            // serves as the sideways offset for the labels.
            if (onLeftSide)
                extendedDirection.Perpendicular();
            else
                extendedDirection.PerpendicularRight();

            // Side is flipped for rotation when P1 lies right of or above P2 in view coordinates;
            // the offset direction chosen above is left as it is.
            if (P1vm.x > P2vm.x || P1vm.y > P2vm.y)
                onLeftSide = !onLeftSide;

            // Text is turned a quarter turn against the line direction, then folded into the
            // upright range.
            double rotation = Props.TextProps.Angle;
            rotation += (onLeftSide ? -Math.PI / 2.0 : Math.PI / 2.0);

            //normalize angle into (-90;90) interval
            if (rotation >= 3.0 / 2.0 * Math.PI && rotation <= 2.0 * Math.PI)
                rotation -= 2.0 * Math.PI;
            else if (rotation < -Math.PI / 2.0 || Util.NearEqual(rotation, -Math.PI / 2.0))
                rotation += Math.PI;
            else if (rotation > Math.PI / 2.0)
                rotation -= Math.PI;
            // Adjusted angle is written back into the shared Props.TextProps, so GetAutoAngle
            // later starts from this value.
            Props.TextProps.Angle = rotation;
            int index = 0;
            foreach (Vector3 linePoint in linePoints)
            {
                Vector2 textPosition = new Vector2(vm.WCtoViewManC(linePoint));
                textPosition.AddToPoint(Distance, extendedDirection);
                // Each text object receives this measure and its running index, matching the order
                // of linePoints and labelValues.
                BMeasureText textObject = new BMeasureText(Document, this, view, new Brivelin.CyCore.Text.TextProperties(Props.TextProps), index);
                textObject.Transformation.Reset();
                textObject.Transformation.MoveTo(vm.ViewManCtoWC(new Vector3(textPosition)));
                index++;
            }
        }

        /// <summary>
        /// Label values are running distances from the first point, e.g. points at 0, 3, 7 and 10
        /// give 0, 3, 7, 10.
        /// </summary>
        void CreateTextLocations()
        {
            if (linePoints == null || linePoints.Count <= 0)
                return;
            if (labelValues == null)
                labelValues = new DoubleList();
            else
                labelValues.Clear();
            double s = 0;
            int ignored = labelValues.Add(s);
            int i = 1;
            while (i < linePoints.Count)
            {
                // If cumulativeOrigin matches a later point, values are recomputed around it: with
                // origin at 7 the same points give -7, -4, 0, 3.
                if (cumulativeOrigin.NearEqual(linePoints[i]))
                {
                    s = 0.0;
                    int origin = i;
                    double[] labelVals = new double[linePoints.Count];
                    labelVals[i] = 0;
                    // Walks back from the origin, subtracting each segment length to fill the
                    // earlier labels with negative values.
                    for (; i > 0; i--)
                    {
                        double sd = (linePoints[i] - linePoints[i - 1]).Length;
                        s -= sd;
                        labelVals[i - 1] = s;
                    }
                    i = origin + 1;
                    s = 0.0;
                    // Walks forward from the origin, adding each segment length.
                    while (i < linePoints.Count)
                    {
                        double sd = (linePoints[i] - linePoints[i - 1]).Length;
                        s += sd;
                        labelVals[i] = s;
                        i++;
                    }
                    labelValues.Clear();
                    labelValues.AddRange(labelVals);
                    break;
                }
                s += (linePoints[i] - linePoints[i - 1]).Length;
                int sd2 = labelValues.Add(s);
                i++;
            }
            // Modifier array is recreated to match the label count, which discards any modifiers
            // assigned earlier.
            labelModifiers = new V2DTextModifier[labelValues.Count];
        }

        /// <summary>
        /// Computes one world-space label anchor per line point, offset from the line by Distance
        /// plus a signed half guide length.
        /// </summary>
        void CreateTextLocations(ViewMan2D viewMan)
        {
            if (viewMan == null)
                return;

            if (labelPositions == null)
                labelPositions = new Vector3List();
            labelPositions.Clear();

            Vector2 ndp1 = new Vector2(viewMan.WCtoViewManC(P1));
            Vector2 ndp2 = new Vector2(viewMan.WCtoViewManC(P2));
            Vector2 extendedDirection = ndp2.SubtractNormalized(ndp1);

            bool onLeftSide = OnLeftSide;
            if (onLeftSide)
                extendedDirection.Perpendicular();
            else
                extendedDirection.PerpendicularRight();

            if (ndp1.x > ndp2.x || ndp1.y > ndp2.y)
                onLeftSide = !onLeftSide;

            // Default offset is half the guide length, placing the label at one end of the guide
            // line; Left on the right side and Bottom on the left side negate it, and Middle puts
            // the label on the dimension line itself.
            double guideLengthOffset = Props.GuideLength / 2.0;
            if (Props.TextBehavior == TextBehavior.Left && !onLeftSide)
                guideLengthOffset *= -1.0;
            else if (Props.TextBehavior == TextBehavior.Top && onLeftSide)
                guideLengthOffset *= 1.0;
            else if (Props.TextBehavior == TextBehavior.Bottom && !onLeftSide)
                guideLengthOffset *= 1.0;
            else if (Props.TextBehavior == TextBehavior.Bottom && onLeftSide)
                guideLengthOffset *= -1.0;
            else if (Props.TextBehavior == TextBehavior.Middle)
                guideLengthOffset = 0;

            foreach (Vector3 linePoint in linePoints)
            {
                Vector2 ndp = new Vector2(viewMan.WCtoViewManC(linePoint));
                ndp.AddToPoint(Distance, extendedDirection);
                ndp.AddToPoint(guideLengthOffset, extendedDirection);
                int ignored = labelPositions.Add(viewMan.ViewManCtoWC(new Vector3(ndp)));
            }
        }
    }

    /// <summary>
    /// Adds nothing to MeasureProperties; every constructor passes straight through to the base.
    /// </summary>
    [Serializable()]
    public class MeasureCumulativeProperties : MeasureProperties
    {
        public MeasureCumulativeProperties(MeasureType measureType) : base(measureType)
        {
        }
        public MeasureCumulativeProperties(MeasureProperties source) : base(source)
        { }

        protected MeasureCumulativeProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        { }
    }

    /// <summary>
    /// Pairs a BaseObject with an integer index; the object can be replaced later, but the index is
    /// fixed at construction.
    /// </summary>
    public class BaseObjectAnchorPointIndex
    {
        BaseObject obj;
        int index;

        public BaseObjectAnchorPointIndex(BaseObject obj, int index)
        {
            this.obj = obj;
            this.index = index;
        }

        public BaseObject Obj
        {
            get { return obj; }
            set { obj = value; }
        }

        public int Index
        {
            get { return index; }
        }
    }
}
