/*
 * Provides the placement cursor for module symbols. It keeps an accumulated mirror matrix plus a
 * pending move and Z rotation, which the placing tool's dialog sets. While isActive is true,
 * DrawViewManLines2D passes each preview line through ApplyToCurentInitMatrix before drawing, so
 * the preview shows the transform that will be applied. ToolModule reads the same matrix when the
 * module is placed and then resets Move and Angle. The mirror matrix and the active flag are not
 * reset by that step.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using System.Drawing;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    public class CursorModule : CursorBaseObject
    {
        /// <summary>
        /// Accumulated mirror transforms. It starts as identity, and in this class it changes only
        /// when mirrorOn_X or mirrorOn_Y multiply onto it.
        /// </summary>
        Matrix4 toolMatrix;
        /// <summary>
        /// When false, preview lines are drawn untransformed even if mirrors, Move or Angle hold
        /// values.
        /// </summary>
        bool isActive;
        Vector3 move;
        double angle;

        public CursorModule(Tool tool, PsiModuleSymbol baseObject, Vector3 refPoint) : base(tool, baseObject, refPoint){
            this.toolMatrix = Matrix4.identityMatrix;
            this.init();
        }
        public CursorModule(Tool tool, BaseObjectCollList baseObjects, Vector3 refPoint) : base(tool, baseObjects, refPoint){
            this.toolMatrix = Matrix4.identityMatrix;
            this.init();
        }

        private void init() {
            this.Move = new Vector3();
            this.Angle = 0d;
        }

        public override void DrawLines2D(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            base.DrawLines2D(graphics, viewMap, point);
        }

        /// <summary>
        /// Conjugates toolMatrix with a translation to the toggle point as toolMatrix maps it, then
        /// rotates by -Angle about the untransformed toggle offset, then applies Move, in that
        /// product order.
        /// </summary>
        internal Matrix4 transform(ToolModule tool) {
            Vector3 toggle = new Vector3(tool.ToggleOffset);
            toggle.Transform(toolMatrix);

            // Translation to the toggle point after toolMatrix has mapped it. Its inverse and
            // itself bracket toolMatrix in the product below.
            Matrix4 backt = Matrix4.Translation(toggle);

            Matrix4 returnMat = (backt.Inverse() * toolMatrix * backt)
                * Matrix4.Translation(tool.ToggleOffset.x, tool.ToggleOffset.y, tool.ToggleOffset.z)
                * Matrix4.RotationZ(-this.Angle)
                * Matrix4.Translation(-tool.ToggleOffset.x, -tool.ToggleOffset.y, -tool.ToggleOffset.z)
                * Matrix4.Translation(this.Move);

            return returnMat;
        }

        /// <summary>
        /// Builds from the same factors as transform, but puts the rotation about the toggle offset
        /// first. Both the preview in DrawViewManLines2D and ToolModule.TransferPoint use this
        /// product, so the preview and the placed result are built the same way.
        /// </summary>
        internal Matrix4 ApplyToCurentInitMatrix(ToolModule tool) {
            // Translate to the toggle offset, rotate by -Angle, then translate back. This rotates
            // about the toggle point instead of the origin. With Angle 0 the two translations
            // cancel and the block is the identity.
            Matrix4 globalAngleMat = Matrix4.Translation(tool.ToggleOffset.x, tool.ToggleOffset.y, tool.ToggleOffset.z)
                * Matrix4.RotationZ(-this.Angle)
                * Matrix4.Translation(-tool.ToggleOffset.x, -tool.ToggleOffset.y, -tool.ToggleOffset.z);

            Vector3 toggle = new Vector3(tool.ToggleOffset);
            toggle.Transform(toolMatrix);
            Matrix4 backt = Matrix4.Translation(toggle);
            Matrix4 btInv = backt.Inverse();

            Matrix4 returnMat = globalAngleMat * btInv * toolMatrix * backt
                 * Matrix4.Translation(this.Move);


            return returnMat;
        }

        protected override void DrawViewManLines2D(Graphics graphics, IViewMapGeo viewMap, Vector3 point, Line2List viewManLines)
        {
            // Lines are transformed only when there is an object and a mirror, rotation or move
            // has marked the cursor active.
            if (baseObjects.Count > 0  && this.isActive)
            {
                // Only the first object's type is checked; the whole line set is then transformed
                // by one matrix.
                if (this.baseObjects[0] is PsiModuleSymbol && this.Tool is ToolModule)
                {
                    Matrix4 m = this.ApplyToCurentInitMatrix(this.Tool as ToolModule);

                    // The transformed lines go into a separate list, and the caller's viewManLines
                    // list is left as passed.
                    Line2List lines = new Line2List();
                    foreach (Line2 line in viewManLines)
                    {
                        Line2 newln = new Line2(line);
                        newln.Transform(m);
                        lines.Add(newln);
                    }

                    base.DrawViewManLines2D(graphics, viewMap, point, lines);
                }
                else
                {
                    base.DrawViewManLines2D(graphics, viewMap, point, viewManLines);
                }
            }
            else
            {
                base.DrawViewManLines2D(graphics, viewMap, point, viewManLines);
            }
            
        }

        /// <summary>
        /// Marks the cursor active and appends a mirror about the plane through the origin with
        /// normal (0,1,0). Repeated calls keep multiplying onto toolMatrix.
        /// </summary>
        internal void mirrorOn_X() {
            this.isActive = true;

            Vector3 point = new Vector3();
            Plane plane = new Plane(new Vector3(0, 1.0, 0), point);

            Matrix4 mirror = new Matrix4();
            mirror.InitMirrored(point, plane.Normal);
            this.toolMatrix *= mirror;
        }

        /// <summary>
        /// Same as mirrorOn_X, but uses the plane with normal (1,0,0).
        /// </summary>
        internal void mirrorOn_Y()
        {
            this.isActive = true;

            Vector3 point = new Vector3();
            Plane plane = new Plane(new Vector3(1.0, 0, 0), point);

            Matrix4 mirror = new Matrix4();
            mirror.InitMirrored(point, plane.Normal);
            this.toolMatrix *= mirror;
        }

        /// <summary>
        /// ToolModule assigns Move.x and Move.y through this getter. That compiles only because
        /// Vector3 is a reference type, so those writes change the stored vector.
        /// </summary>
        internal Vector3 Move
        {
            get { return move; }
            set { move = value; }
        }

        internal double Angle {
            get { return angle; }
            set { angle = value; }
        }
        /// <summary>
        /// Holds only the accumulated mirrors; Move and Angle are applied separately by the two
        /// matrix methods.
        /// </summary>
        internal Matrix4 transformationMatrix
        {
            get { return this.toolMatrix; }
        }

        /// <summary>
        /// Set true by the mirror methods here and by ToolModule for rotate and move events. It
        /// decides which placement path TransferPoint takes.
        /// </summary>
        internal bool transformationChanged
        {
            get { return this.isActive; }
            set { this.isActive= value; }
        }
    }
}
