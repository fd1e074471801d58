/*
 * Builds line guides from clicks in a single 2D view, in several modes: free two-point lines,
 * central lines, lines parallel or perpendicular to a snapped line, lines at an angle to it, and
 * parallel lines at an entered distance. Before the first point, ModifyCursorOnReplace watches the
 * snaps and records the snapped line and a direction derived from it. TransferPoint then counts
 * incoming points and fills P1 and P2. Once GetNumberOfNecessaryPoints is reached, FinishElement
 * inserts the BGuide and the count restarts. Points from any view other than the start view, or
 * from a 3D view, are ignored. The parallel-distance mode shows the guideToolData dialog to
 * confirm the distance before the line is placed.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore.Guides;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;

namespace Brivelin.CyCore.Guides
{
    public class GuideLineTool : Brivelin.CyCore.Tools.ToolTwoPoints
    {
        // -------
        // MEMBERS
        // -------

        readonly GuideToolData guideToolData;

        private readonly GuideProperties lineProps;

        readonly GuideLineType lineType;
        readonly GuideLineExtensionType lineExtensionType;

        /// <summary>
        /// Set while the first snap lies on a line; cleared when that snap is lost.
        /// </summary>
        private bool snapped = false;

        /// <summary>
        /// Unit direction the guide will take, derived from the snapped line; zero for the parallel
        /// modes when no line is held.
        /// </summary>
        private Vector2 snapDirection;

        private Vector3 p1, p2;
        /// <summary>
        /// First point in view-manager coordinates, recorded only for Parallel, ParallelDistance
        /// and Perpendicular; SolveParallelDistanceLine offsets from it.
        /// </summary>
        private Vector2 firstPoint;

        /// <summary>
        /// Line under the first snap; Parallel and ParallelDistance refuse their first point while
        /// it is null.
        /// </summary>
        Brivelin.CyMath.Geo2D.Line2 snapLine;

        bool showDialog = true;

        // ------------
        // CONSTRUCTORS
        // ------------

        public GuideLineTool(Document doc, BFoil foil, string undoText, GuideLineExtensionType lineExtensionType, GuideLineType guideLineType)
            : base(doc, foil, undoText, null, ExclusiveMode.Exclusive)
        {
            this.lineProps = Application.BaseProps.FindBaseProperties(typeof(BGuide), 0) as GuideProperties;
            if (this.lineProps == null)
            {
                Logging.Log(this, @"strReferenceProperties",
                    @"strPropertiesForTypeNotFound", LoggingType.Warning);

                this.lineProps = new GuideProperties();
            }
            this.guideToolData = new GuideToolData();
            // Loads the stored dialog defaults into the tool data before any dialog is shown.
            bool bResult = this.guideToolData.ReadDefaults(new CyDialogDefaultsEventArgs(this.guideToolData, false));



            this.lineExtensionType = lineExtensionType;
            this.lineType = guideLineType;

            // The line type is also written into lineProps, where GuidePropertyPage reads it to
            // show the angle field only for Angular.
            this.lineProps.LineType = lineType;

            this.firstPoint = new Vector2();

            this.restrictToWorkingPlane = false;

            // Default angle of π/4 (45°), which the Angular mode adds to the snapped line's
            // direction.
            this.lineProps.Angle = System.Math.PI / 4;

            Tool.EnsureVisibiliy(Application.ActiveView, typeof(BGuide));

            CreateCursor();
        }

        // --------------
        // OVERRIDE STUFF
        // --------------

        public override CyCore.Collections.BasePropertiesCollList Properties
        {
            get
            {
                CyCore.Collections.BasePropertiesCollList list = new CyCore.Collections.BasePropertiesCollList();
                // Exposes only lineProps, so edits made in the properties list reach the angle and
                // line style used for new guides.
                int i = list.Add(this.lineProps);
                return list;
            }
        }


        // ----------
        // PROPERTIES
        // ----------

        public GuideLineExtensionType ExtensionType
        {
            get { return lineExtensionType; }
        }

        public GuideLineType Type
        {
            get { return this.lineType; }
        }

        public Vector3 P1
        {
            get { return p1; }
            set { p1 = value; }
        }

        public Vector3 P2
        {
            get { return p2; }
            set { p2 = value; }
        }

        public bool Snapped
        {
            get { return this.snapped; }
        }

        public Vector2 SnapDirection
        {
            get { return this.snapDirection; }
        }

        public GuideToolData ToolData
        {
            get { return this.guideToolData; }
        }

        public Brivelin.CyMath.Geo2D.Line2 SnapLine
        {
            get { return this.snapLine; }
            set { this.snapLine = value; }
        }

        // --------------
        // OVERRIDE STUFF
        // --------------

        public override Tool.Result OnMouseDown(object sender, System.Windows.Forms.MouseEventArgs e, IViewMapGeo viewMap)
        {
            // just tioo intercept the viewMap

            if (count == 0)
            {
                // As in the ellipse tool, the first point is taken from the active view map, which
                // becomes startViewMap.
                IViewMap v = Application.ActiveViewMap;
            this.startViewMap = v;
            return base.OnMouseDown(sender, e, v as IViewMapGeo);
        }
            else
        {
        return base.OnMouseDown(sender, e, viewMap);
            }
        }

        protected override Tool.Result TransferPoint(Vector3 point)
        {
            // A point from another view, or from a 3D view, is dropped before it reaches the base
            // class and leaves count unchanged.
            if (this.CurrentViewMap != this.StartViewMap || this.CurrentViewMap is ViewMap3D)
                return Tool.Result.GoOn;

            Tool.Result result = base.TransferPoint(point);
            ViewMap2D vm2d = this.CurrentViewMap as ViewMap2D;

            if (vm2d == null)
            {
                // Steps count back so that a point from a view that is not a ViewMap2D does not
                // advance the sequence.
                --this.count;
                return Tool.Result.GoOn;
            }

            if (lineType == GuideLineType.Parallel || lineType == GuideLineType.ParallelDistance || lineType == GuideLineType.Perpendicular)
            {
                // Only the first point is kept as firstPoint; later points leave it alone.
                if (this.count <= 1)
                {
                    firstPoint = vm2d.WorldCtoViewManC(point);
                }
            }

            // In modes that take a snap as their first point, the first click only stores P1 and
            // ends the call.
            if (UsesFirstSnapAsPoint() && count <= 1)
            {
                bool error = false;

                if (UsesFirstSnapAsLine())
                {
                    // Parallel modes need a line under the first snap; without one, the sequence
                    // restarts at zero and P1 keeps its old value.
                    if (this.snapLine == null)
                    {
                        error = true;
                        count = 0;
                    }
                }

                if (!error)
                {
                    P1 = point;
                }

                return Tool.Result.GoOn;
            }

            // A free ranged line follows each new point with its end P2.
            if (lineExtensionType == GuideLineExtensionType.Range && lineType == GuideLineType.UserDefined)
            {
                P2 = point;
            }

            // The second point of a parallel-distance line only supplies the side and the default
            // distance; if the dialog is not confirmed or nothing can be solved, the sequence
            // restarts.
            if (lineType == GuideLineType.ParallelDistance && count == 2)
            {
                Vector2 secondPoint = vm2d.WorldCtoViewManC(point);
                if (!SolveParallelDistanceLine(secondPoint))
                {
                    count = 0;
                    return Tool.Result.GoOn;
                }
            }

            if (count == GetNumberOfNecessaryPoints())
            {
                // With one necessary point, the existing P1-to-P2 offset is moved to start at
                // CurrentPoint, e.g. P1 (0,0), P2 (1,1) and current (5,5) give P1 (5,5) and P2
                // (6,6).
                if (GetNumberOfNecessaryPoints() == 1)
                {
                    // Wen Extension Type is Ray, the snap and the first point are the same, therefore
                    // the result shall start at the second point:

                    Vector3 diff = P2 - P1;
                    P1 = CurrentPoint;
                    P2 = P1 + diff;
                }

                // Two-point modes other than ParallelDistance and Central take their end from the
                // last point.
                if (lineType != GuideLineType.ParallelDistance && lineType != GuideLineType.Central
                    && GetNumberOfNecessaryPoints() == 2 && count == 2)
                {
                    P2 = CurrentPoint;
                }

                FinishElement();
                // Resets for the next guide while the tool itself stays active.
                count = 0;
            }
            else
            {
                // A ranged central line that is not yet finished puts P1 at the midpoint of
                // startPoint and the second point, e.g. (0,0) and (4,2) give (2,1).
                if (count == 2 && lineExtensionType == GuideLineExtensionType.Range && lineType == GuideLineType.Central)
                // Range Ctrl ins Leere
                {
                    P1 = startPoint.MidPoint(point);

                }

                // A ranged parallel line moves startPoint to the second point before the third is
                // taken.
                if (count == 2 && lineExtensionType == GuideLineExtensionType.Range && lineType == GuideLineType.Parallel)
                // Range Para2Lne Ctrl ins Leere
                {
                    startPoint = point;
                }
            }
            showDialog = true;
            return Tool.Result.GoOn;
        }

        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            // Snap tracking runs only for the start view, only in 2D, and only before the first
            // point is taken.
            if (viewMap != this.startViewMap)
                return;

            if (!(viewMap is ViewMap2D))
                return;


            if (count == 0)
            {
                // Set snapping line data:
                if (snapInfo != null && snapInfo.Count > 0)
                {
                    // A line snap replaces any held line and fixes snapDirection according to the
                    // mode, then returns.
                    if (snapInfo[0].Type == SnapData.SnapType.Line)
                    {
                        snapLine = snapInfo[0].SnapLine;
                        snapped = true;
                        switch (lineType)
                        {
                            case GuideLineType.Central:
                                break;

                            case GuideLineType.Parallel:
                            case GuideLineType.ParallelDistance:
                                // Parallel modes follow the snapped line as a unit vector from its
                                // p1 to its p2.
                                snapDirection = snapLine.p2.SubtractNormalized(snapLine.p1);
                                break;

                            case GuideLineType.Perpendicular:
                                // The unit direction of the snapped line, turned to its
                                // perpendicular.
                                snapDirection = snapLine.p2.SubtractNormalized(snapLine.p1).Perpendiculared();
                                break;

                            case GuideLineType.Angular:
                                Vector2 lineDir= snapLine.p2.Subtracted(snapLine.p1);
                                // The stored Angle is added to the line's own angle, e.g. a line
                                // at angle 0 with Angle π/4 gives a direction of about (0.707,
                                // 0.707).
                                double angle = lineProps.Angle + lineDir.Angle;
                                snapDirection = Vector2.Vector2FromAngle(angle).Normalized();
                                break;
                        }
                        return;
                    }
                }

                // Without a new line snap, a held line survives only while the snap is a point or
                // an intersection collinear with it; any other snap clears it.
                if (snapLine != null)
                {
                    bool clear = true;

                    // Reset snapLineInformation

                    if (snapInfo != null && snapInfo.Count > 0)
                    {
                        if (snapInfo[0].Type == SnapData.SnapType.Intersection ||
                            snapInfo[0].Type == SnapData.SnapType.Point)
                        {
                            if (snapInfo[0].SnapPoint.GetLocation(snapLine.p1, snapLine.p2) == Brivelin.CyMath.Util.VectorSide.Collinear)
                            {
                                clear = false;
                            }
                        }
                    }

                    if (clear)
                    {
                        snapLine = null;
                        snapped = false;
                    }

                }

                // Parallel modes without a line have no direction, so snapDirection is zeroed.
                if ((lineType == GuideLineType.Parallel || lineType == GuideLineType.ParallelDistance) && snapLine == null)
                {
                    snapDirection.x = 0;
                    snapDirection.y = 0;
                }
            }
        }

        public override void SetStatusbarText()
        {
            // Parallel modes first ask for the line's first point.
            if (this.lineType == GuideLineType.Parallel || this.lineType == GuideLineType.ParallelDistance)
            {
                if (this.count == 0)
                {
                    Application.StatusbarText = string.Format(ResourceHelper.GetString(@"strCommandInfo1"),
                        ResourceHelper.GetString(@"strFirstPointOfParallelLine"));
                    return;
                }
            }

            // Every remaining mode except UserDefined and Central shows the same prompt; those two
            // fall back to the base text.
            if (this.lineType != GuideLineType.UserDefined && this.lineType != GuideLineType.Central)
            {
                Application.StatusbarText = string.Format(ResourceHelper.GetString(@"strCommandInfo1"),
                        ResourceHelper.GetString(@"strAnotherGuideLine"));
                return;
            }

            base.SetStatusbarText();
        }

        // --------------
        // HELPER METHODS
        // --------------

        void CreateCursor()
        {
            // Only a ranged free line uses a rubber-band cursor; every other combination uses the
            // CursorGuideLine crosswire, which receives this tool.
            if (this.lineExtensionType == GuideLineExtensionType.Range)
            {
                switch (this.lineType)
                {
                    case GuideLineType.UserDefined:
                        this.cursor = new CursorStandard(this, CursorStandard.CursorType.RubberLine);
                        break;
                    default:
                        this.cursor = new CursorGuideLine(this, CursorStandard.CursorType.CrossWire);
                        break;
                }

            }
            else // Ray
            {
                this.cursor = new CursorGuideLine(this, CursorStandard.CursorType.CrossWire);
            }

        }

        private void FinishElement()
        {
            UpdateAllViews(ViewUpdateReason.ClearCursor);
            ViewMan2D sMan = this.startViewMap.ViewMan as ViewMan2D;

            // A start view whose manager is not a ViewMan2D inserts nothing.
            if (sMan == null)
                return;

            bool viewSpecific = sMan.PrefersViewSpecific;

            // Reached only when the section manager is also a ViewMan2D, since any other manager
            // returned above; section guides are always inserted into the foil and are not
            // view-specific.
            if (startViewMap.ViewMan is ViewManSection)
            {
                // use the GuideLine in 3D coordinates:
                BGuide g = new BGuide(document, false, GuideType.Line, this.lineExtensionType, this.lineType,
                    this.lineProps, this.P1, this.P2);

                document.Insert(g, this.foil, this.undoText);
            }
            else
            {

                // Outside sections, the guide's IsViewSpecific picks either the start view map or
                // the foil.
                BGuide g = new BGuide(document,viewSpecific, GuideType.Line, this.lineExtensionType, this.lineType,
                    this.lineProps, this.P1, this.P2);
                if (g.IsViewSpecific)
                    document.InsertExclusively(g, this.startViewMap, this.undoText);
                else
                    document.Insert(g, this.foil, this.undoText);
            }

            // reset dynamic filters

            if (lineType == GuideLineType.Parallel || lineType == GuideLineType.ParallelDistance)
            {
                // Zeroed so that the next parallel guide needs a fresh line snap.
                snapDirection.x = 0;
                snapDirection.y = 0;
            }
        }


        /// <summary>
        /// True for any Range line and, whatever the extension, for Central, Parallel,
        /// ParallelDistance and UserDefined; other line types give false unless the extension is
        /// Range.
        /// </summary>
        bool UsesFirstSnapAsPoint()
        {
            // RANGE STANDARD LINIE S CS, S SU CE
            // Wenn man einen Range/Central Guide mit Snap auf ein Snap ziehen will

            if (this.lineExtensionType == GuideLineExtensionType.Range)
                return true;

            // RAY 2 Punkte
            // Wenn man einen Guide der mit 2 Punkten angegeben wird und 2 Endlos Strahlen
            // symbolisiert (Central, Guide wurde mit 2 Punkten angegeben) oder als
            // endloser Strahl definiert ist. (Parallel, ParallelDistance)

            if (this.lineType == GuideLineType.Central || this.lineType == GuideLineType.Parallel || this.lineType == GuideLineType.ParallelDistance || this.lineType == GuideLineType.UserDefined)
                return true;

            return false;
        }

        bool UsesFirstSnapAsLine()
        {
            return this.lineType == GuideLineType.Parallel || this.lineType == GuideLineType.ParallelDistance;
        }


        /// <summary>
        /// One point when the first snap is not used as a point, two when it is, and three for
        /// ranged Central, Parallel and ParallelDistance; e.g. Infinite Angular needs 1, Infinite
        /// Parallel 2, Range UserDefined 2 and Range Central 3.
        /// </summary>
        int GetNumberOfNecessaryPoints()
        {
            int numberOfPoints = 1;

            if (this.UsesFirstSnapAsPoint())
                numberOfPoints = 2;

            if (this.lineExtensionType == GuideLineExtensionType.Range)
            {
                if (lineType == GuideLineType.Central || lineType == GuideLineType.Parallel || lineType == GuideLineType.ParallelDistance)
                    numberOfPoints = 3;
            }

            return numberOfPoints;
        }


        /// <summary>
        /// Returns false without a 2D view or a snapped line, when the dialog is not confirmed, or
        /// when the ranged case cannot get a Form for the view.
        /// </summary>
        private bool SolveParallelDistanceLine(Vector2 CurrentPoint2D)
        {
            ViewMap2D vm2d = this.CurrentViewMap as ViewMap2D;

            if (vm2d == null || this.snapLine == null)
                return false;

            DialogResult result = DialogResult.OK;

            // The dialog is pre-filled with the absolute distance from the second point to the
            // snapped line.
            this.guideToolData.ParallelDistance = Math.Abs(this.snapLine.GetDistanceTo(CurrentPoint2D));

                if (showDialog)
                    result = this.guideToolData.ShowDialog();
            
            if (result == DialogResult.OK)
            {
                double parallelDistance = this.guideToolData.ParallelDistance;

                Vector2 target;
                // The target is firstPoint moved by the distance along one perpendicular of
                // snapDirection or the other, chosen by which side of the snapped line the second
                // point lies on.
                if (CurrentPoint2D.OnLeftSide(snapLine.p1,snapLine.p2))
                    target = firstPoint.AddedToPoint(parallelDistance, snapDirection.Perpendiculared());
                else
                    target = firstPoint.AddedToPoint(parallelDistance, snapDirection.PerpendicularedRight());

                // An infinite line only needs its anchor, which is stored in startPoint.
                if (this.lineExtensionType == GuideLineExtensionType.Infinite)
                {

                    this.startPoint = new Vector3(target);
                    return true;
                }
                else
                //Range
                {
                    // Every extension type other than Infinite runs from target backwards and
                    // forwards along snapDirection by the length of the client-area diagonal after
                    // DCtoWC, e.g. a diagonal of 50 gives a segment 100 long centred on target;
                    // the ends are converted to world coordinates.
                    System.Windows.Forms.Form control = CurrentViewMap.View as System.Windows.Forms.Form;
                    if (control != null)
                    {
                        System.Drawing.Rectangle rect = control.ClientRectangle;
                        Vector3 topLeft = CurrentViewMap.DCtoWC(new  System.Drawing.Point(rect.Left, rect.Top));
                        Vector3 bottomRight = CurrentViewMap.DCtoWC(new System.Drawing.Point(rect.Right, rect.Bottom));
                        Vector2 topLeft2D = new Vector2(topLeft.x, topLeft.y);
                        double distance = new Vector2(bottomRight.x, bottomRight.y).GetDistanceTo(topLeft2D);
                        this.P1 = vm2d.ViewManCtoWorldC(target.AddedToPoint(distance, snapDirection.Inverted()));
                        this.P2 = vm2d.ViewManCtoWorldC(target.AddedToPoint(distance, snapDirection));
                        return true;
                    }
                }
            }

            return false;
        }
    }
}
