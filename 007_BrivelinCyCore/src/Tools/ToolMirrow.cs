/*
 * Mirrors selected objects about a plane through a picked point; eAxis.x uses the normal (0, 1,
 * 0), eAxis.y the normal (1, 0, 0). The constructor collects the objects that allow the matching
 * mirror modification and hands that list to a CursorMirrow. When a point is transferred, the user
 * picks between adding mirrored copies, mirroring the originals, or cancelling, and TransferPoint
 * returns Done on each path.
 */
using System;
using System.Text;
using Brivelin.CyCore.Cursors;
using Brivelin.CyMath;
using Brivelin.CyCore.Tools.MultiSelection;
using Brivelin.CyCore.Collections;
using System.Windows.Forms;

namespace Brivelin.CyCore.Tools
{
    public class ToolMirrow : Tool
    {
        public enum eAxis
        {
            x, y
        }

        #region Constructors
        public ToolMirrow(Document doc, BFoil foil, eAxis axis, bool withReferencePoint, bool showOptionsControl, bool finishOnMouseUp)
            : base(doc, foil, null, null, ExclusiveMode.Exclusive)
        {
            this.axis = axis;
            this.withReferencePoint = withReferencePoint;
            // Switches off the base tool's working-plane restriction for this tool.
            restrictToWorkingPlane = false;
            transformableObjects = new BaseObjectCollList();

            // Only objects that can be mirrored about the tool's axis are collected; the rest of
            // the selection is ignored.
            foreach (BaseObject b in document.SelectedObjects)
            {
                if (!b.IsMutableBy(axis == eAxis.x ? Modifications.MirrowX : Modifications.MirrowY))
                    continue;

                int result = transformableObjects.Add(b);
            }

            if (startPoint != null)
                currentPoint.CopyValuesFrom(startPoint);
            // The cursor gets the filtered list, so it works only with the objects that passed the
            // mirror check.
            cursor = new CursorMirrow(this, transformableObjects, new Vector3());
        }
        #endregion

        #region Public methods
        public override Result Finish(bool aborted)
        {
            return base.Finish(aborted);
        }

        /// <summary>
        /// Base handling runs first; with nothing mirrorable the tool ends without asking. Yes
        /// inserts transformed copies through CopyAndInsert with UndoMode.CreateItem and keeps the
        /// originals, No passes the originals to MirrorObjects, and Cancel ends with no change.
        /// </summary>
        protected override Result TransferPoint(Vector3 point)
        {
            base.TransferPoint(point);
            
            if (transformableObjects.Count == 0)
                return Result.Done;
            
            DialogResult result = MessageBox.Show(
                    ResourceHelper.GetString("ToolMirrowYesNoCancel"),
                    ResourceHelper.GetString("ToolMirrowYesNoCancel.Caption"),
                    MessageBoxButtons.YesNoCancel,
                    MessageBoxIcon.Question);

            if (result == DialogResult.Cancel)
                return Result.Done;

            // Built only after Cancel has been ruled out, from the plane through the transferred
            // point.
            Matrix4 mirrowMatrix = GetMirrowMatrix(point);
            if (result == DialogResult.Yes)
            {
                //additionally mirrow
                document.CopyAndInsert(transformableObjects, mirrowMatrix, Document.UndoMode.CreateItem);
                document.SelectObjects(null, true);
            }
            else
            {
                document.MirrorObjects(transformableObjects, mirrowMatrix, true);
            }

            return Result.Done;
        }

        public override void SetStatusbarText()
        {
            Application.StatusbarText = String.Format(
                "{0}: {1}/{2}/{3}     {4}: {5}",
                ResourceHelper.GetString("ToolMove.translation"),
                Util.Round(translation.x, 2),
                Util.Round(translation.y, 2),
                Util.Round(translation.z, 2),
                ResourceHelper.GetString("ToolMove.length"),
                Util.Round(translation.Length, 2)
                );
        }

        public void InitializeConstrainPoint(Vector3 point)
        {}

        // Returns the current point for the given selection within this tool
        public Vector3 GetCurrentPoint(MultiSelectionModification selectionModification)
        {
            // Without a selection modification, a new Vector3 is built from the tool's current
            // point.
            if (selectionModification == null)
                return new Vector3(currentPoint);

            // Otherwise the point is the modification's origin shifted by the tool's translation,
            // then handed by reference to the selection's constraint stack, which may adjust it
            // before it is returned.
            Vector3 result = selectionModification.MutationOrigin + translation;

            bool pointWasChanged = selectionModification.ToolConstraintStack.ConstrainPoint(this, ref result);
            return result;
        }

        public Plane GetPlane(Vector3 point)
        {
            if (axis == eAxis.x)
                return new Plane(new Vector3(0, 1, 0), point);
            else
                return new Plane(new Vector3(1, 0, 0), point);
        }

        /// <summary>
        /// The picked point fixes both the plane's position and the origin given to InitMirrored;
        /// only the normal comes from the plane.
        /// </summary>
        public Matrix4 GetMirrowMatrix(Vector3 point)
        {
            Plane mirrowPlane = GetPlane(point);
            Matrix4 mirrowMatrix = new Matrix4();
            mirrowMatrix.InitMirrored(point, mirrowPlane.Normal);

            return mirrowMatrix;
        }
        #endregion

        #region Public properties
        public bool WithReferencePoint { get { return withReferencePoint; } }
        public BaseObjectCollList MultiSelection { get { return transformableObjects; } }
        public virtual Vector3 StartPoint { get { return startPoint; } }
        #endregion

        #region Private members
        /// <summary>
        /// Set once in the constructor and exposed only through WithReferencePoint.
        /// </summary>
        protected readonly bool withReferencePoint;

        protected BaseObjectCollList transformableObjects = new BaseObjectCollList();
        private Vector3 startPoint;
        /// <summary>
        /// The reference is readonly, so this class never replaces the vector; GetCurrentPoint and
        /// the status bar text read it.
        /// </summary>
        protected readonly Vector3 translation = new Vector3();
        private eAxis axis;
        #endregion
    }
}
