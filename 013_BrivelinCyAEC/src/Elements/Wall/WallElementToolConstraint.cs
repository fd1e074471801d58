using System;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC.Elements.Openings;

namespace Brivelin.CyAEC.Elements.Wall
{
    /// <summary>
    /// Constraint for Wall Elements
    /// </summary>
    public class WallElementToolConstraint : ToolConstraint
    {
        #region Delegates

        /// <summary>
        /// Called after the cursor has entered a wall.
        /// </summary>
        public delegate void EnteringWallHandler();

        /// <summary>
        /// Called before the cursor leaves a wall.
        /// </summary>
        /// <param name="lastInsertionWall">The wall being left.</param>
        public delegate void LeavingWallHandler(BaseWall lastInsertionWall);

        #endregion

        #region Fields

        /// <summary>
        /// The lines the insertion point is constrained to.
        /// </summary>
        private readonly Line3List mConstraintLines = new Line3List();

        /// <summary>
        /// The tool driving this constraint.
        /// </summary>
        private readonly Tool mParentTool;

        /// <summary>
        /// v7.0.0 - 18-Aug-2009 - Now stores reference to the cursoring object.
        /// </summary>
        private BConstructionalElement mCursoringObject;

        /// <summary>
        /// The current parent wall.
        /// </summary>
        /// <remarks>
        /// <para>Modified.</para>
        /// <para>v7.0.0 - 18-Aug-2009 - No longer stores the "insertion" wall. 
        /// It is now known as the current parent wall.</para>
        /// </remarks>
        private BaseWall mCurrentParentWall;

        /// <summary>
        /// v6.5.0 - 12-Jan-2009 - new.
        /// </summary>
        private EnteringWallHandler mDelEnteringInsertionWall;

        /// <summary>
        /// v6.5.0 - 12-Jan-2009 - new.
        /// </summary>
        private LeavingWallHandler mDelLeavingInsertionWall;

        /// <summary>
        /// Indicates whether the current insertion position is valid.
        /// </summary>
        protected bool validPosition;

        #endregion

        #region Events

        /// <summary>
        /// v6.5.0 - 12-Jan-2009 - new.
        /// </summary>
        public event EnteringWallHandler EnteringWall
        {
            // Adding a handler swaps in a combined delegate only if the field still holds the
            // value it was read from. If another thread changed it in between, the loop retries,
            // so concurrent subscriptions are not lost.
            add
            {
                EnteringWallHandler oldEventHandler;
                EnteringWallHandler comparedEventHandler;
                oldEventHandler = this.mDelEnteringInsertionWall;
                do
                {
                    comparedEventHandler = oldEventHandler;
                    EnteringWallHandler newEventHandler = (EnteringWallHandler)Delegate.Combine(comparedEventHandler, value);
                    oldEventHandler = System.Threading.Interlocked.CompareExchange<EnteringWallHandler>(ref this.mDelEnteringInsertionWall, newEventHandler, comparedEventHandler);
                }
                while ((oldEventHandler != comparedEventHandler));
            }
            // Removing a handler uses the same compare-and-swap retry loop as adding one. Removing
            // a handler that was never added leaves the list unchanged.
            remove
            {
                EnteringWallHandler oldEventHandler;
                EnteringWallHandler comparedEventHandler;
                oldEventHandler = this.mDelEnteringInsertionWall;
                do
                {
                    comparedEventHandler = oldEventHandler;
                    EnteringWallHandler newEventHandler = (EnteringWallHandler)Delegate.Remove(comparedEventHandler, value);
                    oldEventHandler = System.Threading.Interlocked.CompareExchange<EnteringWallHandler>(ref this.mDelEnteringInsertionWall, newEventHandler, comparedEventHandler);
                }
                while ((oldEventHandler != comparedEventHandler));
            }
        }

        /// <summary>
        /// v6.5.0 - 12-Jan-2009 - new.
        /// </summary>
        public event LeavingWallHandler LeavingWall
        {
            add
            {
                LeavingWallHandler oldEventHandler;
                LeavingWallHandler comparedEventHandler;
                oldEventHandler = this.mDelLeavingInsertionWall;
                do
                {
                    comparedEventHandler = oldEventHandler;
                    LeavingWallHandler newEventHandler = (LeavingWallHandler)Delegate.Combine(comparedEventHandler, value);
                    oldEventHandler = System.Threading.Interlocked.CompareExchange<LeavingWallHandler>(ref this.mDelLeavingInsertionWall, newEventHandler, comparedEventHandler);
                }
                while ((oldEventHandler != comparedEventHandler));
            }
            remove
            {
                LeavingWallHandler oldEventHandler;
                LeavingWallHandler comparedEventHandler;
                oldEventHandler = this.mDelLeavingInsertionWall;
                do
                {
                    comparedEventHandler = oldEventHandler;
                    LeavingWallHandler newEventHandler = (LeavingWallHandler)Delegate.Remove(comparedEventHandler, value);
                    oldEventHandler = System.Threading.Interlocked.CompareExchange<LeavingWallHandler>(ref this.mDelLeavingInsertionWall, newEventHandler, comparedEventHandler);
                }
                while ((oldEventHandler != comparedEventHandler));
            }
        }

        #endregion

        #region Construction

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="tool">The driving tool.</param>
        public WallElementToolConstraint(Tool tool)
            : this(tool, null, null)
        {
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="tool">The driving tool.</param>
        /// <param name="element">The element being inserted.</param>
        /// <param name="parentWall">The wall the element is inserted into.</param>
        public WallElementToolConstraint(Tool tool, BConstructionalElement element, BaseWall parentWall)
        {
            // The tool must be set before DetermineConstraintLines runs, because that method reads
            // mParentTool to pick the elevation.
            mParentTool = tool;
            mCursoringObject = element;
            mCurrentParentWall = parentWall;

            // With no parent wall the constraint lines stay empty, and ConstrainPoint returns
            // false until IdentifyWall finds a wall.
            DetermineConstraintLines();
        }

        #endregion

        #region Utility Routines

        /// <summary>
        /// Handles the constraint of the Vector3 point.
        /// </summary>
        /// <param name="tool">The tool driving the constraint operation.</param>
        /// <param name="point">The reference to the Vector3 object to be constrained.</param>
        /// <returns>True if the point was successfully constrainted, otherwise false.</returns>
        /// <remarks>
        /// <para>Modified.</para>
        /// <para>v6.3.3 - 14-May-2008 - Validate the vector point after constraint to ensure
        /// all values are valid.</para>
        /// <para>v6.5.0 - 12-Jan-2009 - Added some events to help if someone wants to 
        /// do something when we enter and leave the insertion wall. Simplified properties
        /// for my property editor.</para>
        /// <para>v7.0.0 - 18-Aug-2009 - Do the identify before we build our constraint array,
        /// since we now suport multiple constraint points. Now store reference to the cursoring
        /// object instead of continually parse for it.</para>
        /// <para>v7.0.2 - 16-Nov-2010 - FIXED - NullReferenceException in [ConstrainPoint] at ./Plugins/CyAEC/WallElementToolConstraint.cs: 314.
        /// - Wasn't properly detecting LeavingWall if we move away from an existing wall to the nothing, void.
        /// </para>
        /// <para>v7.0.2 - 22-Nov-2010 - ENHANCEMENT - Extended length of line display used in identification.
        /// Set validPosition to true initially, which would prevent pick points if not over a wall.</para>
        /// </remarks>
        public override bool ConstrainPoint(Tool tool, ref Vector3 point)
        {
            WallElementTool wallTool;
            bool identified;
            double wallThickness;
            Line3 line;
            WallMitreInfo m1;
            WallMitreInfo m2;
            bool isLeftSide;
            bool isLeftAllowed;
            bool isRightAllowed;
            double lineLength;
            double lowerBoundary;
            double upperBoundary;

            BaseOpening opening;
            BaseOpeningProperties openingProps;
            WallConstraintSignature signature;
            double t = 0;

            wallTool = tool as WallElementTool;
            if (wallTool != null)
            {
                // When a wall tool drives the constraint, its cursoring object replaces the stored
                // one on every call. Otherwise the element and wall passed to the constructor must
                // both be present.
                mCursoringObject = wallTool.CursoringObject;
            }

            else if ((mCursoringObject == null) || (mCurrentParentWall == null))
            {
                return false;
            }

            opening = this.mCursoringObject as BaseOpening;
            openingProps = (opening != null) ? opening.OpeningProps : null;
            if (openingProps != null)
            {
                // The mitres are cleared first so that each call starts without any. They are set
                // again below only when the point lands inside the end band of a wall line.
                openingProps.MitreInfoLeft = null;
                openingProps.MitreInfoRight = null;
            }

            identified = false;

            // We need this outside of the operating state loop, just in case we don't ...
            // get hammered with OnMouseMove() calls that would identify a parent wall...
            // the opening element is inserted into. 
            if (wallTool != null)
            {
                // Identification has to run before the constraint lines are read, because entering
                // a wall rebuilds them and leaving one clears them.
                identified = this.IdentifyWall(point); // If still operating, we need to identify operating wall
            }
            // The position is valid only while a parent wall is known. The length check further
            // down can still set it to false.
            this.validPosition = (this.mCurrentParentWall != null);

            signature = new WallConstraintSignature();

            // If we have entered or left a parent wall, start over with a fresh signature...
            if (identified)
            {
                // A changed parent wall discards the last signature, so the comparison below is
                // made against a reset state rather than against the previous wall's side and
                // mitres.
                this.mLastSignature.Reset();
            }

            if ((point != null) && (this.mConstraintLines != null))
            {
                if (this.mConstraintLines.Count > 0)
                {
                    // The point is first dropped onto the first constraint line. The nearest line
                    // is only chosen after the toggle offset has been applied.
                    point = this.mConstraintLines[0].PerpendicularPoint(point);

                    //
                    // check the width and possibly insert a mitre...
                    //
                    if (wallTool != null)
                    {
                        wallThickness = wallTool.GetElementWidth();
                    } // End if...
                    else
                    {
                        // Without a wall tool, the opening's own width is used as the clearance. A
                        // non-opening element falls back to a width of 1.
                        wallThickness = (opening != null) ? opening.Width : 1;
                    } // End if...
                    // The toggle offset is added here and subtracted again just before the
                    // successful return, so the caller gets the point back in its own reference.
                    point = point + tool.ToggleOffset; // Toggle for side here...

                    // A clone is taken so that moving the mitred ends below does not change the
                    // stored constraint lines.
                    line = (Line3)this.mConstraintLines.GetNearestLine(point).Clone();

                    // v6.3.3 - 23-Apr-2008 - Bug fixes in mitre calculation routine.
                    m1 = line.p1.Tag as WallMitreInfo;
                    if (m1 != null)
                    {
                        if (m1.HasMitre)
                        {
                            // At a mitred start, p1 is moved to the mitre's position on the axis
                            // and then pulled back along the line by the mitre axis length. Abs
                            // makes the shortening the same whichever sign the length carries.
                            line.p1.x = m1.PosAxis.x;
                            line.p1.y = m1.PosAxis.y;
                            line.Extend(-Util.Abs(m1.MitreAxisLength), 0); // Extend away from insertion wall

                        } // End if...
                    } // End if...

                    m2 = line.p2.Tag as WallMitreInfo;
                    if (m2 != null)
                    {
                        if (m2.HasMitre)
                        {
                            line.p2.x = m2.PosAxis.x;
                            line.p2.y = m2.PosAxis.y;
                            line.Extend(0, -Util.Abs(m2.MitreAxisLength)); // Extend away from insertion wall

                        } // End if...
                    } // End if...

                    isLeftSide = false;
                    isLeftAllowed = false;
                    isRightAllowed = false;
                    if (opening != null)
                    {
                        // Determine the dominant side of the insertion wall based upon the line's direction
                        Vector3 v;
                        Vector2 v2;

                        // A point at the middle of the line is offset by the opening's reference
                        // normal. Which side of p1→p2 it lands on tells whether the opening faces
                        // left of the line.
                        v = line.CreateCollinearPointEx(0.5);
                        v2 = new Vector2(v);
                        v2.Translate(opening.RefNormal.x, opening.RefNormal.y);
                        isLeftSide = v2.OnLeftSide(new Vector2(line.p1), new Vector2(line.p2));

                        if (openingProps != null)
                        {
                            if (isLeftSide == true)
                            {
                                isRightAllowed = openingProps.MitreRightAllowed;
                                isLeftAllowed = openingProps.MitreLeftAllowed;
                            } // End if...

                            else
                            {
                                // When the opening faces the right side, its left and right mitre
                                // permissions are swapped so they match the line's own left and
                                // right ends.
                                isRightAllowed = openingProps.MitreLeftAllowed;
                                isLeftAllowed = openingProps.MitreRightAllowed;
                            } // End if...
                        } // End if...
                    } // End if...

                    lineLength = line.Length;
                    // An element wider than the line cannot fit. It is parked at the middle of the
                    // line and marked invalid. The method still returns true, so the point is
                    // constrained but cannot be picked.
                    if (wallThickness > lineLength)
                    {
                        // Cannot fit the insertion element here.
                        Vector3 v;

                        v = line.CreateCollinearPointEx(0.5);
                        point.x = v.x;
                        point.y = v.y;
                        validPosition = false;
                        return true;

                    } // End if...
                    // The parameter band keeps half the element width clear of each end. For
                    // example, width 0.9 on a line 3.0 long gives lowerBoundary 0.15 and
                    // upperBoundary 0.85.
                    lowerBoundary = 0.5 * wallThickness/lineLength;
                    upperBoundary = 1.0 - lowerBoundary;

                    // t receives the point's projection parameter along the line, with 0 at p1 and
                    // 1 at p2.
                    line.OnLineSegment(point, float.Epsilon, out t); // project our point "point" onto the target line
                    if ((t < lowerBoundary) ||
                        (t > upperBoundary))
                    {
                        // We are close but not within the band, adjust the boundary and set new point
                        Vector3 v = null;

                        // The following allows an AEC element to be inserted outside
                        // of the current azimuth plane in order to resolve the following scenario:
                        // -----------------------------------------------------------------------
                        //   |                       |                                     |
                        //   |                       |                                     |
                        //   |                       |                                     |
                        //   |AA                     |BA                               AA  |
                        // --|BB---------------------|CC---------------------------------BB-|-
                        //                                                      BA
                        // In the above scenario the mouse pointer moves from left to right. A wall insertion occurs
                        // at AA to BB and begins to snap to BA to CC. The issue comes around at BA where CC will ...
                        // attempt to snap. Since the distance is close to BA, it ends up constraining to a non-zero
                        // azimuth, since the perpendicular distance from BA to the constraint line (at a non-zero ...
                        // azimuth is less than the tolerance to adjust to the immediate right corner. The following ...
                        // results in a second wall being inserted at z = 0.284 (or whatever vertical non-zero azimuth...
                        // that exists at that point (wacky but true). This is solved as follows:
                        if (t < lowerBoundary)
                        {
                            // Insert an auto mitre in the left corner of the opening, since it is close to the left corner of the wall

                            // v7.0.8.0 - 23-Jan-2011 - ENHANCEMENT - Modified the way the logic below operates.
                            if ((isLeftAllowed == true) &&
                                (m1 != null) &&
                                (openingProps != null))
                            {
                                double adjMitreLength;

                                // The mitre goes on the opening's right or left depending on its
                                // side. Which of RabbetDepth and Depth minus RabbetDepth is passed
                                // depends on both that side and the sign of the mitre axis length.
                                if (isLeftSide == false)
                                {
                                    openingProps.MitreInfoRight = m1;
                               
                                    if (m1.MitreAxisLength < 0)
                                        adjMitreLength = m1.GetMitreLength(opening.Depth - openingProps.RabbetDepth, opening.Depth);
                                    else
                                        adjMitreLength = m1.GetMitreLength(openingProps.RabbetDepth, opening.Depth);

                                } // End if...

                                else
                                {
                                    openingProps.MitreInfoLeft = m1;

                                    if (m1.MitreAxisLength < 0)
                                        adjMitreLength = m1.GetMitreLength(openingProps.RabbetDepth, opening.Depth);
                                    else
                                        adjMitreLength = m1.GetMitreLength(opening.Depth - openingProps.RabbetDepth, opening.Depth);

                                } // End else...

                                // The mitre length reduces the clearance, so the opening can slide
                                // closer to the corner. For example, width 0.9, mitre 0.1 and
                                // length 3.0 give (0.45 - 0.1) / 3 ≈ 0.117.
                                lowerBoundary = (0.5 * wallThickness - Util.Abs(adjMitreLength)) / lineLength;
                            } // End if...

                            // Without an allowed mitre, the point clamps to the unadjusted
                            // boundary.
                            v = line.CreateCollinearPointEx(lowerBoundary);
                        } // End if...

                        else if (t > upperBoundary)
                        {
                            // Insert an auto mitre in the right corner of the opening, since it is close to the right corner of the wall

                            // v7.0.8.0 - 23-Jan-2011 - ENHANCEMENT - Modified the way the logic below operates,
                            // but ensures the same results.
                            if ((isRightAllowed == true) &&
                                (m2 != null) &&
                                (openingProps != null))
                            {
                                double adjMitreLength = 0;

                                if (isLeftSide == false)
                                {
                                    // This mirrors the start end. Here a left-side opening takes
                                    // the mitre on its right, and the depth arguments are paired
                                    // the other way round.
                                    openingProps.MitreInfoLeft = m2;

                                    if (m2.MitreAxisLength < 0)
                                        adjMitreLength = m2.GetMitreLength(openingProps.RabbetDepth, opening.Depth);
                                    else
                                        adjMitreLength = m2.GetMitreLength(opening.Depth - openingProps.RabbetDepth, opening.Depth);

                                } // End if...

                                else
                                {
                                    openingProps.MitreInfoRight = m2;

                                    if (m2.MitreAxisLength < 0)
                                        adjMitreLength = m2.GetMitreLength(opening.Depth - openingProps.RabbetDepth, opening.Depth);
                                    else
                                        adjMitreLength = m2.GetMitreLength(openingProps.RabbetDepth, opening.Depth);

                                } // End else...

                                // The upper boundary moves toward 1 by the same mitre allowance as
                                // the lower one, measured from the end of the line.
                                upperBoundary = 1 - ((0.5 * wallThickness - Util.Abs(adjMitreLength)) / lineLength) ;
                            } // End if...

                            v = line.CreateCollinearPointEx(upperBoundary);
                        } // End if...

                        // If no clamp point was produced, the point stays where it is.
                        if (v == null) v = new Vector3(point); // Just in case...
                        point.CopyValuesFrom(v); // Adjust the point
                    } // End if...

                    signature.IsLeftSide = isLeftSide;
                    if (openingProps != null)
                    {
                        signature.HasLeftMitre = (openingProps.MitreInfoLeft != null);
                        signature.HasRightMitre = (openingProps.MitreInfoRight != null);
                    } // End if...

                    // The solid geometry is rebuilt only when RequiresRebuild reports a relevant
                    // change. A side flip with no mitres only updates the stored signature.
                    if (this.mLastSignature != signature)
                    {
                        if (this.mLastSignature.RequiresRebuild(signature))
                        {
                            this.mCursoringObject.ConstructSolidGeometry();
                        
                            tool.UpdateAllViews(ViewUpdateReason.ReplaceCursor);
                        } // End if...
                    } // End if...
                    // The state is copied, not the reference, so the next call compares against
                    // this call's values.
                    this.mLastSignature.CopyFrom(signature);

                    point = point - tool.ToggleOffset; // We've been projecting onto reference system, so must re-toggle

                    return true;
                } // End if...
            } // End if...

            return false;
        }

        /// <summary>
        /// Indicates that the constrait has been activated.
        /// </summary>
        /// <param name="tool">The driving tool.</param>
        /// <remarks>
        /// <para>Modified.</para>
        /// <para>v7.0.0 - 18-Aug-2009 - Fixed bug where we were using IF ~ THEN instead of IF... ELSE.</para>
        /// <para>v7.8.0 - 24-Jun-2011 - ENHANCEMENT - Made more generic and added Tool input.</para>
        /// </remarks>
        public override void OnToolActivate(Tool tool)
        {
            base.OnToolActivate(tool);
            
            // Only tools that are not wall tools mark the preset wall transparent on activation.
            // Wall tools get transparency through AfterEnteringWall.
            if ((tool is WallElementTool) == false)
            {
                if (mCurrentParentWall != null)
                {
                    mCurrentParentWall.TransparentVisualization = true;
                } // End if...
            } // End if...
        }

        /// <summary>
        /// Called when this <see cref="T:ToolConstraint"/> is no longer the active constraint to the <see cref="T:Tool"/>.
        /// </summary>
        /// <param name="tool">The <see cref="T:Tool"/> telling us to try and do something.</param>
        /// <remarks>
        /// <para>Modified.</para>
        /// <para>v7.8.0 - 24-Jun-2011 - ENHANCEMENT - Made more generic and added Tool input.</para>
        /// </remarks>
        public override void OnToolDeactivate(Tool tool)
        {
            base.OnToolDeactivate(tool);

            if (mCurrentParentWall != null)
            {
                mCurrentParentWall.TransparentVisualization = false;
            } // End if...
        }

        /// <summary>
        /// The wall the element is currently inserted into.
        /// </summary>
        public BaseWall InsertionWall
        {
            get { return this.mCurrentParentWall; }
        }

        /// <summary>
        /// Provides access to the constraint lines.
        /// </summary>
        public Line3List ConstraintLines
        {
            get { return this.mConstraintLines; }
        }

        /// <summary>
        /// Indicates whather the insertion point on the insertion wall is valid or not.
        /// </summary>
        /// <remarks>
        /// <para>Modified.</para>
        /// <para>v7.0.0 - 19-Aug-2009 - Name change.</para>
        /// 
        /// </remarks>
        public bool ValidPosition
        {
            get { return this.validPosition; }
        }

        /// <summary>
        /// Identifies the wall under the given point.
        /// </summary>
        /// <param name="point">The point to test.</param>
        /// <returns>True if the parent wall has changed, otherwise false.</returns>
        /// <remarks>
        /// <para>Modified.</para>
        /// <para>v7.0.0 - 18-Aug-2009 - We now use the inserted element instead of ...
        /// the tool to identify a parent wall, via the tool's type. We also check to 
        /// make sure all DC and WC points are valid by parsing the tool's check vector.
        /// </para>
        /// <para>v7.0.0 - 19-Aug-2009 - Name change. Added call to update toggle offsets.</para>
        /// </remarks>
        public bool IdentifyWall(Vector3 point)
        {
            bool isFound;
            BaseWall oldParentWall;
            ObjectDetectionArgs detectionArgs;
            IViewMapGeo viewmap;

            isFound = false;
            oldParentWall = this.mCurrentParentWall;
            // IdentifyWall sets this to true before searching. ConstrainPoint then recomputes it
            // from whether a parent wall was found.
            validPosition = true;

            // We've already checked for validity of DC/WC point via tool...
            detectionArgs = new ObjectDetectionArgs();
            // Only BaseWall itself is matched, because CheckBaseTypes is false.
            detectionArgs.IncludeTypes.Add(typeof(BaseWall));
            detectionArgs.CheckBaseTypes = false;

            // Set foil...
            detectionArgs.ActiveFoil = this.mParentTool.Foil;

            viewmap = this.mParentTool.CurrentViewMap as IViewMapGeo;
            if (viewmap != null)
            {
                this.IdentifyWall(point, detectionArgs, viewmap);
            } // End if...

            //Check we haven't accidently picked the cursoring object
            if (this.mCurrentParentWall != null)
            {
                // A wall that does not report IsInsertionWall is dropped. This covers the case
                // where the element being placed is itself picked.
                if (this.mCurrentParentWall.IsInsertionWall == false)
                {
                    this.mCurrentParentWall = null;
                } // End if...
            } // End if...

            // The return value is true only when the wall changes. Both the leave handler and the
            // enter handler run on a switch, with leaving first.
            if ((oldParentWall == null) &&
                (this.mCurrentParentWall != null))
            {
                // Just cause our insertion passes through a wall
                AfterEnteringWall();

                isFound = true;

            } // End if...

            else if ((oldParentWall != null) &&
                (this.mCurrentParentWall == null))
            {
               
                BeforeLeavingWall(oldParentWall);

                isFound = true;

            } // End if...

            else if ((oldParentWall != null) &&
                (this.mCurrentParentWall != null))
            {
                if (oldParentWall != this.mCurrentParentWall)
                {
                    BeforeLeavingWall(oldParentWall);
                    AfterEnteringWall();

                    isFound = true;

                } // End if...
            } // End if...

            // The toggle offsets are refreshed only when the opening's reference normal has
            // actually changed.
            if (this.DetermineValidity() == true)
            {
                WallElementTool tool;

                tool = this.mParentTool as WallElementTool;
                if (tool != null)
                {
                    tool.UpdateToggleOffsets();
                } // End if...
            } // End if...

            return isFound;
        }

        /// <summary>
        /// Sets the current parent wall from the objects under the given point.
        /// </summary>
        /// <param name="point">The point to test.</param>
        /// <param name="detectionArgs">The detection settings.</param>
        /// <param name="viewmap">The view map to search.</param>
        private void IdentifyWall(Vector3 point, ObjectDetectionArgs detectionArgs, IViewMapGeo viewmap)
        {
            // In the top view every wall under the cursor is considered. Other views take only the
            // single object under the cursor.
            if (viewmap.ViewMan is ViewManTopView)
            {
                BaseObjectCollList objects;

                objects = viewmap.ObjectsUnderCursor(point, detectionArgs);
                if (objects != null)
                {
                    BaseWall wallFound;
                 
                    wallFound = null;

                    // The first wall found wins, except that a later dormer wall replaces it when
                    // the element being placed is a window or a door.
                    foreach (BaseObject wallOrDormer in objects)
                    {
                        BaseWall wall;

                        wall = wallOrDormer as BaseWall; // We cannot insert on roofs here
                        if (wall != null)
                        {
                            // If we found a wall, take it
                            if (wallFound == null)
                            {
                                wallFound = wall;

                            } // End if...

                            // If we find a Dormer Wall and we already found a wall, windows and doors prefer the dormer
                            else if (wall.IsDormerWall == true)
                            {
                                if ((this.mCursoringObject is BaseWindow) ||
                                    (this.mCursoringObject is BaseDoor))
                                {
                                    wallFound = wall;

                                } // End if...
                            } // End if...
                        } // End if...
                    } // End foreach...

                    this.mCurrentParentWall = wallFound;

                    return;
                } // End if...
            } // End if...
            else
            {
                this.mCurrentParentWall = viewmap.ObjectUnderCursor(point, detectionArgs) as BaseWall; // We cannot insert on roofs here
            } // End else...
        }

        /// <summary>
        /// We're outside of the wall and should ensure the proper properties are set.
        /// </summary>
        /// <remarks>
        /// <para>Added.</para>
        /// <para>v6.5.0 - 12-Jan-2009 - new.</para>
        /// <para>v7.0.0 - 18-Aug-2009 - Now depends on the type of element.</para>
        /// </remarks>
        private void BeforeLeavingWall(BaseWall lastInsertionWall)
        {
            AECElement element;

            element = this.mCursoringObject as AECElement;
            if (element != null)
            {
                element.SetInsertionParent(null);
            } // End if...

            // The element is detached and the old wall made opaque before the handlers run. The
            // lines are cleared, so ConstrainPoint returns false until a new wall is found.
            lastInsertionWall.TransparentVisualization = false;
            this.mConstraintLines.Clear();

            // Fire event...
            if (this.mDelLeavingInsertionWall != null) this.mDelLeavingInsertionWall(lastInsertionWall);
        }

        /// <summary>
        /// We're over a wall and should ensure the proper properties are set.
        /// </summary>
        /// <remarks>
        /// <para>Added.</para>
        /// <para>v6.5.0 - 12-Jan-2009 - new.</para>
        /// <para>v7.0.0 - 18-Aug-2009 - Now depends on the type of element.</para>
        /// </remarks>
        private void AfterEnteringWall()
        {
            AECElement element;

            element = this.mCursoringObject as AECElement;
            if (element != null)
            {
                if (this.mCurrentParentWall != null)
                {
                    element.SetInsertionParent(this.mCurrentParentWall);
                } // End if...
            } // End if...

            if (this.mCurrentParentWall != null)
            {
                this.mCurrentParentWall.TransparentVisualization = true;
            } // End if...

            // The lines are rebuilt after the parent is set, since they come from the current
            // parent wall.
            DetermineConstraintLines();

            // Fire event
            if (this.mDelEnteringInsertionWall != null) this.mDelEnteringInsertionWall();
        }

        /// <summary>
        /// Builds the constraint lines along the center line of the current parent wall.
        /// </summary>
        /// <remarks>
        /// <para>Modified.</para>
        /// <para>v6.5.0 - 12-Jan-2009 - Improved logic.</para>
        /// </remarks>
        private void DetermineConstraintLines()
        {
            WallElementTool tool;

            tool = this.mParentTool as WallElementTool;
           
            this.mConstraintLines.Clear();
            if (this.mCurrentParentWall == null) return;

            Vector2List vl = new Vector2List();

            Line2 center = new Line2(this.mCurrentParentWall.CenterLine);
            Vector2 v;
            double elevation;

            // Each right-side segment contributes a start and a stop projected onto the centre
            // line. The first start and the last stop are the centre line's own ends.
            int count = this.mCurrentParentWall.WallSides[WallSideType.Right].Segments.Count;
            for (int i = 0; i < count; i++)
            {
                WallSegment seg = this.mCurrentParentWall.WallSides[WallSideType.Right].Segments[i];

                if (i == 0)
                {
                    v = center.p1;
                } // End if...
                else
                {
                    v = center.PerpendicularPoint(seg.p1);
                } // End else...
                v.Tag = true; // Start
                vl.Add(v); // we should get 0-0.5, 0.5-1, 1-1.5, 1.5-2, etc.

                if (i == (count - 1))
                {
                    v = center.p2;
                } // End if...
                else
                {
                    v = center.PerpendicularPoint(seg.p2);
                } // End else...
                v.Tag = false; // Stop
                vl.Add(v); // we should get 0-0.5, 0.5-1, 1-1.5, 1.5-2, etc.

            } // End for i...

            // Left-side segments run the other way, so their first point is tagged as a stop at p2
            // and their last as a start at p1. This lets boundaries from both sides share one
            // list.
            count = this.mCurrentParentWall.WallSides[WallSideType.Left].Segments.Count;
            for (int i = 0; i < count; i++)
            {
                WallSegment seg = this.mCurrentParentWall.WallSides[WallSideType.Left].Segments[i];

                if (i == 0)
                {
                    v = center.p2;
                } // End if...
                else
                {
                    v = center.PerpendicularPoint(seg.p1);
                } // End else...
                v.Tag = false; // Stop
                vl.Add(v); // we should get 0-0.5, 0.5-1, 1-1.5, 1.5-2, etc.

                if (i == (count - 1))
                {
                    v = center.p1;
                } // End if...
                else
                {
                    v = center.PerpendicularPoint(seg.p2);
                } // End else...
                v.Tag = true; // Start
                int k = vl.Add(v); // we should get 0-0.5, 0.5-1, 1-1.5, 1.5-2, etc.

            } // End for i...

            // Once duplicates are removed and the points sorted by distance from p1, start and
            // stop tags alternate to mark the segments along the wall.
            vl.RemoveDuplicates(false);

            VectorDistanceComparer comparer = new VectorDistanceComparer(center.p1);
            vl.Sort(comparer);

            Line3 line = null;
            
            if (tool != null)
            {
                elevation = tool.GetInsertionLevel();
            } // End if...
            else
            {
                // Without a wall tool the elevation comes from the element's origin z. In this
                // case mCursoringObject must not be null.
                elevation = this.mCursoringObject.Transformation.Matrix.Origin.z;

            } // End else...

            // A stop that comes before any start is skipped. A repeated start overwrites the p1 of
            // the line that is still open.
            foreach (Vector2 p in vl)
            {
                bool isStart = (bool)p.Tag;

                if (isStart == true)
                {
                    if (line == null) line = new Line3();

                    line.p1.x = p.x;
                    line.p1.y = p.y;
                    line.p1.z = elevation;
                }
                else if (line != null)
                {
                    line.p2.x = p.x;
                    line.p2.y = p.y;
                    line.p2.z = elevation;

                    int i = mConstraintLines.Add(line);

                    line = null;
                } // End if...
            } // end foreach...

            // v7.0.0 - 29-Aug-2009 - FIXED - We weren't checking for lines in the collection and were crashing sometimes.
            if (this.mConstraintLines.Count < 1) return; // Something is likely wrong here.

            //
            // Determine whether any mitering is required at the outer edges of the 
            // constraint lines.
            //

            // Top-most line...
            {
                WallMitreInfo mitreInfo;

                mitreInfo = new WallMitreInfo(this.mCurrentParentWall, false);

                if (mitreInfo.HasMitre == true)
                {
                    // The wall's start mitre is placed only on the first line's p1, and the end
                    // mitre below only on the last line's p2. ConstrainPoint reads these through
                    // Tag.
                    this.mConstraintLines[0].p1.Tag = mitreInfo;

                } // End if...
            } // End others...

            // Bottom-most line...
            {
                WallMitreInfo mitreInfo;

                mitreInfo = new WallMitreInfo(this.mCurrentParentWall, true);

                if (mitreInfo.HasMitre == true)
                {
                    this.mConstraintLines[this.mConstraintLines.Count - 1].p2.Tag = mitreInfo;

                } // End if...
            } // End others...
        }

        /// <summary>
        /// Checks to make sure we are within the range of a wall element.
        /// </summary>
        /// <returns>True if the reference normal of the inserted opening has changed, otherwise false.</returns>
        private bool DetermineValidity()
        {
            BaseOpening element;

            if ((this.mCurrentParentWall == null) || 
                (this.mCurrentParentWall.WallSides == null)) return false;

            element = this.mCursoringObject as BaseOpening;
            if (element != null)
            {
                Vector3 prev;
                Vector3 point;
                Line2 line;
                Vector2 test;
                Vector3 aziNormal;
                WallSide side;
             
                prev = new Vector3(element.RefNormal);

                point = mParentTool.CurrentViewMap.DCtoWC(mParentTool.CurrentPixPoint);

                line = new Line2(this.mCurrentParentWall.CenterLine);

                test = new Vector2(point);
                if (mParentTool.CurrentViewMap is ViewMap3D)
                {
                    test.x = mParentTool.CurrentPoint.x;
                    test.y = mParentTool.CurrentPoint.y;

                } // End if...

                // A point lying on the centre line has no side, so the normal is left as it is.
                if (test.OnLineSegment(line.p1, line.p2) == true) return false;

                if (line.OnLeftSide(test) == true)
                {
                    side = this.mCurrentParentWall.WallSides[WallSideType.Left];

                } // End if...

                else
                {
                    side = this.mCurrentParentWall.WallSides[WallSideType.Right];

                } // End else...

                aziNormal = side.GetNormal();
                // The opening's reference normal takes on the normal of the wall side under the
                // cursor. The return value reports whether it changed.
                element.RefNormal.CopyValuesFrom(aziNormal);

                return (prev.NearEqual(element.RefNormal) == false);
            } // End if...

            return false;
        }

        #endregion

        // The side and mitre state last applied to the cursoring object, used to detect changes.
        private readonly WallConstraintSignature mLastSignature = new WallConstraintSignature();
    } // End of class...

    // Holds the side and mitre state of an opening being inserted into a wall,
    // according to the "RefNormal" setting of the opening.
#pragma warning disable 660,661
    internal class WallConstraintSignature : System.ICloneable
#pragma warning restore 660,661
    {
        // Indicates whether the opening lies on the left side of the constraint line.
        public bool IsLeftSide;

        // Indicates whether a mitre is inserted at the left of the opening.
        public bool HasLeftMitre;

        // Indicates whether a mitre is inserted at the right of the opening.
        public bool HasRightMitre;

        public WallConstraintSignature()
        {
            // A new signature starts in the same state as a reset: not left, with no mitres.
            this.Reset();
        } // End of method...

        public WallConstraintSignature(WallConstraintSignature source)
        {
            this.IsLeftSide = source.IsLeftSide;
            this.HasLeftMitre = source.HasLeftMitre;
            this.HasRightMitre = source.HasRightMitre;
        } // End of method...

        public object Clone()
        {
            return (new WallConstraintSignature(this));
        } // End of method...

        public void Reset()
        {
            this.IsLeftSide = false;
            this.HasLeftMitre = false;
            this.HasRightMitre = false;
        } // End of method...

        public void CopyFrom(WallConstraintSignature source)
        {
            if ((object)source == null) throw new Brivelin.PrilaZo.BaseArgumentNullException(A.PP.L(4575));
            // Copying onto itself is a no-op.
            if (object.ReferenceEquals(source, this)) return;

            source.CopyTo(this);
        } // End of method...

        public void CopyTo(WallConstraintSignature destination)
        {
            if ((object)destination == null) throw new Brivelin.PrilaZo.BaseArgumentNullException(A.PP.L(4369));
            // Copying onto itself is a no-op.
            if (object.ReferenceEquals(destination, this)) return;

            destination.IsLeftSide = this.IsLeftSide;
            destination.HasLeftMitre = this.HasLeftMitre;
            destination.HasRightMitre = this.HasRightMitre;
        } // End of method...

        public bool RequiresRebuild(WallConstraintSignature other)
        {
            // Any change in the mitres needs a rebuild. A side change needs one only while a mitre
            // exists.
            if ((this.HasLeftMitre != other.HasLeftMitre) ||
                (this.HasRightMitre != other.HasRightMitre))
            {
                return true;
            } // End if...

            if (this.IsLeftSide != other.IsLeftSide)
            {
                if ((this.HasLeftMitre == true) ||
                    (this.HasRightMitre == true))
                {
                    return true;
                } // End if...
            } // End if...

            return false;
        } // End of method...

        public static bool operator ==(WallConstraintSignature left, WallConstraintSignature right)
        {
            // Reference equality is checked first so that two nulls compare equal. A single null
            // then compares unequal, and Equals is never called on null.
            if (object.ReferenceEquals(left, right) == true) return true;
            if (((object)left == null) || ((object)right == null)) return false;

            return (left.Equals(right));
        } // End of method...

        public static bool operator !=(WallConstraintSignature left, WallConstraintSignature right)
        {
            return ((left == right) == false);
        } // End of method...

        public override bool Equals(object obj)
        {
            if (obj == null) return false;

            WallConstraintSignature t = obj as WallConstraintSignature;

            if ((t != null) && 
                (this.IsLeftSide == t.IsLeftSide) &&
                (this.HasLeftMitre == t.HasLeftMitre) &&
                (this.HasRightMitre == t.HasRightMitre))
            {
                return true;
            } // End if...

            return false;
        } // End of method...

        public override int GetHashCode()
        {
            // XOR of three booleans collides often, for example (true, true, false) and (false,
            // false, false). It is still consistent with Equals.
            return (this.IsLeftSide.GetHashCode() ^
                this.HasLeftMitre.GetHashCode() ^
                this.HasRightMitre.GetHashCode());
        } // End of method...
    } // End of class...
} // End of namespace...
