/*
 * Provides an options panel that places the next point of a point-by-point tool at a typed
 * distance and angle from the tool's previous point. Editing either value recomputes the point
 * through ComputePoint and moves the tool's current point as a live preview. The define button
 * sends the same computed point to the tool as a transferred point and restarts point entry. The
 * offset is applied in view-manager coordinates for a 2D view, and with no conversion for a 3D
 * view, where the result takes the working plane's height. The second button finishes the tool and
 * pops it from the document's tool stack unless the tool answers GoOn.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using Brivelin.CyGUI.Controls;
using Brivelin.CyMath;
using Brivelin.CyGUI;
using System.Drawing;

namespace Brivelin.CyCore.Tools
{
    public class NextPointOptionsControl : ToolOptionsControl
    {
        #region Members
        #region Controls
        /// <summary>
        /// Distance from the previous point; its minimum of -100 lets a negative value place the
        /// point on the opposite side of the angle's direction.
        /// </summary>
        private NumericEditor distanceEdit;
        /// <summary>
        /// Direction of the offset, turned into x and y steps through Util.Cos and Util.Sin in
        /// ComputePoint.
        /// </summary>
        private NumericEditor angleEdit;
        private System.Windows.Forms.Label distanceLabel;
        private System.Windows.Forms.Label angleLabel;
        private System.Windows.Forms.Button defineButton;
        /// <summary>
        /// Shown only when the parent tool's buttonRestrictActionPoint flag is set; with no parent
        /// its visibility comes from the resources.
        /// </summary>
        private System.Windows.Forms.Button setByMouseButton;
        #endregion
        #endregion

        #region Constructors
        /// <summary>
        /// With no parent tool, both editors keep the value of 1 set during initialization, and
        /// ComputePoint yields null, so edits and the define button change nothing.
        /// </summary>
        public NextPointOptionsControl() : this(null) { }
        /// <summary>
        /// The parent reaches the base as a Tool, so a parent that is not a Tool reaches it as
        /// null.
        /// </summary>
        public NextPointOptionsControl(INextPointTool parentTool)
            : base(parentTool as Tool, true)
        {
            InitializeComponents();
            // The editors take the tool's values only when the parent implements INextPointTool,
            // replacing the 1 set during initialization.
            if (NextPointTool != null)
            {
                distanceEdit.Value = NextPointTool.CurrentDistance;
                angleEdit.Value = NextPointTool.CurrentAngle;
            }

            Tool t = parentTool as Tool;
            if (t != null)
                setByMouseButton.Visible = t.buttonRestrictActionPoint;
        }
        #endregion

        #region Private methods
        /// <summary>
        /// Builds the child controls between BeginInit/SuspendLayout and EndInit/ResumeLayout, so
        /// resources, limits and start values are applied as one batch before layout runs.
        /// </summary>
        private void InitializeComponents()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(NextPointOptionsControl));
            this.distanceEdit = new NumericEditor();
            this.defineButton = new Button();
            this.angleEdit = new NumericEditor();
            this.distanceLabel = new Label();
            this.angleLabel = new Label();
            this.setByMouseButton = new Button();

            ((System.ComponentModel.ISupportInitialize)(this.distanceEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.angleEdit)).BeginInit();
            this.SuspendLayout();

            //distanceEdit
            this.distanceEdit.BackColor = Color.Transparent;
            resources.ApplyResources(this.distanceEdit, "distanceEdit");
            this.distanceEdit.MinValue = -100;
            this.distanceEdit.Name = "distanceEdit";
            this.distanceEdit.Value = 1;
            this.distanceEdit.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // The change handlers are attached after the initial Value of 1 is assigned, so that
            // assignment cannot reach Redraw; the constructor's later assignments happen with the
            // handlers in place.
            this.distanceEdit.ValueChanging += new EventHandler(distanceEdit_ValueChanging);
            this.distanceEdit.ValueChanged += new EventHandler(distanceEdit_ValueChanged);

            //defineButton
            resources.ApplyResources(this.defineButton, "defineButton");
            this.defineButton.Name = "defineButton";
            this.defineButton.Click += new EventHandler(defineButton_Click);

            //angleEdit
            this.angleEdit.BackColor = Color.Transparent;
            resources.ApplyResources(this.angleEdit, "angleEdit");
            this.angleEdit.MinValue = -100;
            this.angleEdit.Name = "angleEdit";
            this.angleEdit.Value = 1;
            this.angleEdit.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            this.angleEdit.ValueChanging += new EventHandler(angleEdit_ValueChanging);
            this.angleEdit.ValueChanged += new EventHandler(angleEdit_ValueChanged);

            //distanceLabel
            resources.ApplyResources(this.distanceLabel, "distanceLabel");
            this.distanceLabel.Name = "distanceLabel";

            //angleLabel
            resources.ApplyResources(this.angleLabel, "angleLabel");
            this.angleLabel.Name = "angleLabel";

            //setByMouseButton
            resources.ApplyResources(this.setByMouseButton, "setByMouseButton");
            this.setByMouseButton.Name = "setByMouseButton";
            this.setByMouseButton.UseVisualStyleBackColor = true;
            this.setByMouseButton.Click += new EventHandler(setByMouseButton_Click);

            this.Controls.Add(this.setByMouseButton);
            this.Controls.Add(this.angleLabel);
            this.Controls.Add(this.distanceLabel);
            this.Controls.Add(this.angleEdit);
            this.Controls.Add(this.defineButton);
            this.Controls.Add(this.distanceEdit);
            this.Name = "NextPointOptionsControl";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.distanceEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.angleEdit)).EndInit();
            this.ResumeLayout(false);

            this.PerformLayout();
        }

        /// <summary>
        /// Both the in-progress and the committed change redraw, so the preview follows typing;
        /// each call reads both editors, not only the one that changed.
        /// </summary>
        private void distanceEdit_ValueChanging(object sender, EventArgs e)
        {
            Redraw(distanceEdit.Value, angleEdit.Value);
        }

        private void distanceEdit_ValueChanged(object sender, EventArgs e)
        {
            Redraw(distanceEdit.Value, angleEdit.Value);
        }

        private void angleEdit_ValueChanging(object sender, EventArgs e)
        {
            Redraw(distanceEdit.Value, angleEdit.Value);
        }

        private void angleEdit_ValueChanged(object sender, EventArgs e)
        {
            Redraw(distanceEdit.Value, angleEdit.Value);
        }

        /// <summary>
        /// Copies the computed point into the tool's transfer point before TransferPoint runs, then
        /// restarts point entry and redraws the cursor. If no point can be computed nothing is
        /// sent, but focus still returns to the distance editor.
        /// </summary>
        private void defineButton_Click(object sender, EventArgs e)
        {
            double dist = distanceEdit.Value;
            double angle = angleEdit.Value;
            Vector3 pt = ComputePoint(dist, angle);
            if (pt != null)
            {
                ParentTool.CurrentTransferPoint.CopyValuesFrom(pt);
                ParentTool.TransferPoint();
                ParentTool.RestartPoint();
                ParentTool.UpdateAllViews(ViewUpdateReason.DrawCursor);
            }
            distanceEdit.Focus();
        }

        /// <summary>
        /// Finishes without aborting; only a result other than GoOn removes the tool from the
        /// stack, and that result is passed to Pop.
        /// </summary>
        private void setByMouseButton_Click(object sender, EventArgs e)
        {
            Tool.Result result = ParentTool.Finish(false);
            if (result != Tool.Result.GoOn)
                ParentTool.Document.ToolStack.Pop(result);
        }

        /// <summary>
        /// Returns null when the parent is not an INextPointTool, has no previous point, or its
        /// view map is neither a ViewMap2D nor a ViewMap3D. Example: from (2, 3), with Cos(angle) =
        /// 1 and Sin(angle) = 0, distance 5 gives (7, 3) and distance -5 gives (-3, 3).
        /// </summary>
        private Vector3 ComputePoint(double distance, double angle)
        {
            INextPointTool iNextPointTool = ParentTool as INextPointTool;
            if (iNextPointTool != null) {
                Vector3 previousPoint = iNextPointTool.PreviousPoint;
                if (previousPoint == null)
                    return null;

                Vector2 fromPoint = null;
                ViewMap2D vm2d = ParentTool.CurrentViewMap as ViewMap2D;
                if (vm2d != null)
                {
                    // The previous point goes from world into view-manager coordinates, so the
                    // angle is measured along the view's own axes; ViewManCtoWC below maps the
                    // result back.
                    fromPoint = new Vector2(vm2d.ViewMan2D.WCtoViewManC(previousPoint));
                }
                ViewMap3D vm3d = ParentTool.CurrentViewMap as ViewMap3D;
                if (vm3d != null)
                {
                    fromPoint = new Vector2(previousPoint);
                }

                if (fromPoint != null)
                {
                    Vector2 toPoint = new Vector2(fromPoint.x + Util.Cos(angle) * distance,
                            fromPoint.y + Util.Sin(angle) * distance);

                    Vector3 resultPoint = null;
                    if (vm2d != null)
                    {
                        resultPoint = vm2d.ViewMan2D.ViewManCtoWC(new Vector3(toPoint));
                    }
                    if (vm3d != null)
                    {
                        // x and y are used as computed and z comes from the working plane's point,
                        // so the new point lies at the plane's height whatever the previous
                        // point's z was.
                        resultPoint = new Vector3(toPoint.x,toPoint.y, vm3d.WorkingPlane.PlanePoint.z);
                    }

                    return resultPoint;
                }
            }

            return null;
        }

        /// <summary>
        /// Only the preview moves: the tool's current point is overwritten and a ReplaceCursor
        /// update is requested, nothing is transferred, and a null result leaves the preview where
        /// it was.
        /// </summary>
        private void Redraw(double distance, double angle)
        {
            Vector3 resultPoint = ComputePoint( distance,  angle);
            if (resultPoint != null)
            {            
                ParentTool.CurrentPoint.CopyValuesFrom(resultPoint);
                ParentTool.UpdateAllViews(ViewUpdateReason.ReplaceCursor);
            }
        }
        #endregion

        #region Public properties
        /// <summary>
        /// Setters only; the typed values are read from the editors themselves.
        /// </summary>
        public double CurrentDistance
        {
            set { distanceEdit.Value = value; }
        }

        public double CurrentAngle
        {
            set { angleEdit.Value = value; }
        }

        /// <summary>
        /// Null when there is no parent tool or when the parent does not implement INextPointTool.
        /// </summary>
        private INextPointTool NextPointTool
        {
            get { return ParentTool as INextPointTool; }
        }
        #endregion
    }
}
