/*
 * Gives a move tool a small panel for editing the translation numerically, per-axis lock
 * checkboxes and a finish button. Editor edits write straight into the tool's Translation vector
 * and then set the matching Disable property, which makes the tool recompute its translation and
 * constraints. The tool in turn pushes its live translation back through the CurrentD setters.
 * Finishing calls the tool's Finish and pops it off the document's tool stack unless it reports
 * GoOn.
 */
namespace Brivelin.CyCore.Tools
{
    using Brivelin.CyGUI;
    using Brivelin.CyGUI.Controls;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public class ToolMoveOptionsControl : ToolOptionsControl
    {
        private NumericEditor neDX;
        private NumericEditor neDY;
        private NumericEditor neDZ;
        private CheckBox cbtnXAxis;
        private CheckBox cbtnYAxis;
        private CheckBox cbtnZAxis;
        private Button btnFinish;
        /// <summary>
        /// Set on the first Finish and never cleared, so a control finishes its tool at most once.
        /// </summary>
        private bool blockOnBeforeCloseControl;

        public ToolMoveOptionsControl() : this(null, false, false, false)
        {
        }

        public ToolMoveOptionsControl(ToolMove parentTool, bool disableX, bool disableY, bool disableZ) : base(parentTool)
        {
            this.InitializeComponent();
            // The editors' handlers are attached in InitializeComponent, so these assignments can
            // already feed values back into the tool through SetTranslationValue.
            if (this.thisTool != null)
            {
                this.neDX.Value = this.thisTool.Translation.x;
                this.neDY.Value = this.thisTool.Translation.y;
                this.neDZ.Value = this.thisTool.Translation.z;
            }
            this.neDX.Enabled = !disableX;
            this.neDY.Enabled = !disableY;
            this.neDZ.Enabled = !disableZ;
            this.cbtnXAxis.Checked = !disableX;
            this.cbtnYAxis.Checked = !disableY;
            this.cbtnZAxis.Checked = !disableZ;
            // Axes locked by the selection get a disabled checkbox, so the user cannot unlock
            // them.
            this.cbtnXAxis.Enabled = !disableX;
            this.cbtnYAxis.Enabled = !disableY;
            this.cbtnZAxis.Enabled = !disableZ;
            if (((parentTool != null) && (parentTool.StartViewMap != null)) && (parentTool.StartViewMap.ViewMan != null))
            {
                if ((parentTool.StartViewMap.ViewMan is ViewManTopView) && !disableZ)
                {
                    // In a top view Z starts unchecked. The resulting CheckedChanged zeroes the Z
                    // editor and locks Z in the tool.
                    this.cbtnZAxis.Checked = false;
                }
            }
        }

        public double CurrentDX
        {
            set
            {
                this.neDX.Value = value;
            }
        }

        public double CurrentDY
        {
            set
            {
                this.neDY.Value = value;
            }
        }

        public double CurrentDZ
        {
            set
            {
                this.neDZ.Value = value;
            }
        }

        private ToolMove thisTool
        {
            get
            {
                return (this.ParentTool as ToolMove);
            }
        }

        private void cbtnXAxis_CheckedChanged(object sender, EventArgs e)
        {
            this.neDX.Enabled = this.cbtnXAxis.Checked;
            // Unchecking an axis zeroes its editor and pushes that zero to the tool. Re-checking
            // only re-enables the editor.
            if (!this.neDX.Enabled)
            {
                this.neDX.Value = 0.0;
                this.SetTranslationValue(0, this.neDX.Value);
            }
        }

        private void cbtnYAxis_CheckedChanged(object sender, EventArgs e)
        {
            this.neDY.Enabled = this.cbtnYAxis.Checked;
            if (!this.neDY.Enabled)
            {
                this.neDY.Value = 0.0;
                this.SetTranslationValue(1, this.neDY.Value);
            }
        }

        private void cbtnZAxis_CheckedChanged(object sender, EventArgs e)
        {
            this.neDZ.Enabled = this.cbtnZAxis.Checked;
            if (!this.neDZ.Enabled)
            {
                this.neDZ.Value = 0.0;
                this.SetTranslationValue(2, this.neDZ.Value);
            }
        }

        private void Finish()
        {
            if (!this.blockOnBeforeCloseControl)
            {
                this.blockOnBeforeCloseControl = true;
                if (this.ParentTool != null)
                {
                    Tool.Result result = this.ParentTool.Finish(false);
                    ToolStack toolStack = this.ParentTool.Document.ToolStack;
                    // A GoOn result means the tool wants more input, so it stays on the stack.
                    if ((toolStack != null) && (result != Tool.Result.GoOn))
                    {
                        toolStack.Pop(result);
                    }
                }
            }
        }

        private void btnFinish_Click(object sender, EventArgs e)
        {
            this.Finish();
        }

        public override void OnBeforeCloseControl(object sender)
        {
            base.OnBeforeCloseControl(sender);
            // A window the user closed does not finish the tool. Any other close finishes it.
            if (!(sender as ToolOptionsWindow).UserClosed)
            {
                this.Finish();
            }
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ToolMoveOptionsControl));
            this.neDX = new NumericEditor();
            this.btnFinish = new Button();
            this.neDY = new NumericEditor();
            this.neDZ = new NumericEditor();
            this.cbtnXAxis = new CheckBox();
            this.cbtnYAxis = new CheckBox();
            this.cbtnZAxis = new CheckBox();
            this.neDX.BeginInit();
            this.neDY.BeginInit();
            this.neDZ.BeginInit();
            base.SuspendLayout();
            this.neDX.BackColor = Color.Transparent;
            resources.ApplyResources(this.neDX, "neDX");
            this.neDX.MinValue = -100.0;
            this.neDX.Name = "neDX";
            this.neDX.Value = 1.0;
            this.neDX.ValueType = NumericValueType.Length;
            this.neDX.ValueChanging += new EventHandler(this.neDX_ValueChanging);
            this.neDX.ValueChanged += new EventHandler(this.neDX_ValueChanged);
            resources.ApplyResources(this.btnFinish, "btnFinish");
            this.btnFinish.Name = "btnFinish";
            this.btnFinish.Click += new EventHandler(this.btnFinish_Click);
            this.neDY.BackColor = Color.Transparent;
            resources.ApplyResources(this.neDY, "neDY");
            this.neDY.MinValue = -100.0;
            this.neDY.Name = "neDY";
            this.neDY.Value = 1.0;
            this.neDY.ValueType = NumericValueType.Length;
            this.neDY.ValueChanging += new EventHandler(this.neDY_ValueChanging);
            this.neDY.ValueChanged += new EventHandler(this.neDY_ValueChanged);
            this.neDZ.BackColor = Color.Transparent;
            resources.ApplyResources(this.neDZ, "neDZ");
            this.neDZ.MinValue = -100.0;
            this.neDZ.Name = "neDZ";
            this.neDZ.Value = 1.0;
            this.neDZ.ValueType = NumericValueType.Length;
            this.neDZ.ValueChanging += new EventHandler(this.neDZ_ValueChanging);
            this.neDZ.ValueChanged += new EventHandler(this.neDZ_ValueChanged);
            resources.ApplyResources(this.cbtnXAxis, "cbtnXAxis");
            this.cbtnXAxis.Name = "cbtnXAxis";
            this.cbtnXAxis.CheckedChanged += new EventHandler(this.cbtnXAxis_CheckedChanged);
            resources.ApplyResources(this.cbtnYAxis, "cbtnYAxis");
            this.cbtnYAxis.Name = "cbtnYAxis";
            this.cbtnYAxis.CheckedChanged += new EventHandler(this.cbtnYAxis_CheckedChanged);
            resources.ApplyResources(this.cbtnZAxis, "cbtnZAxis");
            this.cbtnZAxis.Name = "cbtnZAxis";
            this.cbtnZAxis.CheckedChanged += new EventHandler(this.cbtnZAxis_CheckedChanged);
            base.Controls.Add(this.cbtnZAxis);
            base.Controls.Add(this.cbtnYAxis);
            base.Controls.Add(this.cbtnXAxis);
            base.Controls.Add(this.neDZ);
            base.Controls.Add(this.neDY);
            base.Controls.Add(this.btnFinish);
            base.Controls.Add(this.neDX);
            this.Name = "ToolMoveOptionsControl";
            resources.ApplyResources(this, "$this");
            this.neDX.EndInit();
            this.neDY.EndInit();
            this.neDZ.EndInit();
            base.ResumeLayout(false);
        }

        private void neDX_ValueChanged(object sender, EventArgs e)
        {
            this.SetTranslationValue(0, this.neDX.Value);
        }

        private void neDX_ValueChanging(object sender, EventArgs e)
        {
            this.SetTranslationValue(0, this.neDX.Value);
        }

        private void neDY_ValueChanged(object sender, EventArgs e)
        {
            this.SetTranslationValue(1, this.neDY.Value);
        }

        private void neDY_ValueChanging(object sender, EventArgs e)
        {
            this.SetTranslationValue(1, this.neDY.Value);
        }

        private void neDZ_ValueChanged(object sender, EventArgs e)
        {
            this.SetTranslationValue(2, this.neDZ.Value);
        }

        private void neDZ_ValueChanging(object sender, EventArgs e)
        {
            this.SetTranslationValue(2, this.neDZ.Value);
        }

        /// <summary>
        /// The axis index is 0, 1 or 2 for X, Y or Z; any other value is ignored. The component is
        /// written into the tool's shared translation, and the Disable property is reassigned even
        /// when unchanged, because its setter is what recomputes the tool's state.
        /// </summary>
        private void SetTranslationValue(int axis, double value)
        {
            ToolMove thisTool = this.thisTool;
            if (thisTool != null)
            {
                switch (axis)
                {
                    case 0:
                        thisTool.Translation.x = value;
                        thisTool.DisableX = !this.neDX.Enabled;
                        return;

                    case 1:
                        thisTool.Translation.y = value;
                        thisTool.DisableY = !this.neDY.Enabled;
                        return;

                    case 2:
                        thisTool.Translation.z = value;
                        thisTool.DisableZ = !this.neDZ.Enabled;
                        break;

                    default:
                        return;
                }
            }
        }
    }
}
