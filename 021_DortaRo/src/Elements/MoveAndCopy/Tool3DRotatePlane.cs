/*
 * Rotates objects within a picked plane about its normal, in steps counted by stepCount. Step 2
 * takes the plane normal from a surface hit. Step 3 takes the rotation center, and in 2D the
 * normal too, because OnDataReceived skips step 2 there. Step 4 takes a direction point and builds
 * handlePointMatrix with origin at the center, Z along the normal and X toward the direction. Step
 * 5 measures the destination angle with CalcAngleZ in that frame, lets DlgRotation confirm or
 * replace it, and transforms. ModifyCursorOnReplace previews the rotation while step 5 is active.
 */
using System;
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
    /// Tool for rotating bars and bending planes in the XY plane around the Z axis in 3d space.
    /// </summary>
    public class Tool3DRotatePlane : Tool3DMoveCopyBase
    {
        /// <summary>
        /// Set from the picked surface and used as the Z axis of the rotation frame built at step
        /// 4.
        /// </summary>
        internal Vector3 planeNormal = new Vector3();
        /// <summary>
        /// Origin of the rotation frame, taken from the step 3 click.
        /// </summary>
        internal Vector3 rotationCenter = new Vector3();
        /// <summary>
        /// Holds the step 4 direction point, then is overwritten with the destination point at step
        /// 5.
        /// </summary>
        internal Vector3 directionPoint = new Vector3();
        internal Vector3 rotationPoint = new Vector3();

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="foil"></param>
        /// <param name="undoText"></param>
        /// <param name="cursor"></param>
        /// <param name="exclusiveMode"></param>
        public Tool3DRotatePlane(Document doc,
                                BFoil foil,
                                string undoText,
                                Cursor cursor,
                                ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        {
            mainStatusText = ResourceHelper.GetString("StatusText_RtP");//Tool3DRotatePlane
        }

        /// <summary>
        /// Modify cursor on replace.
        /// </summary>
        /// <param name="viewMap"></param>
        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            base.ModifyCursorOnReplace(viewMap);
            cursorShowSolids = false;
            if (5 == this.stepCount)
            {
                // Live preview: the cursor's angle in the frame's XY plane gives deltaTrans.
                this.angle = CalcAngleZ(this.targetPoint);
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
            if (2 == stepCount)
            {
                Application.StatusbarText = ResourceHelper.GetString("StatusText_RtCpN");
                return;
            }
            else if (3 == stepCount)
            {
                Application.StatusbarText = ResourceHelper.GetString("StatusText_RtP3"); //Tool3DRotatePlane
                return;
            }
            else if (4 == stepCount)
            {
                Application.StatusbarText = ResourceHelper.GetString("StatusText_RtP");  //Tool3DRotatePlane
                return;
            }
            else if (5 == stepCount)
            {
                Application.StatusbarText = ResourceHelper.GetString("StatusText_RtP05");//Tool3DRotatePlane
                return;
            }
            else
            {
                Application.StatusbarText = mainStatusText;
                return;
            }
        }

        /// <summary>
        /// Process received data.
        /// </summary>
        /// <param name="result"></param>
        public override void OnDataReceived(Result result)
        {
            base.OnDataReceived(result);
            // A 2D view gives no surface normal to pick, so step 2 is skipped and the rotation
            // center is requested next.
            if (2 == stepCount && Application.ActiveViewMan is ViewMan2D)
            {
                // 1st, now reference normal instruction
                stepCount = 3;
                UniversalCursor3D.CursorFlags = 0;
                UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.crosswire;
            }
            else
            {
                // reset
                UniversalCursor3D.CursorFlags = 0;
                // In every other case the cursor returns to surface-under-cursor picking for the
                // normal.
                UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.surfaceUnderCursor;
            }
            SetStatusbarText();
        }

        /// <summary>
        /// Create new cursor.
        /// </summary>
        public override void CreateCursor()
        {
            this.cursor = new Cursor3dRotatePlane(this);
        }

        /// <summary>
        /// Calculate angle on the plane XY.
        /// </summary>
        /// <param name="p3"></param>
        /// <returns></returns>
        public double CalcAngleZ(Vector3 p3)
        {
            double result = 0.0;
            // Maps p3 into the handle frame and returns the negated Util.Atan2 of its local (y,
            // x). A point within 0.0001 of the local Z axis, directly above or below the center,
            // returns 0.
            Vector3 p = Matrix34.Invert(this.handlePointMatrix).MultPoint(p3);
            Vector2 v = new Vector2(p.x, p.y);
            if (v.Length > 0.0001)
                result = -Util.Atan2(v.y, v.x);
            return result;
        }

        /// <summary>
        /// Calculate transformation matrix.
        /// </summary>
        /// <returns></returns>
        protected override Matrix34 GetTransformMatrix()
        {
            // Rotates the handle frame about its local Z by angle and returns that rotation
            // relative to the handle frame; angle 0 yields the identity.
            destinationMatrix = Matrix34.RotationZ(this.angle) * this.handlePointMatrix;
            return Matrix34.Invert(this.handlePointMatrix) * destinationMatrix;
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
                // AxisList is cleared on every click; this tool does not refill it.
                this.AxisList.Clear();
                if (2 == this.stepCount)
                {
                    referencePlane = null;
                    bool result1 = SetReferencePlane(point);
                    // Without a surface hit, stepCount stays at 2 and Done is returned, so the
                    // user can click again.
                    if (null != this.referencePlane)
                        planeNormal.CopyValuesFrom(this.referencePlane.Normal);
                    else
                        return Result.Done;
                    stepCount = 3;
                    UniversalCursor3D.CursorFlags = 0;
                    UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.crosswire;
                    SetStatusbarText();
                }
                else if (3 == stepCount)
                {
                    // In 2D, the normal comes from this same click, because step 2 was skipped.
                    if (Application.ActiveViewMan is ViewMan2D)
                    {
                        referencePlane = null;
                        bool result1 = this.SetReferencePlane(point);
                        if (null != this.referencePlane)
                            planeNormal.CopyValuesFrom(this.referencePlane.Normal);
                    }
                    SetTargetPoint(CurrentViewMap as ViewMapGeo);
                    rotationCenter.CopyValuesFrom(TargetPoint);
                    stepCount = 4;
                    UniversalCursor3D.CursorFlags = 0;
                    UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.crosswire;
                    UniversalCursor3D.CursorFlags |= Common.Tools.Cursor3dUniversalFlags.crossWireBoxWithoutCoordinateSymbol;
                }
                else if (4 == stepCount)
                {
                    SetTargetPoint(CurrentViewMap as ViewMapGeo);
                    directionPoint.CopyValuesFrom(TargetPoint);
                    // A direction point within 0.0001 of the center gives no direction, so the
                    // tool stays at step 4 and waits for another click.
                    Vector3 v = directionPoint - rotationCenter;
                    if (v.Length < 0.0001)
                        return Result.Done;
                    v.Normalize();
                    Vector3 zAxis = this.planeNormal;
                    // Y = Z x X completes a right-handed frame; X is then rebuilt as Y x Z so the
                    // direction is projected onto the plane.
                    Vector3 yAxis = Vector3.CrossProduct(zAxis, v);
                    // A direction parallel to the normal makes the cross product vanish; for
                    // example, a direction equal to the normal gives length 0, so the tool stays
                    // at step 4.
                    if (yAxis.Length < 0.0001)
                        return Result.Done;
                    yAxis.Normalize();
                    v = Vector3.CrossProduct(yAxis, zAxis);
                    Matrix4 newMatrix = new Matrix4();
                    // Origin at the center with axes v, yAxis and zAxis, so the direction point
                    // lies on the frame's local X, and CalcAngleZ measures from there within the
                    // plane.
                    newMatrix.SetCoordinateSystem(rotationCenter, v, yAxis, zAxis);

                    this.handlePointMatrix = newMatrix.GetMatrix34();
                    stepCount = 5;
                    UniversalCursor3D.CursorFlags = 0;
                    UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.crosswire;
                    UniversalCursor3D.CursorFlags |= Common.Tools.Cursor3dUniversalFlags.crossWireBoxWithoutCoordinateSymbol;
                }
                else if (5 == this.stepCount)
                {
                    SetTargetPoint(CurrentViewMap as ViewMapGeo);
                    directionPoint.CopyValuesFrom(TargetPoint);
                    // stepCount moves past 5 before the dialog opens, so a cursor update during
                    // the dialog no longer matches the step 5 preview branch.
                    this.stepCount = 6;
                    this.angle = CalcAngleZ(directionPoint);
                    // Provisional angle from the click; the dialog may replace it with dlg.Angle
                    // before the transform.
                    DlgRotation dlg = new DlgRotation(this);
                    if (System.Windows.Forms.DialogResult.OK == dlg.ShowDialog())
                    {
                        this.angle = dlg.Angle;
                        TransformObjects();
                    }
                    ResetTool();
                    // After the reset this step returns Abort rather than the result of ResetTool.
                    return Result.Abort;
                }
                else
                    return ResetTool();
                // Steps that advance return Done, which keeps the tool waiting for the next point.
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
