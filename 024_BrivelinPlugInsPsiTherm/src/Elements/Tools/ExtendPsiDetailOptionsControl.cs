/*
 * Tool options panel with X, Y and Z offset editors, each paired with a checkbox, plus a finish
 * button. Every edit, both while changing and after the change, is written straight into the
 * parent tool's Translation through NumericChanged. Unchecking a box disables its editor and zeros
 * that axis. When the parent is not an ExtendPsiDetailTool, edits change only the editors.
 */
using System;
using System.ComponentModel;

using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyGUI.Controls;
using System.Windows.Forms;
using System.Drawing;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    public class ExtendPsiDetailOptionsControl : ToolOptionsControl
    {
        private CheckBox f_CheckZ;
        private CheckBox f_CheckY;
        private CheckBox f_CheckX;
        private NumericEditor f_DistZ;
        private NumericEditor f_DistY;
        private Button f_Finished;
        private NumericEditor f_DistX;

        public ExtendPsiDetailOptionsControl()
            : this(null, false, false, false)
        { }
        public ExtendPsiDetailOptionsControl(ExtendPsiDetailTool parentTool, bool disableX, bool disableY, bool disableZ)
            : base(parentTool)
        {
            InitializeComponent();

            // Initial values come from the tool's current translation, when there is a tool.
            if (Eingabe != null)
            {
                this.f_DistX.Value = Eingabe.Translation.x;
                this.f_DistY.Value = Eingabe.Translation.y;
                this.f_DistZ.Value = Eingabe.Translation.z;
            }
          
            // A disabled axis gets its editor and its checkbox disabled and the box unchecked, so
            // the user cannot turn it back on; unchecking raises CheckedChanged, whose handler
            // zeros that axis.
            this.f_DistX.Enabled = !disableX;
            this.f_DistY.Enabled = !disableY;
            this.f_DistZ.Enabled = !disableZ;
            this.f_CheckX.Checked = !disableX;
            this.f_CheckY.Checked = !disableY;
            this.f_CheckZ.Checked = !disableZ;
            this.f_CheckX.Enabled = !disableX;
            this.f_CheckY.Enabled = !disableY;
            this.f_CheckZ.Enabled = !disableZ;

            if (parentTool != null)
            {
                if (parentTool.StartViewMap != null)
                {
                    if (parentTool.StartViewMap.ViewMan != null && !disableZ)
                    {
                        // In a top view Z starts unchecked, which through the Z checkbox handler
                        // disables the Z editor and sets Translation.z to 0; the box stays
                        // enabled, so the user can check it again.
                        if (parentTool.StartViewMap.ViewMan is CyCore.ViewManTopView)
                        {
                            this.f_CheckZ.Checked = false;
                        }
                    }
                }
            }
        }

        public double CurrentDX
        {
            set
            {
                this.f_DistX.Value = value;
            }
        }

        public double CurrentDY
        {
            set
            {
                this.f_DistY.Value = value;
            }
        }

        public double CurrentDZ
        {
            set
            {
                this.f_DistZ.Value = value;
            }
        }

        /// <summary>
        /// Null when there is no parent tool or it is another Tool type; NumericChanged then does
        /// nothing.
        /// </summary>
        private ExtendPsiDetailTool Eingabe
        {
            get
            {
                return this.ParentTool as ExtendPsiDetailTool;
            }
        }

        /// <summary>
        /// Re-checking only enables the editor again; the axis stays at 0 until a new value is
        /// entered.
        /// </summary>
        private void f_DistX_checkBox_state_changed(object sender, EventArgs e)
        {
            this.f_DistX.Enabled = this.f_CheckX.Checked;
            if (!this.f_DistX.Enabled)
            {
                this.f_DistX.Value = 0;
                this.NumericChanged(0, this.f_DistX.Value);
            }
        }

        private void f_DistX_ValueChanging(object sender, EventArgs e)
        {
            this.NumericChanged(0, this.f_DistX.Value);
        }
        private void f_DistX_ValueChanged(object sender, EventArgs e)
        {
            this.NumericChanged(0, this.f_DistX.Value);
        }

        private void f_DistY_checkBox_state_changed(object sender, EventArgs e)
        {
            this.f_DistY.Enabled = this.f_CheckY.Checked;
            if (!this.f_DistY.Enabled)
            {
                this.f_DistY.Value = 0;
                this.NumericChanged(1, this.f_DistY.Value);
            }
        }

        private void f_DistY_ValueChanging(object sender, EventArgs e)
        {
            this.NumericChanged(1, this.f_DistY.Value);
        }
        private void f_DistY_ValueChanged(object sender, EventArgs e)
        {
            this.NumericChanged(1, this.f_DistY.Value);
        }

        private void f_DistZ_checkBox_state_changed(object sender, EventArgs e)
        {
            this.f_DistZ.Enabled = this.f_CheckZ.Checked;
            if (!this.f_DistZ.Enabled)
            {
                this.f_DistZ.Value = 0;
                this.NumericChanged(2, this.f_DistZ.Value);
            }
        }
        private void f_DistZ_ValueChanging(object sender, EventArgs e)
        {
            this.NumericChanged(2, this.f_DistZ.Value);
        }
        private void f_DistZ_ValueChanged(object sender, EventArgs e)
        {
            this.NumericChanged(2, this.f_DistZ.Value);
        }

        /// <summary>
        /// Finish(false) ends the tool; it is popped from the document's tool stack only when the
        /// result is neither Active nor Cancelled, so an active or cancelled tool stays on the
        /// stack.
        /// </summary>
        private void f_Finished_Click(object sender, EventArgs e)
        {
            if (ParentTool != null)
            {
                Tool.Result result = ParentTool.Finish(false);
                ToolStack toolStack = ParentTool.Document.ToolStack;
                if (toolStack != null)
                {
                    if (result != Tool.Result.Active && result != Tool.Result.Cancelled)
                    {
                        Tool tool = toolStack.Pop(result);
                    }
                }
            }
        }

        /// <summary>
        /// Position 0 is x, 1 is y, 2 is z; any other position falls through to x.
        /// </summary>
        private void NumericChanged(int position, double value)
        {
            if (Eingabe == null)
                return;
            switch (position)
            {
                case 1:
                    Eingabe.Translation.y = value;
                    break;
                case 2:
                    Eingabe.Translation.z = value;
                    break;
                case 0:
                default:
                    Eingabe.Translation.x = value;
                    break;
            }
        }

        /// <summary>
        /// Each checkbox is wired to its axis's enable handler, and both ValueChanging and
        /// ValueChanged of each editor route to NumericChanged. Editors start at 1 with a lower
        /// bound of -100; texts and layout come from the resources.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ExtendPsiDetailOptionsControl));
            this.f_CheckZ = new System.Windows.Forms.CheckBox();
            this.f_CheckY = new System.Windows.Forms.CheckBox();
            this.f_CheckX = new System.Windows.Forms.CheckBox();
            this.f_DistZ = new NumericEditor();
            this.f_DistY = new NumericEditor();
            this.f_Finished = new System.Windows.Forms.Button();
            this.f_DistX = new NumericEditor();
            ((System.ComponentModel.ISupportInitialize)(this.f_DistZ)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.f_DistY)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.f_DistX)).BeginInit();
            base.SuspendLayout();
            resources.ApplyResources(this.f_CheckZ, "f_CheckZ");
            this.f_CheckZ.Name = "f_CheckZ";
            this.f_CheckZ.CheckedChanged += new System.EventHandler(this.f_DistZ_checkBox_state_changed);
            resources.ApplyResources(this.f_CheckY, "f_CheckY");
            this.f_CheckY.Name = "f_CheckY";
            this.f_CheckY.CheckedChanged += new System.EventHandler(this.f_DistY_checkBox_state_changed);
            resources.ApplyResources(this.f_CheckX, "f_CheckX");
            this.f_CheckX.Name = "f_CheckX";
            this.f_CheckX.CheckedChanged += new System.EventHandler(this.f_DistX_checkBox_state_changed);
            this.f_DistZ.BackColor = System.Drawing.Color.Transparent;
            this.f_DistZ.LabelWidth = 40;
            resources.ApplyResources(this.f_DistZ, "f_DistZ");
            this.f_DistZ.MinValue = -100;
            this.f_DistZ.Name = "f_DistZ";
            this.f_DistZ.Value = 1;
            this.f_DistZ.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Metrisch;
            this.f_DistZ.ValueChanging += new System.EventHandler(this.f_DistZ_ValueChanging);
            this.f_DistZ.ValueChanged += new System.EventHandler(this.f_DistZ_ValueChanged);
            this.f_DistY.BackColor = System.Drawing.Color.Transparent;
            this.f_DistY.LabelWidth = 40;
            resources.ApplyResources(this.f_DistY, "f_DistY");
            this.f_DistY.MinValue = -100;
            this.f_DistY.Name = "f_DistY";
            this.f_DistY.Value = 1;
            this.f_DistY.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Metrisch;
            this.f_DistY.ValueChanging += new System.EventHandler(this.f_DistY_ValueChanging);
            this.f_DistY.ValueChanged += new System.EventHandler(this.f_DistY_ValueChanged);
            resources.ApplyResources(this.f_Finished, "f_Finished");
            this.f_Finished.Name = "f_Finished";
            this.f_Finished.Click += new System.EventHandler(this.f_Finished_Click);
            this.f_DistX.BackColor = System.Drawing.Color.Transparent;
            this.f_DistX.LabelWidth = 40;
            resources.ApplyResources(this.f_DistX, "f_DistX");
            this.f_DistX.MinValue = -100;
            this.f_DistX.Name = "f_DistX";
            this.f_DistX.Value = 1;
            this.f_DistX.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Metrisch;
            this.f_DistX.ValueChanging += new System.EventHandler(this.f_DistX_ValueChanging);
            this.f_DistX.ValueChanged += new System.EventHandler(this.f_DistX_ValueChanged);
            base.Controls.Add(this.f_CheckZ);
            base.Controls.Add(this.f_CheckY);
            base.Controls.Add(this.f_CheckX);
            base.Controls.Add(this.f_DistZ);
            base.Controls.Add(this.f_DistY);
            base.Controls.Add(this.f_Finished);
            base.Controls.Add(this.f_DistX);
            base.Name = "ExtendPsiDetailOptionsControl";
            resources.ApplyResources(this, "DistanceOptionsControl");
            ((System.ComponentModel.ISupportInitialize)(this.f_DistZ)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.f_DistY)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.f_DistX)).EndInit();
            base.ResumeLayout(false);
        }
    }   
}
