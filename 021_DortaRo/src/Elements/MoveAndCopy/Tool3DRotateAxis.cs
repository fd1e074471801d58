/*
 * Rotates objects about a user-drawn axis in four clicks counted by stepCount. Steps 2 and 3 write
 * the axis end points into rotationAxis. Step 4 builds handlePointMatrix from the axis and turns
 * it by the reference point's angle. Step 5 takes the destination point's angle, lets DlgRotation
 * confirm or replace it, and transforms. Angles come from CalcAngleX in the handle frame's local
 * YZ plane, and GetTransformMatrix applies them with RotationX, so the rotation axis is that
 * frame's local X. ModifyCursorOnReplace draws the axis through AxisList and previews the rotation
 * at step 5.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using DortaRo.Common.Tools;

namespace DortaRo.Elements.MoveAndCopy
{
    /// <summary>
    /// Tool for rotating bars and bending planes around an axis in 3d space.
    /// </summary>
    public class Tool3DRotateAxis : Tool3DMoveCopyBase
    {
        /// <summary>
        /// Vector3 is a reference type here, so AxisStart and AxisEnd return this line's own
        /// points, and CopyValuesFrom on them edits the axis in place.
        /// </summary>
        Line3 rotationAxis = new Line3();
        /// <summary>
        /// Set from the reference point at step 4 and exposed through LastRotationPoint.
        /// </summary>
        Vector3 lastRotationPoint = new Vector3();

        internal Line3 RotationAxis { get { return rotationAxis; } }
        internal Vector3 AxisStart { get { return rotationAxis.p1; } }
        internal Vector3 AxisEnd { get { return rotationAxis.p2; } }
        internal Vector3 LastRotationPoint { get { return lastRotationPoint; } }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="foil"></param>
        /// <param name="undoText"></param>
        /// <param name="cursor"></param>
        /// <param name="exclusiveMode"></param>
        public Tool3DRotateAxis(Document doc,
                                BFoil foil,
                                string undoText,
                                Cursor cursor,
                                ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        {
            // mainStatusText is set only if the base constructor left stepCount at 2.
            if (2 == this.stepCount)
                mainStatusText = ResourceHelper.GetString("StatusText_RtA");//Tool3DRotateAxis
        }

        /// <summary>
        /// Calculate angle on the plane XYZ.
        /// </summary>
        /// <param name="p3"></param>
        /// <returns></returns>
        public double CalcAngleX(Vector3 p3)
        {
            // Maps p3 into the handle frame and returns the negated Util.Atan2 of its local (z,
            // y). A point within 0.0001 of the local X axis returns 0; for example, a local (5,
            // 0.00005, 0) has length 0.00005 in the YZ plane.
            double result = 0.0;
            Vector3 p = Matrix34.Invert(this.handlePointMatrix).MultPoint(p3);
            Vector2 v = new Vector2(p.y, p.z);
            if (v.Length > 0.0001)
                result = -Util.Atan2(v.y, v.x);
            return result;
        }

        /// <summary>
        /// Modify cursor on replace.
        /// </summary>
        /// <param name="viewMap"></param>
        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            base.ModifyCursorOnReplace(viewMap);
            cursorShowSolids = false;
            if (3 == stepCount)
            {
                // At step 3 a rubber-band axis runs from the start point to the cursor; it is left
                // out while the two are within 0.0001, so no zero-length line is drawn.
                this.AxisList.Clear();
                if (AxisStart.GetDistanceTo(this.TargetPoint) > 0.0001)
                    this.AxisList.Add(new Line3(AxisStart, this.TargetPoint));
            }
            if (4 == stepCount || 5 == stepCount)
            {
                this.AxisList.Clear();
                // From step 4 on, the fixed axis is shown instead of the rubber band.
                int index1 = this.AxisList.Add(RotationAxis);
            }
            if (5 == this.stepCount)
            {
                // At step 5 the cursor's angle drives a live deltaTrans preview through
                // GetTransformMatrix.
                this.angle = CalcAngleX(this.targetPoint);
                this.deltaTrans = GetTransformMatrix();
                cursorShowSolids = true;
            }
        }

        /// <summary>
        /// Set status bar text.
        /// </summary>
        public override void SetStatusbarText()
        {
            base.SetStatusbarText();
            if (2 == this.stepCount)
            {
                Application.StatusbarText = ResourceHelper.GetString("StatusText_RtA2");//Tool3DRotateAxis
                return;
            }
            else if (3 == this.stepCount)
            {
                Application.StatusbarText = ResourceHelper.GetString("StatusText_RtA3");//Tool3DRotateAxis
                return;
            }
            else if (4 == this.stepCount)
            {
                Application.StatusbarText = ResourceHelper.GetString("StatusText_DIP4");//Tool3DMoveInPlane
                return;
            }
            else if (5 == this.stepCount)
            {
                Application.StatusbarText = ResourceHelper.GetString("StatusText_RtA5");//Tool3DRotateAxis
                return;
            }
            else
            {
                Application.StatusbarText = this.mainStatusText;
                return;
            }
        }

        /// <summary>
        /// Create new cursor.
        /// </summary>
        public override void CreateCursor()
        {
            this.cursor = new Cursor3dRotateAxis(this);
        }

        /// <summary>
        /// Calculate transformation matrix.
        /// </summary>
        /// <returns></returns>
        protected override Matrix34 GetTransformMatrix()
        {
            // Rotates the handle frame about its local X by angle, then returns that rotation
            // relative to the handle frame; with angle 0 the destination equals the handle and the
            // result is the identity.
            this.destinationMatrix = Matrix34.RotationX(this.angle) * this.handlePointMatrix;
            return Matrix34.Invert(this.handlePointMatrix) * this.destinationMatrix;
        }

        /// <summary>
        /// Process mouse input data.
        /// </summary>
        /// <param name="point"></param>
        /// <returns></returns>
        protected override Result TransferPoint(Vector3 point)
        {
            try
            {
                Result result = base.TransferPoint(point);
                // AxisList is cleared on every click, and ModifyCursorOnReplace refills it for the
                // current step.
                this.AxisList.Clear();
                // 1st input is rotation axis p1
                if (2 == this.stepCount)
                {
                    SetTargetPoint(CurrentViewMap as ViewMapGeo);
                    AxisStart.CopyValuesFrom(targetPoint);
                    // P1 gets its own clone, so later writes to targetPoint leave it unchanged.
                    P1 = targetPoint.Clone() as Vector3;
                    // now start 2nd instructions
                    this.stepCount = 3;
                    UniversalCursor3D.CursorFlags = 0;
                    UniversalCursor3D.CursorFlags = global::DortaRo.Common.Tools.Cursor3dUniversalFlags.crosswire |
                        global::DortaRo.Common.Tools.Cursor3dUniversalFlags.barEleTwoPoints |
                        global::DortaRo.Common.Tools.Cursor3dUniversalFlags.noRubberBand;
                }
                // 2nd input is rotation axis p2
                else if (3 == this.stepCount)
                {
                    SetTargetPoint(CurrentViewMap as ViewMapGeo);
                    AxisEnd.CopyValuesFrom(targetPoint);
                    // now start 3rd instructions
                    this.stepCount = 4;
                    UniversalCursor3D.CursorFlags = 0;
                    UniversalCursor3D.CursorFlags = global::DortaRo.Common.Tools.Cursor3dUniversalFlags.crosswire |
                        global::DortaRo.Common.Tools.Cursor3dUniversalFlags.barEleTwoPoints |
                        global::DortaRo.Common.Tools.Cursor3dUniversalFlags.noRubberBand;
                }
                // 3rd input is reference point
                else if (4 == this.stepCount)
                {
                    // Builds the handle frame from the two axis points; if no matrix results, the
                    // tool returns to step 3 so the axis end can be picked again.
                    this.handlePointMatrix = Matrix34.FromTwoPoints(AxisStart, AxisEnd);
                    if (null == handlePointMatrix)
                    {
                        this.stepCount = 3;
                        return Result.Done;
                    }
                    // The reference point's angle is folded into the handle frame, so the angles
                    // measured at step 5 are relative to this rotated frame.
                    this.angle = CalcAngleX(TargetPoint);
                    this.handlePointMatrix = Matrix34.RotationX(this.angle) * this.handlePointMatrix;
                    this.lastRotationPoint.CopyValuesFrom(TargetPoint);
                    this.stepCount = 5;
                    UniversalCursor3D.CursorFlags = 0;
                    UniversalCursor3D.CursorFlags = global::DortaRo.Common.Tools.Cursor3dUniversalFlags.crosswire |
                        global::DortaRo.Common.Tools.Cursor3dUniversalFlags.barEleTwoPoints |
                        global::DortaRo.Common.Tools.Cursor3dUniversalFlags.noRubberBand;
                }
                // 4th input is destination point
                else if (5 == this.stepCount)
                {
                    SetTargetPoint(CurrentViewMap as ViewMapGeo);
                    // Provisional angle from the click; the dialog may replace it with dlg.Angle
                    // before the transform.
                    this.angle = CalcAngleX(TargetPoint);
                    DlgRotation dlg = new DlgRotation(this);
                    if (System.Windows.Forms.DialogResult.OK == dlg.ShowDialog())
                    {
                        this.angle = dlg.Angle;
                        TransformObjects();
                    }
                    // The tool resets whether the dialog is confirmed or cancelled.
                    return ResetTool();
                }
                else
                    return ResetTool();
                return Result.Done;
            }
            catch
            {
                // Any exception aborts the tool without logging.
                return Result.Abort;
            }
        }
    }
}
