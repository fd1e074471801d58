/*
 * Designer half of the module transform dialog. It builds the group boxes, buttons and numeric
 * editors, and loads their text, layout and images from the form's resource file. It also wires
 * each button, editor and form event to a handler in the other half of the class. The editors
 * start at 1 here, and the constructor then resets them to 0.
 */
namespace Brivelin.PlugIns.PsiTherm.Forms
{
    partial class ModulePlaceHelper
    {
        /// <summary>
        /// Holds components created with it, such as the tool tip, so Dispose can release them
        /// together.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        //****************************************************************************************
        protected override void Dispose(bool disposing)
        {
            // Components are disposed only on an explicit Dispose call, not when the finalizer
            // path passes false.
            if (disposing)
            {
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }

        //****************************************************************************************
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ModulePlaceHelper));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            this.gb_Select = new Infragistics.Win.Misc.UltraGroupBox();
            this.btn_Next = new System.Windows.Forms.Button();
            this.btn_Prev = new System.Windows.Forms.Button();
            this.gb_Mirrow = new Infragistics.Win.Misc.UltraGroupBox();
            this.btn_MirrowX = new System.Windows.Forms.Button();
            this.btn_MirrowY = new System.Windows.Forms.Button();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.ne_Angle = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ne_dx = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ne_dy = new Brivelin.CyGUI.Controls.NumericEditor();
            this.lbl_Angle = new Infragistics.Win.Misc.UltraLabel();
            this.btn_Ok = new System.Windows.Forms.Button();
            this.gb_Rotate = new Infragistics.Win.Misc.UltraGroupBox();
            this.btn_RotRight30 = new System.Windows.Forms.Button();
            this.btn_RotRight45 = new System.Windows.Forms.Button();
            this.btn_RotRight90 = new System.Windows.Forms.Button();
            this.btn_RotLeft30 = new System.Windows.Forms.Button();
            this.btn_RotLeft45 = new System.Windows.Forms.Button();
            this.btn_RotLeft90 = new System.Windows.Forms.Button();
            this.gb_Move = new Infragistics.Win.Misc.UltraGroupBox();
            this.lbl_X = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_Y = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.gb_Select)).BeginInit();
            this.gb_Select.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gb_Mirrow)).BeginInit();
            this.gb_Mirrow.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ne_Angle)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ne_dx)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ne_dy)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gb_Rotate)).BeginInit();
            this.gb_Rotate.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gb_Move)).BeginInit();
            this.gb_Move.SuspendLayout();
            this.SuspendLayout();
            // 
            // gb_Select
            // 
            this.gb_Select.Controls.Add(this.btn_Next);
            this.gb_Select.Controls.Add(this.btn_Prev);
            resources.ApplyResources(this.gb_Select, "gb_Select");
            this.gb_Select.Name = "gb_Select";
            // 
            // btn_Next
            // 
            resources.ApplyResources(this.btn_Next, "btn_Next");
            this.btn_Next.Name = "btn_Next";
            this.btn_Next.UseVisualStyleBackColor = true;
            this.btn_Next.Click += new System.EventHandler(this.NextClick);
            // 
            // btn_Prev
            // 
            resources.ApplyResources(this.btn_Prev, "btn_Prev");
            this.btn_Prev.Name = "btn_Prev";
            this.btn_Prev.UseVisualStyleBackColor = true;
            this.btn_Prev.Click += new System.EventHandler(this.PrevClick);
            // 
            // gb_Mirrow
            // 
            this.gb_Mirrow.Controls.Add(this.btn_MirrowX);
            this.gb_Mirrow.Controls.Add(this.btn_MirrowY);
            resources.ApplyResources(this.gb_Mirrow, "gb_Mirrow");
            this.gb_Mirrow.Name = "gb_Mirrow";
            // 
            // btn_MirrowX
            // 
            resources.ApplyResources(this.btn_MirrowX, "btn_MirrowX");
            this.btn_MirrowX.Image = Brivelin.PlugIns.PsiTherm.Properties.Resources.ModuleMirrowX;
            this.btn_MirrowX.Name = "btn_MirrowX";
            this.toolTip.SetToolTip(this.btn_MirrowX, resources.GetString("btn_MirrowX.ToolTip"));
            this.btn_MirrowX.UseVisualStyleBackColor = true;
            this.btn_MirrowX.Click += new System.EventHandler(this.Btn_MirrowX_Click);
            // 
            // btn_MirrowY
            // 
            resources.ApplyResources(this.btn_MirrowY, "btn_MirrowY");
            this.btn_MirrowY.Image = Brivelin.PlugIns.PsiTherm.Properties.Resources.ModuleMirrowY;
            this.btn_MirrowY.Name = "btn_MirrowY";
            this.toolTip.SetToolTip(this.btn_MirrowY, resources.GetString("btn_MirrowY.ToolTip"));
            this.btn_MirrowY.UseVisualStyleBackColor = true;
            this.btn_MirrowY.Click += new System.EventHandler(this.Btn_MirrowY_Click);
            // 
            // ne_Angle
            // 
            this.ne_Angle.BackColor = System.Drawing.Color.Transparent;
            this.ne_Angle.LabelWidth = 40;
            resources.ApplyResources(this.ne_Angle, "ne_Angle");
            this.ne_Angle.MaxValue = 1000D;
            this.ne_Angle.MinValue = -1000D;
            this.ne_Angle.Name = "ne_Angle";
            this.toolTip.SetToolTip(this.ne_Angle, resources.GetString("ne_Angle.ToolTip"));
            this.ne_Angle.Value = 1D;
            this.ne_Angle.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            this.ne_Angle.ValueChanged += new System.EventHandler(this.ne_Angle_ValueChanged);
            // 
            // ne_dx
            // 
            this.ne_dx.BackColor = System.Drawing.Color.Transparent;
            this.ne_dx.LabelWidth = 40;
            resources.ApplyResources(this.ne_dx, "ne_dx");
            this.ne_dx.MaxValue = 10000000D;
            this.ne_dx.MinValue = -10000000D;
            this.ne_dx.Name = "ne_dx";
            this.toolTip.SetToolTip(this.ne_dx, resources.GetString("ne_dx.ToolTip"));
            this.ne_dx.Value = 1D;
            this.ne_dx.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            this.ne_dx.ValueChanged += new System.EventHandler(this.ne_dx_ValueChanged);
            // 
            // ne_dy
            // 
            this.ne_dy.BackColor = System.Drawing.Color.Transparent;
            this.ne_dy.LabelWidth = 40;
            resources.ApplyResources(this.ne_dy, "ne_dy");
            this.ne_dy.MaxValue = 10000000D;
            this.ne_dy.MinValue = -10000000D;
            this.ne_dy.Name = "ne_dy";
            this.toolTip.SetToolTip(this.ne_dy, resources.GetString("ne_dy.ToolTip"));
            this.ne_dy.Value = 1D;
            this.ne_dy.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            this.ne_dy.ValueChanged += new System.EventHandler(this.ne_dy_ValueChanged);
            // 
            // lbl_Angle
            // 
            resources.ApplyResources(appearance1, "appearance1");
            this.lbl_Angle.Appearance = appearance1;
            resources.ApplyResources(this.lbl_Angle, "lbl_Angle");
            this.lbl_Angle.Name = "lbl_Angle";
            this.toolTip.SetToolTip(this.lbl_Angle, resources.GetString("lbl_Angle.ToolTip"));
            // 
            // btn_Ok
            // 
            resources.ApplyResources(this.btn_Ok, "btn_Ok");
            this.btn_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btn_Ok.Name = "btn_Ok";
            this.btn_Ok.UseVisualStyleBackColor = true;
            // 
            // gb_Rotate
            // 
            this.gb_Rotate.Controls.Add(this.lbl_Angle);
            this.gb_Rotate.Controls.Add(this.ne_Angle);
            this.gb_Rotate.Controls.Add(this.btn_RotRight30);
            this.gb_Rotate.Controls.Add(this.btn_RotRight45);
            this.gb_Rotate.Controls.Add(this.btn_RotRight90);
            this.gb_Rotate.Controls.Add(this.btn_RotLeft30);
            this.gb_Rotate.Controls.Add(this.btn_RotLeft45);
            this.gb_Rotate.Controls.Add(this.btn_RotLeft90);
            resources.ApplyResources(this.gb_Rotate, "gb_Rotate");
            this.gb_Rotate.Name = "gb_Rotate";
            // 
            // btn_RotRight30
            // 
            this.btn_RotRight30.Image = Brivelin.PlugIns.PsiTherm.Properties.Resources.rotRight30;
            resources.ApplyResources(this.btn_RotRight30, "btn_RotRight30");
            this.btn_RotRight30.Name = "btn_RotRight30";
            this.btn_RotRight30.UseVisualStyleBackColor = true;
            this.btn_RotRight30.Click += new System.EventHandler(this.RotCounterClockWise_30_Click);
            // 
            // btn_RotRight45
            // 
            this.btn_RotRight45.Image = Brivelin.PlugIns.PsiTherm.Properties.Resources.rotRight45;
            resources.ApplyResources(this.btn_RotRight45, "btn_RotRight45");
            this.btn_RotRight45.Name = "btn_RotRight45";
            this.btn_RotRight45.UseVisualStyleBackColor = true;
            this.btn_RotRight45.Click += new System.EventHandler(this.RotCounterClockWise_45_Click);
            // 
            // btn_RotRight90
            // 
            this.btn_RotRight90.Image = Brivelin.PlugIns.PsiTherm.Properties.Resources.rotRight90;
            resources.ApplyResources(this.btn_RotRight90, "btn_RotRight90");
            this.btn_RotRight90.Name = "btn_RotRight90";
            this.btn_RotRight90.UseVisualStyleBackColor = true;
            this.btn_RotRight90.Click += new System.EventHandler(this.RotCounterClockWise_90_Click);
            // 
            // btn_RotLeft30
            // 
            this.btn_RotLeft30.Image = Brivelin.PlugIns.PsiTherm.Properties.Resources.rotLeft30;
            resources.ApplyResources(this.btn_RotLeft30, "btn_RotLeft30");
            this.btn_RotLeft30.Name = "btn_RotLeft30";
            this.btn_RotLeft30.UseVisualStyleBackColor = true;
            this.btn_RotLeft30.Click += new System.EventHandler(this.RotClockWise_30_Click);
            // 
            // btn_RotLeft45
            // 
            this.btn_RotLeft45.Image = Brivelin.PlugIns.PsiTherm.Properties.Resources.rotLeft45;
            resources.ApplyResources(this.btn_RotLeft45, "btn_RotLeft45");
            this.btn_RotLeft45.Name = "btn_RotLeft45";
            this.btn_RotLeft45.UseVisualStyleBackColor = true;
            this.btn_RotLeft45.Click += new System.EventHandler(this.RotClockWise_45_Click);
            // 
            // btn_RotLeft90
            // 
            this.btn_RotLeft90.Image = Brivelin.PlugIns.PsiTherm.Properties.Resources.rotLeft90;
            resources.ApplyResources(this.btn_RotLeft90, "btn_RotLeft90");
            this.btn_RotLeft90.Name = "btn_RotLeft90";
            this.btn_RotLeft90.UseVisualStyleBackColor = true;
            this.btn_RotLeft90.Click += new System.EventHandler(this.RotClockWise_90_Click);
            // 
            // gb_Move
            // 
            this.gb_Move.Controls.Add(this.lbl_X);
            this.gb_Move.Controls.Add(this.lbl_Y);
            this.gb_Move.Controls.Add(this.ne_dy);
            this.gb_Move.Controls.Add(this.ne_dx);
            resources.ApplyResources(this.gb_Move, "gb_Move");
            this.gb_Move.Name = "gb_Move";
            // 
            // lbl_X
            // 
            resources.ApplyResources(appearance2, "appearance2");
            this.lbl_X.Appearance = appearance2;
            resources.ApplyResources(this.lbl_X, "lbl_X");
            this.lbl_X.Name = "lbl_X";
            // 
            // lbl_Y
            // 
            resources.ApplyResources(appearance3, "appearance3");
            this.lbl_Y.Appearance = appearance3;
            resources.ApplyResources(this.lbl_Y, "lbl_Y");
            this.lbl_Y.Name = "lbl_Y";
            // 
            // ModulePlaceHelper
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gb_Move);
            this.Controls.Add(this.gb_Rotate);
            this.Controls.Add(this.btn_Ok);
            this.Controls.Add(this.gb_Mirrow);
            this.Controls.Add(this.gb_Select);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ModulePlaceHelper";
            this.ShowIcon = false;
            this.Load += new System.EventHandler(this.ModulePlaceHelper_Load);
            this.Shown += new System.EventHandler(this.ModulePlaceHelper_Shown);
            this.Layout += new System.Windows.Forms.LayoutEventHandler(this.ModulePlaceHelper_Layout);
            this.Validated += new System.EventHandler(this.ModulePlaceHelper_Validated);
            ((System.ComponentModel.ISupportInitialize)(this.gb_Select)).EndInit();
            this.gb_Select.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gb_Mirrow)).EndInit();
            this.gb_Mirrow.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ne_Angle)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ne_dx)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ne_dy)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gb_Rotate)).EndInit();
            this.gb_Rotate.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gb_Move)).EndInit();
            this.gb_Move.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private Infragistics.Win.Misc.UltraGroupBox gb_Select;
        private Infragistics.Win.Misc.UltraGroupBox gb_Mirrow;
        private System.Windows.Forms.Button btn_MirrowY;
        private System.Windows.Forms.Button btn_MirrowX;
        private System.Windows.Forms.ToolTip toolTip;
        private System.Windows.Forms.Button btn_Next;
        private System.Windows.Forms.Button btn_Prev;
        private System.Windows.Forms.Button btn_Ok;
        private Infragistics.Win.Misc.UltraGroupBox gb_Rotate;
        private System.Windows.Forms.Button btn_RotRight30;
        private System.Windows.Forms.Button btn_RotRight90;
        private System.Windows.Forms.Button btn_RotLeft30;
        private System.Windows.Forms.Button btn_RotLeft45;
        private System.Windows.Forms.Button btn_RotLeft90;
        private Infragistics.Win.Misc.UltraGroupBox gb_Move;
        /// <summary>
        /// Angle is limited to ±1000 here, and dx and dy to ±10,000,000. These limits apply to what
        /// the user types, not to the wrapping done in code.
        /// </summary>
        private Brivelin.CyGUI.Controls.NumericEditor ne_Angle;
        private Brivelin.CyGUI.Controls.NumericEditor ne_dy;
        private Brivelin.CyGUI.Controls.NumericEditor ne_dx;
        private System.Windows.Forms.Button btn_RotRight45;
        private Infragistics.Win.Misc.UltraLabel lbl_X;
        private Infragistics.Win.Misc.UltraLabel lbl_Y;
        private Infragistics.Win.Misc.UltraLabel lbl_Angle;
    }
}
