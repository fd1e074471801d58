/*
 * Moves objects from a reference plane onto a destination plane in a sequence driven by the
 * inherited stepCount. Step 2 picks the reference surface and its normal. Step 3 picks the handle
 * point and builds handlePointMatrix from it. Step 4 picks the destination surface. Step 5 picks
 * the destination point and opens a translation dialog before TransformObjects. While the cursor
 * moves, ModifyCursorOnReplace previews deltaTrans as the inverse handle matrix times a
 * destination matrix. In a 2D view, OnDataReceived skips the step 2 surface pick, and step 3 takes
 * both planes from a single click, jumping straight to step 5.
 */
using System;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace DortaRo.Elements.MoveAndCopy
{
    /// <summary>
    /// Tool for moving bars and bending planes located on a commom reference plane in 3d space.
    /// </summary>
    public class Tool3DMoveInPlane : Tool3DMoveCopyBase
    {
        /// <summary>
        /// Filled from the surface hit at step 2, or at step 3 in 2D, and used to orient the handle
        /// frame at the picked point.
        /// </summary>
        Vector3 referenceNormal = new Vector3();   // reference normal
        /// <summary>
        /// Filled at step 4, or at step 3 in 2D, and used to orient the destination frame at step
        /// 5.
        /// </summary>
        Vector3 destinationNormal = new Vector3(); // destination normal
        BaseObject referenceObject;                // reference object
        BaseObject destinationObject;              // destination object

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="foil"></param>
        /// <param name="undoText"></param>
        /// <param name="cursor"></param>
        /// <param name="exclusiveMode"></param>
        public Tool3DMoveInPlane(Document doc,
                                BFoil foil,
                                string undoText,
                                Cursor cursor,
                                ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        {
            // Shown by SetStatusbarText for every step outside 2 to 5.
            mainStatusText = ResourceHelper.GetString("StatusText_DIP");//Tool3DMoveInPlane
        }

        /// <summary>
        /// Modify cursor.
        /// </summary>
        /// <param name="viewMap"></param>
        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            base.ModifyCursorOnReplace(viewMap);
            try
            {
                // The preview stays hidden unless a branch below sets cursorShowSolids back to
                // true.
                cursorShowSolids = false;

                // 2nd (reference normal)
                if (2 == stepCount)
                {
                    // select normal
                    UniversalCursor3D.CursorFlags = 0;
                    // At step 2 the cursor tracks the surface under it, so the next click can
                    // yield a reference plane.
                    UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.surfaceUnderCursor;
                }
                else if (3 == stepCount)
                {
                    cursorShowSolids = true;
                }
                // 4th (destination normal)
                else if (4 == stepCount && null != handlePointMatrix)
                {
                    // select normal
                    Matrix34 m2 = GetPlaneMatrixUnderCursor(this, currentPoint);
                    if (null != m2)
                    {
                        // Expresses the hovered plane frame relative to the handle frame; if m2
                        // equals handlePointMatrix the product is the identity and the preview
                        // does not move.
                        deltaTrans = Matrix34.Invert(handlePointMatrix) * m2;
                        cursorShowSolids = true;
                    }
                    else
                        cursorShowSolids = false;
                }
                else if (5 == stepCount && null != destinationMatrix)
                {
                    // Rebuilds the destination frame at the live TargetPoint from the object and
                    // normal stored at step 4, so the preview follows the cursor.
                    destinationMatrix = SetPlaneMatrix(destinationObject, TargetPoint, this.destinationNormal);
                    deltaTrans = Matrix34.Invert(handlePointMatrix) * destinationMatrix;
                    cursorShowSolids = true;
                }
            }
            catch
            {
                // Any failure while previewing only hides the preview and does not propagate out
                // of the cursor update.
                cursorShowSolids = false;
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
                Application.StatusbarText = ResourceHelper.GetString("");
                return;
            }
            else if (4 == stepCount)
            {
                Application.StatusbarText = ResourceHelper.GetString("");
                return;
            }
            else if (5 == stepCount)
            {
                Application.StatusbarText = ResourceHelper.GetString("");
                return;
            }
            else
            {
                // Steps outside 2 to 5 fall back to the tool's main prompt.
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
            // A 2D view gives no surface normal to pick, so step 2 is skipped and the crosswire is
            // set up for step 3 directly.
            if (2 == stepCount && Application.ActiveViewMan is ViewMan2D)
            {
                // 1st, now reference normal instruction
                stepCount = 3;
                UniversalCursor3D.CursorFlags = 0;
                UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.crosswire;
                UniversalCursor3D.CursorFlags |= Common.Tools.Cursor3dUniversalFlags.crossWireBoxWithoutCoordinateSymbol;
            }
            else
            {
                // reset
                UniversalCursor3D.CursorFlags = 0;
                // In every other case the cursor goes back to surface-under-cursor picking.
                UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.surfaceUnderCursor;
            }
            SetStatusbarText();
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
                // The base call's result is discarded; the return value below comes from this
                // tool's own step handling.
                base.TransferPoint(point);
                if (2 == stepCount)
                {
                    // Clearing referencePlane first ensures a plane from an earlier pick cannot be
                    // taken for a hit on this click.
                    referencePlane = null;
                    bool result = SetReferencePlane(point);
                    // Records the object owning the picked surface, which later feeds
                    // SetPlaneMatrix together with the normal.
                    referenceObject = Common.Tools.CadTool3dUniversal.FindParentObj(this) as BaseObject;
                    // Without a surface hit, stepCount stays at 2 and Done is returned, so the
                    // user can click again.
                    if (null != this.referencePlane)
                        referenceNormal.CopyValuesFrom(this.referencePlane.Normal);
                    else
                        return Result.Done;

                    stepCount = 3;
                    UniversalCursor3D.CursorFlags = 0;
                    UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.crosswire;
                    UniversalCursor3D.CursorFlags |= Common.Tools.Cursor3dUniversalFlags.crossWireBoxWithoutCoordinateSymbol;
                    // now start 1st instructions
                    SetStatusbarText();
                }
                // prepare for the 2nd instruction
                else if (3 == stepCount)
                {
                    // In 2D, the reference plane and object come from this same click, because
                    // step 2 was skipped.
                    if (Application.ActiveViewMan is ViewMan2D)
                    {
                        referencePlane = null;
                        bool result = SetReferencePlane(point);
                        referenceObject = Common.Tools.CadTool3dUniversal.FindParentObj(this) as BaseObject;
                        if (null != this.referencePlane)
                            referenceNormal.CopyValuesFrom(this.referencePlane.Normal);
                    }
                    SetTargetPoint(CurrentViewMap as ViewMapGeo);
                    // The handle frame sits at the picked point and is oriented by the reference
                    // normal; later deltaTrans values are relative to it.
                    handlePointMatrix = SetPlaneMatrix(referenceObject, TargetPoint, referenceNormal);

                    // In 2D, the same click also supplies the destination plane, so step 4 is
                    // skipped and the tool goes to step 5.
                    if (Application.ActiveViewMan is ViewMan2D)
                    {
                        referencePlane = null;
                        SetReferencePlane(point);
                        destinationObject = Common.Tools.CadTool3dUniversal.FindParentObj(this) as BaseObject;
                        if (null != this.referencePlane)
                            destinationNormal.CopyValuesFrom(this.referencePlane.Normal);
                        stepCount = 5;
                        UniversalCursor3D.CursorFlags = 0;
                        UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.crosswire;
                        SetStatusbarText();
                    }
                    else
                    {
                        // 2nd instrucrion
                        stepCount = 4;
                        // In 3D, the next click must hit a destination surface, so the cursor
                        // switches back to surface picking.
                        UniversalCursor3D.CursorFlags = 0;
                        UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.surfaceUnderCursor;
                        SetStatusbarText();
                    }
                }
                // 2nd (destination normal)
                else if (4 == stepCount)
                {
                    // Same pattern as step 2: clear, pick, and stay at this step with Done if no
                    // surface is hit.
                    referencePlane = null;
                    bool result = this.SetReferencePlane(point);
                    destinationObject = Common.Tools.CadTool3dUniversal.FindParentObj(this) as BaseObject;
                    if (null != this.referencePlane)
                        destinationNormal.CopyValuesFrom(referencePlane.Normal);
                    else
                        return Result.Done;
                    // 2nd, now reference normal instruction
                    stepCount = 5;
                    UniversalCursor3D.CursorFlags = 0;
                    UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.crosswire;
                }
                else if (5 == stepCount)
                {
                    // The final click fixes the destination frame, and the tool resets after the
                    // dialog whether or not it was confirmed.
                    SetTargetPoint(CurrentViewMap as ViewMapGeo);
                    destinationMatrix = SetPlaneMatrix(destinationObject, TargetPoint, this.destinationNormal);
                    UniversalCursor3D.CursorFlags = 0;
                    UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.crosswire;

                    DoStep5();
                    return ResetTool();
                }
                else
                    return ResetTool();

                // Steps that advance return Done, which keeps the tool waiting for the next point.
                return Result.Done;
            }
            catch (Exception Ex)
            {
                // An exception is logged at debug level with its stack trace, and the tool aborts.
                Logging.Log(this, Ex.StackTrace, LoggingType.Debug);
                return Result.Abort;
            }
        }

        /// <summary>
        /// Place dialog 2.
        /// </summary>
        protected virtual void DoStep5()
        {
            // The using block disposes the dialog; only OK copies its relative movements and
            // transforms the objects.
            using (DlgTranslations dlg = new DlgTranslations(this))
            {
                if (System.Windows.Forms.DialogResult.OK == dlg.ShowDialog())
                {
                    relMovements = dlg.RelMovements;
                    TransformObjects();
                }
            }
        }
    }
}
