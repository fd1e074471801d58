/*
 * Places PsiModuleSymbol objects. On each transferred point, the tool clones the dragged module
 * and shows a modal ModulePlaceHelper dialog while the document's view managers are disabled.
 * While the dialog is open, toolTransform turns its events into mirrors, rotation, shifts or
 * toggle-offset changes on the CursorModule and redraws the cursor. On OK, the clone gets either
 * the cursor's full matrix or a plain move and rotation. It is then inserted inside one undo entry
 * and linked to the PsiDetailElement of its foil.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.PlugIns.PsiTherm.Forms;
using Brivelin.PrilaZo;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyMath.Geo2D;
using Brivelin.PlugIns.PsiTherm.V2D;
using Brivelin.CyCore.V2D;


namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    /// <summary>
    /// defines a simple ToolModule for placing PsiModuleSymbol
    /// </summary>
    public class ToolModule : ToolPlaceObject
    {
        /// <summary>
        /// Static, so every ToolModule instance shares it. The dialog's start event creates it, and
        /// timer_Elapsed closes it and sets it to null.
        /// </summary>
        static System.Timers.Timer timer;
        #region constructor and destructor


        /// <summary>
        /// Default constructor.
        /// </summary>
        /// <param name="obj">object for placing</param>
        /// <param name="doc">document</param>
        /// <param name="foil">target foil</param>
        public ToolModule(PsiModuleSymbol obj, Document doc, BFoil foil, string undoText, ExclusiveMode exclusiveMode)
            : base(obj, doc, foil, undoText, exclusiveMode)
        {

                // The cursor's reference point is the module's mutation origin for move and
                // resize.
                cursor = new CursorModule(this, obj, obj.GetMutationOrigin(Modifications.Move | Modifications.Resize));

            foreach (V2DObject item in obj.V2DObjects)
            {
                // Only V2DModuleElement parts contribute cursor lines; every other part of the
                // module is flagged DontCursorLines.
                item.DontCursorLines = !(item is V2DModuleElement);
            }
            
            IToggleOffsetProvider toggleOffsetProvider = obj as IToggleOffsetProvider;
            if (toggleOffsetProvider != null)
            {
                // Adds the module's toggle offsets to the inherited toggleOffsets list, which
                // ToggleInputMode and the prev event cycle through.
                bool changed = toggleOffsetProvider.AddToggleOffsets(toggleOffsets, Modifications.Move | Modifications.Resize);
            }
        }

        #endregion // constructor and destructor

        #region methods overrider
        protected override Tool.Result TransferPoint(Vector3 point)
        {
            // The clone is what gets inserted, so dragObject stays available for the next
            // placement. If the clone is not a PsiModuleSymbol, the tool reports Error before
            // opening any dialog.
            PsiModuleSymbol mod = dragObject.Clone() as PsiModuleSymbol;
            if (mod == null)
            {
                return Result.Error;
            }

            CursorModule cursorMod = cursor as CursorModule;
            if (cursorMod == null)
            {
                return Result.Error;
            }

            // View managers stay disabled while the modal dialog is open. hadViewMan records
            // whether the finally block must enable them again.
            bool hadViewMan = document.DisableAllViewMans(ViewManEnableToggleFlags.prv);
            Forms.ModulePlaceHelper dialog = null;
            bool entryOpen = false;
            try
            {
                dialog = new Forms.ModulePlaceHelper();
                dialog.StartPosition = FormStartPosition.Manual;

                // The dialog's angle comes from the inherited angle field, but Dx and Dy come from
                // the cursor's pending Move.
                dialog.Angle = angle;

                dialog.Dx = cursorMod.Move.x;
                dialog.Dy = cursorMod.Move.y;

                // Puts the dialog 100 pixels right of and below the view form's client origin, in
                // screen coordinates.
                Point p = CurrentViewMap.ViewForm.PointToScreen(new Point(100, 100));
                dialog.Left = p.X;
                dialog.Top = p.Y;

      

                dialog.OnTransform +=new EventHandler<ModulePlaceHelper.ModuleTransEventArgs>(toolTransform);

                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    // If a mirror, rotation or move was requested, the cursor's matrix plus a
                    // translation to the click point and toggle offset replaces the module's
                    // matrix.
                    if (cursorMod.transformationChanged) {
                        Matrix4 m = cursorMod.ApplyToCurentInitMatrix(this);
                        m = m * Matrix4.Translation(point + ToggleOffset);
                        mod.Transformation.Matrix = m;
                    }
                    else
                    {
                        Vector3 trans = point + ToggleOffset;
                        // Shifts shorter than 1e-5 are skipped, and comparing squared lengths
                        // avoids a square root. For example, (1e-6, 0, 0) has LengthSquared 1e-12,
                        // which is below 1e-10, so no move happens.
                        if (trans.LengthSquared > 1e-5 * 1e-5)
                        {
                            mod.Move(trans, false);
                        }

                        if (!Util.NearZero(angle))
                        {
                            // Rotates about the module's own origin after the move, by the
                            // inherited angle, when that angle is not near zero.
                            mod.Rotate(mod.Transformation.Matrix.Origin, Vector3.unitZ, angle, false);
                        }
                    }

                    // Clears the pending shift and rotation for the next placement; mirrors in the
                    // cursor matrix and transformationChanged keep their values.
                    cursorMod.Move.x = cursorMod.Move.y = 0;
                    cursorMod.Angle = 0;

                    // entryOpen marks the undo entry as open, so the catch block can close it if
                    // insertion fails.
                    bool invokeOpen = document.DocUndoManager.OpenEntry(UndoManager.UndoType.Default, undoText);
                    entryOpen = true;

                    // In a top view the module goes into the tool's foil; in any other view it is
                    // inserted exclusively for the start view map.
                    if (startViewMap.ViewMan is ViewManTopView)
                    {
                        document.Insert(mod, foil, Document.UndoMode.OpenEntry);
                    }
                    else
                    {
                        document.InsertExclusively(mod, startViewMap, Document.UndoMode.OpenEntry);
                    }

                    // When the module's foil has a PsiDetailElement, the module is registered with
                    // it and its bound contour is recomputed. The module is then removed from and
                    // reinserted into the view managers.
                    PsiDetailElement skin = PsiDetailElement.Find(mod.Foil);
                    if (skin != null)
                    {
                        skin.AddReferenceToSuperelement(mod);
                        skin.CalcBoundContour(null);

                        document.ViewManRemove(mod, true);
                        document.ViewManInsert(mod, true);
                    }
                    
                    entryOpen = false;
                    document.DocUndoManager.CloseEntry();
                    return Result.Ok;
                }
                // On cancel nothing is inserted, and the cursor's Move and Angle are not reset.
                return Result.NoData;
            }
            catch (System.Exception e)
            {
                // Logs the failure and closes the undo entry if one was opened, then falls through
                // to the final Error result.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                if (entryOpen)
                {
                    document.DocUndoManager.CloseEntry();
                }
            }
            finally
            {
                // The finally block runs on every path: it restores the view managers only if they
                // were disabled here, and it disposes the dialog.
                if (hadViewMan)
                {
                    document.EnableAllViewMans(true);
                }
                if (dialog != null)
                {
                    dialog.Dispose();
                }
            }
            // Reached only after an exception in the try, which reports Error.
            return Result.Error;
        }

        /// <summary>
        /// Handles ModulePlaceHelper events while the dialog is open. Every case except next and
        /// start changes the cursor and redraws it at once.
        /// </summary>
        private void toolTransform(object sender, ModulePlaceHelper.ModuleTransEventArgs e)
        {
            CursorModule cursorMod = cursor as CursorModule;
            if (cursorMod == null)
            {
                return;
            }

            switch (e.Type)
            {
                case ModulePlaceHelper.eTransformType.next:
                    this.ToggleInputMode();
                    break;
                case ModulePlaceHelper.eTransformType.prev:
                    // Steps back through the toggle offsets and wraps from the first to the last:
                    // with 3 offsets, index 0 becomes 2.
                    toggleIndex--;
                    if (toggleIndex < 0)
                    {
                        toggleIndex = (toggleOffsets.Count - 1);
                    }
                    UpdateCursor();
                    break;

                case ModulePlaceHelper.eTransformType.mirrowX:
                    cursorMod.mirrorOn_X();
                    UpdateCursor();
                    break;
                case ModulePlaceHelper.eTransformType.mirrowY:
                    cursorMod.mirrorOn_Y();
                    UpdateCursor();
                    break;

                case ModulePlaceHelper.eTransformType.start:
                    // One-shot 500 ms timer. SynchronizingObject makes Elapsed run on the view
                    // form's thread, and it refreshes the cursor once.
                    timer = new System.Timers.Timer(500);
                    timer.Elapsed += new System.Timers.ElapsedEventHandler(timer_Elapsed);
                    timer.AutoReset = false;
                    timer.SynchronizingObject = CurrentViewMap.ViewForm;
                    timer.Enabled = true;
                    break;
                case ModulePlaceHelper.eTransformType.rot:
                    // Rotation and moves mark the cursor active so TransferPoint uses the matrix
                    // path. e.Value replaces the earlier value instead of adding to it.
                    cursorMod.transformationChanged = true;
                    cursorMod.Angle = e.Value;
                    UpdateCursor();
                    break;
                case ModulePlaceHelper.eTransformType.moveX:
                    cursorMod.transformationChanged = true;
                    cursorMod.Move.x = e.Value;
                    UpdateCursor();
                    break;
                case ModulePlaceHelper.eTransformType.moveY:
                    cursorMod.transformationChanged = true;
                    cursorMod.Move.y = e.Value;
                    UpdateCursor();
                    break;
                default:

                    break;

            }

        }

        /// <summary>
        /// Runs on the UI thread of the view form, which outlives the dialog.
        /// </summary>
        private void timer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            // Releases the shared static timer before redrawing, so the next start event creates a
            // fresh one.
            timer.Close();
            timer = null;
            UpdateCursor();
        }

        /// <summary>
        /// Applies the tool's constraint stack to currentPoint, then redraws every view for a
        /// cursor update; any exception is logged and swallowed.
        /// </summary>
        public void UpdateCursor() {
            try
            {
                if (ToolConstraintStack != null)
                {
                    bool constrained = ToolConstraintStack.ConstrainPoint(this, ref currentPoint);
                }

                UpdateAllViews(ViewUpdateReason.Cursor);

            }
            catch (System.Exception e)
            {

                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }

            
        }

        #endregion

        public override Tool.Result OnMouseWheel(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            return base.OnMouseWheel(sender, e, viewMap);
        }

        public override void ToggleInputMode()
        {
            base.ToggleInputMode();
        }

        }
}
