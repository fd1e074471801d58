/*
 * Builds the page's controls: a wizard-style tab control whose tabs, in index order, hold the
 * rectangle editors, the tube editors and the I-section editors, each set beside its sketch. It
 * also adds a length editor on the page itself and a group of nine position radio buttons among
 * black picture-box markers. Sizes, positions and texts come from the resource file. Events go to
 * handlers in the other part of the class: every radio button to DirCur_Dir_CheckedChanged, the
 * button to SaveEidt, and tab changes and page load to their own handlers.
 */
using Brivelin.CyGUI;
namespace DortaRo.Elements.Pages
{
    partial class BarEleBasePage
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;
        

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only an explicit Dispose(true) releases the components container; with disposing
            // false just the base cleanup runs.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BarEleBasePage));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab3 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            this.ultraTabPageControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.B_Pic = new Brivelin.CyGUI.Sketches.SketchStatic();
            this.label3 = new System.Windows.Forms.Label();
            this.ultraLabel1 = new System.Windows.Forms.Label();
            this.B_A = new Brivelin.CyGUI.Controls.NumericEditor();
            this.B_B = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraTabPageControl3 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.E_Pic = new Brivelin.CyGUI.Sketches.SketchStatic();
            this.ultraLabel2 = new System.Windows.Forms.Label();
            this.ultraLabel5 = new System.Windows.Forms.Label();
            this.E_NominalDiameter = new Brivelin.CyGUI.Controls.NumericEditor();
            this.E_WallThickness = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraTabPageControl2 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.I_Pic = new Brivelin.CyGUI.Sketches.SketchStatic();
            this.ultraLabel3 = new System.Windows.Forms.Label();
            this.ultraLabel4 = new System.Windows.Forms.Label();
            this.I_WebThickness = new Brivelin.CyGUI.Controls.NumericEditor();
            this.I_FlangeThickness = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraLabel7 = new System.Windows.Forms.Label();
            this.ultraLabel8 = new System.Windows.Forms.Label();
            this.I_B = new Brivelin.CyGUI.Controls.NumericEditor();
            this.I_A = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraLabel10 = new System.Windows.Forms.Label();
            this.L = new Brivelin.CyGUI.Controls.NumericEditor();
            this.CrossSectionDirectionCursorGroup = new Infragistics.Win.Misc.UltraGroupBox();
            this.CS_DirCur_C = new System.Windows.Forms.RadioButton();
            this.CS_DirCur_TopMiddle = new System.Windows.Forms.RadioButton();
            this.CS_DirCur_BottomRight = new System.Windows.Forms.RadioButton();
            this.CS_DirCur_BottomMiddle = new System.Windows.Forms.RadioButton();
            this.CS_DirCur_TopLeft = new System.Windows.Forms.RadioButton();
            this.CS_DirCur_LeftMiddle = new System.Windows.Forms.RadioButton();
            this.CS_DirCur_TopRight = new System.Windows.Forms.RadioButton();
            this.CS_DirCur_RightMiddle = new System.Windows.Forms.RadioButton();
            this.CS_DirCur_BottomLeft = new System.Windows.Forms.RadioButton();
            this.CS_DirCur_Left = new System.Windows.Forms.PictureBox();
            this.CS_DirCur_Center = new System.Windows.Forms.PictureBox();
            this.CS_DirCur_Right = new System.Windows.Forms.PictureBox();
            this.PART_TopCross = new System.Windows.Forms.PictureBox();
            this.PART_MiddleCross = new System.Windows.Forms.PictureBox();
            this.PART_BottomCross = new System.Windows.Forms.PictureBox();
            this.CrossSecitionGroup = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel11 = new Infragistics.Win.Misc.UltraLabel();
            this.SetCrossSectionDirCursorBtn = new Infragistics.Win.Misc.UltraButton();
            this.TabsCrossSection = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.sharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel12 = new System.Windows.Forms.Label();
            this.B_Thinkness = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraTabPageControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.B_Pic)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.B_A)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.B_B)).BeginInit();
            this.ultraTabPageControl3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.E_Pic)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.E_NominalDiameter)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.E_WallThickness)).BeginInit();
            this.ultraTabPageControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.I_Pic)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.I_WebThickness)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.I_FlangeThickness)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.I_B)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.I_A)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.L)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CrossSectionDirectionCursorGroup)).BeginInit();
            this.CrossSectionDirectionCursorGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.CS_DirCur_Left)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CS_DirCur_Center)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CS_DirCur_Right)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PART_TopCross)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PART_MiddleCross)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PART_BottomCross)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CrossSecitionGroup)).BeginInit();
            this.CrossSecitionGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TabsCrossSection)).BeginInit();
            this.TabsCrossSection.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.B_Thinkness)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraTabPageControl1
            // 
            this.ultraTabPageControl1.Controls.Add(this.B_Pic);
            this.ultraTabPageControl1.Controls.Add(this.label3);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel1);
            this.ultraTabPageControl1.Controls.Add(this.B_A);
            this.ultraTabPageControl1.Controls.Add(this.B_B);
            resources.ApplyResources(this.ultraTabPageControl1, "ultraTabPageControl1");
            this.ultraTabPageControl1.Name = "ultraTabPageControl1";
            // 
            // B_Pic
            // 
            this.B_Pic.BackColor = System.Drawing.Color.White;
            this.B_Pic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.B_Pic, "B_Pic");
            this.B_Pic.Name = "B_Pic";
            this.B_Pic.TabStop = false;
            // 
            // label3
            // 
            this.label3.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.ultraLabel1, "ultraLabel1");
            this.ultraLabel1.Name = "ultraLabel1";
            // 
            // B_A
            // 
            this.B_A.BackColor = System.Drawing.Color.Transparent;
            this.B_A.DecimalPlaces = -4;
            this.B_A.LabelWidth = 40;
            resources.ApplyResources(this.B_A, "B_A");
            this.B_A.MaxValue = 10000D;
            this.B_A.MinValue = 0.001D;
            this.B_A.Name = "B_A";
            this.B_A.Value = 1D;
            this.B_A.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // B_B
            // 
            this.B_B.BackColor = System.Drawing.Color.Transparent;
            this.B_B.DecimalPlaces = -4;
            this.B_B.LabelWidth = 40;
            resources.ApplyResources(this.B_B, "B_B");
            this.B_B.MaxValue = 10000D;
            this.B_B.MinValue = 0.001D;
            this.B_B.Name = "B_B";
            this.B_B.Value = 1D;
            this.B_B.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // ultraTabPageControl3
            // 
            this.ultraTabPageControl3.Controls.Add(this.ultraLabel12);
            this.ultraTabPageControl3.Controls.Add(this.B_Thinkness);
            this.ultraTabPageControl3.Controls.Add(this.E_Pic);
            this.ultraTabPageControl3.Controls.Add(this.ultraLabel2);
            this.ultraTabPageControl3.Controls.Add(this.ultraLabel5);
            this.ultraTabPageControl3.Controls.Add(this.E_NominalDiameter);
            this.ultraTabPageControl3.Controls.Add(this.E_WallThickness);
            resources.ApplyResources(this.ultraTabPageControl3, "ultraTabPageControl3");
            this.ultraTabPageControl3.Name = "ultraTabPageControl3";
            // 
            // E_Pic
            // 
            this.E_Pic.BackColor = System.Drawing.Color.White;
            this.E_Pic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.E_Pic, "E_Pic");
            this.E_Pic.Name = "E_Pic";
            this.E_Pic.TabStop = false;
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.ultraLabel2, "ultraLabel2");
            this.ultraLabel2.Name = "ultraLabel2";
            // 
            // ultraLabel5
            // 
            this.ultraLabel5.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.ultraLabel5, "ultraLabel5");
            this.ultraLabel5.Name = "ultraLabel5";
            // 
            // E_NominalDiameter
            // 
            this.E_NominalDiameter.BackColor = System.Drawing.Color.Transparent;
            this.E_NominalDiameter.DecimalPlaces = -4;
            this.E_NominalDiameter.LabelWidth = 40;
            resources.ApplyResources(this.E_NominalDiameter, "E_NominalDiameter");
            this.E_NominalDiameter.MaxValue = 10000D;
            this.E_NominalDiameter.MinValue = 0.001D;
            this.E_NominalDiameter.Name = "E_NominalDiameter";
            this.E_NominalDiameter.Value = 1D;
            this.E_NominalDiameter.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // E_WallThickness
            // 
            this.E_WallThickness.BackColor = System.Drawing.Color.Transparent;
            this.E_WallThickness.DecimalPlaces = -4;
            this.E_WallThickness.LabelWidth = 40;
            resources.ApplyResources(this.E_WallThickness, "E_WallThickness");
            this.E_WallThickness.MaxValue = 10000D;
            this.E_WallThickness.MinValue = 0.001D;
            this.E_WallThickness.Name = "E_WallThickness";
            this.E_WallThickness.Value = 1D;
            this.E_WallThickness.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // ultraTabPageControl2
            // 
            this.ultraTabPageControl2.Controls.Add(this.I_Pic);
            this.ultraTabPageControl2.Controls.Add(this.ultraLabel3);
            this.ultraTabPageControl2.Controls.Add(this.ultraLabel4);
            this.ultraTabPageControl2.Controls.Add(this.I_WebThickness);
            this.ultraTabPageControl2.Controls.Add(this.I_FlangeThickness);
            this.ultraTabPageControl2.Controls.Add(this.ultraLabel7);
            this.ultraTabPageControl2.Controls.Add(this.ultraLabel8);
            this.ultraTabPageControl2.Controls.Add(this.I_B);
            this.ultraTabPageControl2.Controls.Add(this.I_A);
            resources.ApplyResources(this.ultraTabPageControl2, "ultraTabPageControl2");
            this.ultraTabPageControl2.Name = "ultraTabPageControl2";
            // 
            // I_Pic
            // 
            this.I_Pic.BackColor = System.Drawing.Color.White;
            this.I_Pic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.I_Pic, "I_Pic");
            this.I_Pic.Name = "I_Pic";
            this.I_Pic.TabStop = false;
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.ultraLabel3, "ultraLabel3");
            this.ultraLabel3.Name = "ultraLabel3";
            // 
            // ultraLabel4
            // 
            this.ultraLabel4.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.ultraLabel4, "ultraLabel4");
            this.ultraLabel4.Name = "ultraLabel4";
            // 
            // I_WebThickness
            // 
            this.I_WebThickness.BackColor = System.Drawing.Color.Transparent;
            this.I_WebThickness.DecimalPlaces = -4;
            this.I_WebThickness.LabelWidth = 40;
            resources.ApplyResources(this.I_WebThickness, "I_WebThickness");
            this.I_WebThickness.MaxValue = 10000D;
            this.I_WebThickness.MinValue = 0.001D;
            this.I_WebThickness.Name = "I_WebThickness";
            this.I_WebThickness.Value = 1D;
            this.I_WebThickness.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // I_FlangeThickness
            // 
            this.I_FlangeThickness.BackColor = System.Drawing.Color.Transparent;
            this.I_FlangeThickness.DecimalPlaces = -4;
            this.I_FlangeThickness.LabelWidth = 40;
            resources.ApplyResources(this.I_FlangeThickness, "I_FlangeThickness");
            this.I_FlangeThickness.MaxValue = 10000D;
            this.I_FlangeThickness.MinValue = 0.001D;
            this.I_FlangeThickness.Name = "I_FlangeThickness";
            this.I_FlangeThickness.Value = 1D;
            this.I_FlangeThickness.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // ultraLabel7
            // 
            this.ultraLabel7.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.ultraLabel7, "ultraLabel7");
            this.ultraLabel7.Name = "ultraLabel7";
            // 
            // ultraLabel8
            // 
            this.ultraLabel8.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.ultraLabel8, "ultraLabel8");
            this.ultraLabel8.Name = "ultraLabel8";
            // 
            // I_B
            // 
            this.I_B.BackColor = System.Drawing.Color.Transparent;
            this.I_B.DecimalPlaces = -4;
            this.I_B.LabelWidth = 40;
            resources.ApplyResources(this.I_B, "I_B");
            this.I_B.MaxValue = 10000D;
            this.I_B.MinValue = 0.001D;
            this.I_B.Name = "I_B";
            this.I_B.Value = 1D;
            this.I_B.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // I_A
            // 
            this.I_A.BackColor = System.Drawing.Color.Transparent;
            this.I_A.DecimalPlaces = -4;
            this.I_A.LabelWidth = 40;
            resources.ApplyResources(this.I_A, "I_A");
            this.I_A.MaxValue = 10000D;
            this.I_A.MinValue = 0.001D;
            this.I_A.Name = "I_A";
            this.I_A.Value = 1D;
            this.I_A.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // ultraLabel10
            // 
            resources.ApplyResources(this.ultraLabel10, "ultraLabel10");
            this.ultraLabel10.Name = "ultraLabel10";
            // 
            // L
            // 
            this.L.BackColor = System.Drawing.Color.Transparent;
            this.L.DecimalPlaces = -4;
            this.L.LabelWidth = 40;
            resources.ApplyResources(this.L, "L");
            this.L.MaxValue = 10000D;
            this.L.MinValue = 0.001D;
            this.L.Name = "L";
            this.L.Value = 1D;
            this.L.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // CrossSectionDirectionCursorGroup
            // 
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.CS_DirCur_C);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.CS_DirCur_TopMiddle);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.CS_DirCur_BottomRight);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.CS_DirCur_BottomMiddle);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.CS_DirCur_TopLeft);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.CS_DirCur_LeftMiddle);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.CS_DirCur_TopRight);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.CS_DirCur_RightMiddle);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.CS_DirCur_BottomLeft);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.CS_DirCur_Left);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.CS_DirCur_Center);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.CS_DirCur_Right);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.PART_TopCross);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.PART_MiddleCross);
            this.CrossSectionDirectionCursorGroup.Controls.Add(this.PART_BottomCross);
            resources.ApplyResources(this.CrossSectionDirectionCursorGroup, "CrossSectionDirectionCursorGroup");
            this.CrossSectionDirectionCursorGroup.Name = "CrossSectionDirectionCursorGroup";
            // 
            // CS_DirCur_C
            // 
            resources.ApplyResources(this.CS_DirCur_C, "CS_DirCur_C");
            this.CS_DirCur_C.Name = "CS_DirCur_C";
            this.CS_DirCur_C.TabStop = true;
            this.CS_DirCur_C.UseVisualStyleBackColor = true;
            this.CS_DirCur_C.CheckedChanged += new System.EventHandler(this.DirCur_Dir_CheckedChanged);
            // 
            // CS_DirCur_TopMiddle
            // 
            resources.ApplyResources(this.CS_DirCur_TopMiddle, "CS_DirCur_TopMiddle");
            this.CS_DirCur_TopMiddle.Name = "CS_DirCur_TopMiddle";
            this.CS_DirCur_TopMiddle.TabStop = true;
            this.CS_DirCur_TopMiddle.UseVisualStyleBackColor = true;
            this.CS_DirCur_TopMiddle.CheckedChanged += new System.EventHandler(this.DirCur_Dir_CheckedChanged);
            // 
            // CS_DirCur_BottomRight
            // 
            resources.ApplyResources(this.CS_DirCur_BottomRight, "CS_DirCur_BottomRight");
            this.CS_DirCur_BottomRight.Name = "CS_DirCur_BottomRight";
            this.CS_DirCur_BottomRight.TabStop = true;
            this.CS_DirCur_BottomRight.UseVisualStyleBackColor = true;
            this.CS_DirCur_BottomRight.CheckedChanged += new System.EventHandler(this.DirCur_Dir_CheckedChanged);
            // 
            // CS_DirCur_BottomMiddle
            // 
            resources.ApplyResources(this.CS_DirCur_BottomMiddle, "CS_DirCur_BottomMiddle");
            this.CS_DirCur_BottomMiddle.Name = "CS_DirCur_BottomMiddle";
            this.CS_DirCur_BottomMiddle.TabStop = true;
            this.CS_DirCur_BottomMiddle.UseVisualStyleBackColor = true;
            this.CS_DirCur_BottomMiddle.CheckedChanged += new System.EventHandler(this.DirCur_Dir_CheckedChanged);
            // 
            // CS_DirCur_TopLeft
            // 
            resources.ApplyResources(this.CS_DirCur_TopLeft, "CS_DirCur_TopLeft");
            this.CS_DirCur_TopLeft.Name = "CS_DirCur_TopLeft";
            this.CS_DirCur_TopLeft.TabStop = true;
            this.CS_DirCur_TopLeft.UseVisualStyleBackColor = true;
            this.CS_DirCur_TopLeft.CheckedChanged += new System.EventHandler(this.DirCur_Dir_CheckedChanged);
            // 
            // CS_DirCur_LeftMiddle
            // 
            resources.ApplyResources(this.CS_DirCur_LeftMiddle, "CS_DirCur_LeftMiddle");
            this.CS_DirCur_LeftMiddle.Name = "CS_DirCur_LeftMiddle";
            this.CS_DirCur_LeftMiddle.TabStop = true;
            this.CS_DirCur_LeftMiddle.UseVisualStyleBackColor = true;
            this.CS_DirCur_LeftMiddle.CheckedChanged += new System.EventHandler(this.DirCur_Dir_CheckedChanged);
            // 
            // CS_DirCur_TopRight
            // 
            resources.ApplyResources(this.CS_DirCur_TopRight, "CS_DirCur_TopRight");
            this.CS_DirCur_TopRight.Name = "CS_DirCur_TopRight";
            this.CS_DirCur_TopRight.TabStop = true;
            this.CS_DirCur_TopRight.UseVisualStyleBackColor = true;
            this.CS_DirCur_TopRight.CheckedChanged += new System.EventHandler(this.DirCur_Dir_CheckedChanged);
            // 
            // CS_DirCur_RightMiddle
            // 
            resources.ApplyResources(this.CS_DirCur_RightMiddle, "CS_DirCur_RightMiddle");
            this.CS_DirCur_RightMiddle.Name = "CS_DirCur_RightMiddle";
            this.CS_DirCur_RightMiddle.TabStop = true;
            this.CS_DirCur_RightMiddle.UseVisualStyleBackColor = true;
            this.CS_DirCur_RightMiddle.CheckedChanged += new System.EventHandler(this.DirCur_Dir_CheckedChanged);
            // 
            // CS_DirCur_BottomLeft
            // 
            resources.ApplyResources(this.CS_DirCur_BottomLeft, "CS_DirCur_BottomLeft");
            this.CS_DirCur_BottomLeft.Name = "CS_DirCur_BottomLeft";
            this.CS_DirCur_BottomLeft.TabStop = true;
            this.CS_DirCur_BottomLeft.UseVisualStyleBackColor = true;
            this.CS_DirCur_BottomLeft.CheckedChanged += new System.EventHandler(this.DirCur_Dir_CheckedChanged);
            // 
            // CS_DirCur_Left
            // 
            this.CS_DirCur_Left.BackColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.CS_DirCur_Left, "CS_DirCur_Left");
            this.CS_DirCur_Left.Name = "CS_DirCur_Left";
            this.CS_DirCur_Left.TabStop = false;
            // 
            // CS_DirCur_Center
            // 
            this.CS_DirCur_Center.BackColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.CS_DirCur_Center, "CS_DirCur_Center");
            this.CS_DirCur_Center.Name = "CS_DirCur_Center";
            this.CS_DirCur_Center.TabStop = false;
            // 
            // CS_DirCur_Right
            // 
            this.CS_DirCur_Right.BackColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.CS_DirCur_Right, "CS_DirCur_Right");
            this.CS_DirCur_Right.Name = "CS_DirCur_Right";
            this.CS_DirCur_Right.TabStop = false;
            // 
            // PART_TopCross
            // 
            this.PART_TopCross.BackColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.PART_TopCross, "PART_TopCross");
            this.PART_TopCross.Name = "PART_TopCross";
            this.PART_TopCross.TabStop = false;
            // 
            // PART_MiddleCross
            // 
            this.PART_MiddleCross.BackColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.PART_MiddleCross, "PART_MiddleCross");
            this.PART_MiddleCross.Name = "PART_MiddleCross";
            this.PART_MiddleCross.TabStop = false;
            // 
            // PART_BottomCross
            // 
            this.PART_BottomCross.BackColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.PART_BottomCross, "PART_BottomCross");
            this.PART_BottomCross.Name = "PART_BottomCross";
            this.PART_BottomCross.TabStop = false;
            // 
            // CrossSecitionGroup
            // 
            this.CrossSecitionGroup.Controls.Add(this.ultraLabel11);
            this.CrossSecitionGroup.Controls.Add(this.CrossSectionDirectionCursorGroup);
            resources.ApplyResources(this.CrossSecitionGroup, "CrossSecitionGroup");
            this.CrossSecitionGroup.Name = "CrossSecitionGroup";
            // 
            // ultraLabel11
            // 
            resources.ApplyResources(this.ultraLabel11, "ultraLabel11");
            this.ultraLabel11.Name = "ultraLabel11";
            // 
            // SetCrossSectionDirCursorBtn
            // 
            resources.ApplyResources(this.SetCrossSectionDirCursorBtn, "SetCrossSectionDirCursorBtn");
            this.SetCrossSectionDirCursorBtn.Name = "SetCrossSectionDirCursorBtn";
            this.SetCrossSectionDirCursorBtn.Click += new System.EventHandler(this.SaveEidt);
            // 
            // TabsCrossSection
            // 
            appearance1.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "FontData|";
            this.TabsCrossSection.Appearance = appearance1;
            appearance2.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData|";
            this.TabsCrossSection.ClientAreaAppearance = appearance2;
            appearance3.BackColor = System.Drawing.Color.Transparent;
            appearance3.BackColorAlpha = Infragistics.Win.Alpha.Transparent;
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "FontData|";
            this.TabsCrossSection.CloseButtonAppearance = appearance3;
            this.TabsCrossSection.Controls.Add(this.sharedControlsPage1);
            this.TabsCrossSection.Controls.Add(this.ultraTabPageControl1);
            this.TabsCrossSection.Controls.Add(this.ultraTabPageControl3);
            this.TabsCrossSection.Controls.Add(this.ultraTabPageControl2);
            resources.ApplyResources(this.TabsCrossSection, "TabsCrossSection");
            this.TabsCrossSection.Name = "TabsCrossSection";
            this.TabsCrossSection.SharedControlsPage = this.sharedControlsPage1;
            this.TabsCrossSection.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.Wizard;
            ultraTab2.TabPage = this.ultraTabPageControl1;
            resources.ApplyResources(ultraTab2, "ultraTab2");
            ultraTab2.ForceApplyResources = "";
            ultraTab3.TabPage = this.ultraTabPageControl3;
            resources.ApplyResources(ultraTab3, "ultraTab3");
            ultraTab3.ForceApplyResources = "";
            ultraTab1.TabPage = this.ultraTabPageControl2;
            resources.ApplyResources(ultraTab1, "ultraTab1");
            ultraTab1.ForceApplyResources = "";
            this.TabsCrossSection.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab2,
            ultraTab3,
            ultraTab1});
            this.TabsCrossSection.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.VisualStudio2005;
            this.TabsCrossSection.SelectedTabChanged += new Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventHandler(this.TabsCrossSection_SelectedTabChanged);
            // 
            // sharedControlsPage1
            // 
            resources.ApplyResources(this.sharedControlsPage1, "sharedControlsPage1");
            this.sharedControlsPage1.Name = "sharedControlsPage1";
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Controls.Add(this.TabsCrossSection);
            resources.ApplyResources(this.ultraGroupBox1, "ultraGroupBox1");
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            // 
            // ultraLabel12
            // 
            this.ultraLabel12.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.ultraLabel12, "ultraLabel12");
            this.ultraLabel12.Name = "ultraLabel12";
            // 
            // B_Thinkness
            // 
            this.B_Thinkness.BackColor = System.Drawing.Color.Transparent;
            this.B_Thinkness.DecimalPlaces = -4;
            this.B_Thinkness.LabelWidth = 40;
            resources.ApplyResources(this.B_Thinkness, "B_Thinkness");
            this.B_Thinkness.MaxValue = 10000D;
            this.B_Thinkness.Name = "B_Thinkness";
            this.B_Thinkness.Value = 1D;
            this.B_Thinkness.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // BarEleBasePage
            // 
            this.Controls.Add(this.SetCrossSectionDirCursorBtn);
            this.Controls.Add(this.CrossSecitionGroup);
            this.Controls.Add(this.ultraLabel10);
            this.Controls.Add(this.L);
            this.Controls.Add(this.ultraGroupBox1);
            resources.ApplyResources(this, "$this");
            this.Name = "BarEleBasePage";
            this.Load += new System.EventHandler(this.BarEleBasePage_Load);
            this.ultraTabPageControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.B_Pic)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.B_A)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.B_B)).EndInit();
            this.ultraTabPageControl3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.E_Pic)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.E_NominalDiameter)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.E_WallThickness)).EndInit();
            this.ultraTabPageControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.I_Pic)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.I_WebThickness)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.I_FlangeThickness)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.I_B)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.I_A)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.L)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CrossSectionDirectionCursorGroup)).EndInit();
            this.CrossSectionDirectionCursorGroup.ResumeLayout(false);
            this.CrossSectionDirectionCursorGroup.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.CS_DirCur_Left)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CS_DirCur_Center)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CS_DirCur_Right)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PART_TopCross)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PART_MiddleCross)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PART_BottomCross)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CrossSecitionGroup)).EndInit();
            this.CrossSecitionGroup.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.TabsCrossSection)).EndInit();
            this.TabsCrossSection.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.B_Thinkness)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        /// <summary>
        /// Shows Data.Height, while B_B shows Data.Width; on the rectangle tab both are written
        /// back the same way.
        /// </summary>
        private Brivelin.CyGUI.Controls.NumericEditor B_A;
        private System.Windows.Forms.Label ultraLabel1;
        private Brivelin.CyGUI.Controls.NumericEditor B_B;
        private System.Windows.Forms.Label label3;
        private Brivelin.CyGUI.Controls.NumericEditor E_NominalDiameter;
        private System.Windows.Forms.Label ultraLabel2;
        private Brivelin.CyGUI.Controls.NumericEditor E_WallThickness;
        private System.Windows.Forms.Label ultraLabel5;
        private Brivelin.CyGUI.Controls.NumericEditor I_WebThickness;
        private Brivelin.CyGUI.Controls.NumericEditor I_FlangeThickness;
        private System.Windows.Forms.Label ultraLabel3;
        private System.Windows.Forms.Label ultraLabel4;
        private Brivelin.CyGUI.Controls.NumericEditor I_B;
        private Brivelin.CyGUI.Controls.NumericEditor I_A;
        private System.Windows.Forms.Label ultraLabel7;
        private System.Windows.Forms.Label ultraLabel8;
        private System.Windows.Forms.Label ultraLabel10;
        private Brivelin.CyGUI.Controls.NumericEditor L;
        private Infragistics.Win.Misc.UltraGroupBox CrossSectionDirectionCursorGroup;
        private System.Windows.Forms.RadioButton CS_DirCur_C;
        private System.Windows.Forms.RadioButton CS_DirCur_TopRight;
        private System.Windows.Forms.RadioButton CS_DirCur_TopLeft;
        private System.Windows.Forms.RadioButton CS_DirCur_TopMiddle;
        private System.Windows.Forms.RadioButton CS_DirCur_LeftMiddle;
        private System.Windows.Forms.RadioButton CS_DirCur_RightMiddle;
        private System.Windows.Forms.RadioButton CS_DirCur_BottomMiddle;
        private System.Windows.Forms.RadioButton CS_DirCur_BottomRight;
        private System.Windows.Forms.RadioButton CS_DirCur_BottomLeft;
        private System.Windows.Forms.PictureBox CS_DirCur_Left;
        private System.Windows.Forms.PictureBox CS_DirCur_Center;
        private System.Windows.Forms.PictureBox CS_DirCur_Right;
        private System.Windows.Forms.PictureBox PART_TopCross;
        private System.Windows.Forms.PictureBox PART_MiddleCross;
        private System.Windows.Forms.PictureBox PART_BottomCross;
        private Infragistics.Win.Misc.UltraGroupBox CrossSecitionGroup;
        private Infragistics.Win.Misc.UltraLabel ultraLabel11;
        private Infragistics.Win.Misc.UltraButton SetCrossSectionDirCursorBtn;
        /// <summary>
        /// Tabs are added as ultraTab2, ultraTab3, ultraTab1, so index 0 is ultraTabPageControl1
        /// (B_ editors), 1 is ultraTabPageControl3 (E_ editors and B_Thinkness) and 2 is
        /// ultraTabPageControl2 (I_ editors); the index switches in the other part depend on this
        /// order.
        /// </summary>
        private Infragistics.Win.UltraWinTabControl.UltraTabControl TabsCrossSection;
        private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage sharedControlsPage1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl3;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl2;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        private Brivelin.CyGUI.Sketches.SketchStatic B_Pic;
        private Brivelin.CyGUI.Sketches.SketchStatic I_Pic;
        private Brivelin.CyGUI.Sketches.SketchStatic E_Pic;
        /// <summary>
        /// Sits on the tube tab despite its B_ prefix and maps to Data.WallThickness; unlike the
        /// other NumericEditors it sets no MinValue.
        /// </summary>
        private Brivelin.CyGUI.Controls.NumericEditor B_Thinkness;
        private System.Windows.Forms.Label ultraLabel12;

    }
}
