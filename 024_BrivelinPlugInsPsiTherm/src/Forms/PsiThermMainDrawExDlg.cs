/*
 * Holds a dialog of drawing options: two iso check boxes with a lettering height, and two free iso
 * entries that each have an on/off check, a temperature and a color, plus one shared line width.
 * Callers set the values before the dialog is shown and read them afterwards. The properties and
 * the index-based Get/Set methods read and write the controls directly, so the controls are the
 * only store of these values. Load and each free-entry CheckedChanged call UpdateControlStates,
 * which keeps each entry's fields enabled only while its check is on. A color button seeds its
 * ColorDialog from its swatch and writes the chosen color back only on OK.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
    public class PsiThermMainDrawExDlg : CyDialog
    {
        private IContainer components;
        private UltraGroupBox isoGroupBox;
        private UltraCheckEditor isoColoredCheckEditor;
        private UltraCheckEditor isoLetteringCheckEditor;
        private UltraLabel letteringHeightLabel;
        private Brivelin.CyGUI.Controls.NumericEditor letteringHeightEditor;
        private UltraGroupBox freeIsoGroupBox;
        private UltraCheckEditor freeIso1CheckEditor;
        private UltraCheckEditor freeIso2CheckEditor;
        private UltraLabel freeIso1Label;
        private UltraLabel freeIso1TempLabel;
        private CyGUI.Controls.NumericEditor freeIso1TempEditor;
        private UltraLabel freeIso1ColorLabel;
        private UltraLabel freeIso1ColorSwatch;
        private UltraLabel freeIso2ColorLabel;
        private UltraLabel freeIso2ColorSwatch;
        private UltraLabel freeIso2Label;
        private UltraLabel freeIso2TempLabel;
        private CyGUI.Controls.NumericEditor freeIso2TempEditor;
        private ColorDialog freeIso1ColorDialog;
        private ColorDialog freeIso2ColorDialog;
        private UltraButton freeIso2ColorButton;
        private UltraButton freeIso1ColorButton;
        private UltraLabel lineWidthLabel;
        private CyGUI.Controls.NumericEditor lineWidthEditor;
        private UltraLabel lineWidthUnitLabel;

        public bool DrawIsoColored
        {
            get
            {
                return this.isoColoredCheckEditor.Checked;
            }
            set
            {
                this.isoColoredCheckEditor.Checked = value;
            }
        }
        public bool DrawIsoWithLettering
        {
            get
            {
                return this.isoLetteringCheckEditor.Checked;
            }
            set
            {
                this.isoLetteringCheckEditor.Checked = value;
            }
        }

        /// <summary>
        /// InitializeComponent gives this editor a MaxValue of 10.0, two decimal places and a
        /// starting Value of 1.0; the line width editor is set up the same way.
        /// </summary>
        public double DrawIsoLetteringHeight
        {
            get
            {
                return this.letteringHeightEditor.Value;
            }
            set
            {
                this.letteringHeightEditor.Value = value;
            }
        }
        public double DrawFreeIsoLineWidth
        {
            get
            {
                return this.lineWidthEditor.Value;
            }
            set
            {
                this.lineWidthEditor.Value = value;
            }
        }

        /// <summary>
        /// Index 0 selects the first free entry and 1 the second; any other index returns false
        /// rather than throwing, so DrawFreeIsoWithGet(2) yields false.
        /// </summary>
        public bool DrawFreeIsoWithGet(int i)
        {
            switch (i)
            {
                case 0:
                    return this.freeIso1CheckEditor.Checked;
                case 1:
                    return this.freeIso2CheckEditor.Checked;
            }
            return false;
        }
        /// <summary>
        /// An index other than 0 or 1 returns 0. The temperature editors are set up with a range of
        /// -100000 to 100000, two decimal places and a starting Value of 1.0.
        /// </summary>
        public double DrawFreeIsoTempGet(int i)
        {
            switch (i)
            {
                case 0:
                    return this.freeIso1TempEditor.Value;
                case 1:
                    return this.freeIso2TempEditor.Value;
            }
            return 0;
        }
        /// <summary>
        /// The color lives only in the swatch label's Appearance.BackColor, which starts as White.
        /// An index other than 0 or 1 returns Black.
        /// </summary>
        public System.Drawing.Color DrawFreeIsoColorGet(int i)
        {
            switch (i)
            {
                case 0:
                    return this.freeIso1ColorSwatch.Appearance.BackColor;
                case 1:
                    return this.freeIso2ColorSwatch.Appearance.BackColor;
            }
            return System.Drawing.Color.Black;
        }

        /// <summary>
        /// An index other than 0 or 1 does nothing: there is no default branch and no exception.
        /// </summary>
        public void DrawFreeIsoWithSet(int i, bool val)
        {
            switch (i)
            {
                case 0:
                    this.freeIso1CheckEditor.Checked = val;
                    return;
                case 1:
                    this.freeIso2CheckEditor.Checked = val;
                    return;
            }
        }
        public void DrawFreeIsoTempSet(int i, double val)
        {
            switch (i)
            {
                case 0:
                    this.freeIso1TempEditor.Value = val;
                    return;
                case 1:
                    this.freeIso2TempEditor.Value = val;
                    return;
            }
        }
        /// <summary>
        /// A color set here is also what the matching color button later loads into its ColorDialog
        /// as the starting choice.
        /// </summary>
        public void DrawFreeIsoColorSet(int i, System.Drawing.Color val)
        {
            switch (i)
            {
                case 0:
                    this.freeIso1ColorSwatch.Appearance.BackColor = val;
                    return;
                case 1:
                    this.freeIso2ColorSwatch.Appearance.BackColor = val;
                    return;
            }
        }
        /// <summary>
        /// flag2 caches each entry's checked state for its three labels; the editor, button and
        /// swatch read Checked directly, with the same result. Only the two free entries are
        /// affected; the line width editor and the iso group stay enabled.
        /// </summary>
        private void UpdateControlStates()
        {
            bool flag2 = this.freeIso1CheckEditor.Checked;
            this.freeIso1TempEditor.Enabled = this.freeIso1CheckEditor.Checked;
            this.freeIso1ColorButton.Enabled = this.freeIso1CheckEditor.Checked;
            this.freeIso1ColorSwatch.Enabled = this.freeIso1CheckEditor.Checked;
            this.freeIso1TempLabel.Enabled = flag2;
            this.freeIso1ColorLabel.Enabled = flag2;
            this.freeIso1Label.Enabled = flag2;
            flag2 = this.freeIso2CheckEditor.Checked;
            this.freeIso2TempEditor.Enabled = this.freeIso2CheckEditor.Checked;
            this.freeIso2ColorButton.Enabled = this.freeIso2CheckEditor.Checked;
            this.freeIso2ColorSwatch.Enabled = this.freeIso2CheckEditor.Checked;
            this.freeIso2TempLabel.Enabled = flag2;
            this.freeIso2ColorLabel.Enabled = flag2;
            this.freeIso2Label.Enabled = flag2;
        }
        public PsiThermMainDrawExDlg()
            : base(DialogCreateFlags.Default)
        {
            this.InitializeComponent();
        }
        /// <summary>
        /// Applies the enable rules once when the dialog loads, so checks set through
        /// DrawFreeIsoWithSet before showing are reflected in the enabled state.
        /// </summary>
        private void PsiThermMainDrawExDlg_Load(object sender, EventArgs e)
        {
            this.UpdateControlStates();
        }
        private void freeIso1CheckEditor_CheckedChanged(object sender, EventArgs e)
        {
            this.UpdateControlStates();
        }
        private void freeIso2CheckEditor_CheckedChanged(object sender, EventArgs e)
        {
            this.UpdateControlStates();
        }
        /// <summary>
        /// The dialog starts from the swatch's current color; Cancel or any other non-OK result
        /// returns and leaves the swatch unchanged. An exception is logged with its stack trace
        /// only, and the swatch keeps its old color.
        /// </summary>
        private void freeIso1ColorButton_Click(object sender, EventArgs e)
        {
            try
            {
                this.freeIso1ColorDialog.Color = this.freeIso1ColorSwatch.Appearance.BackColor;
                if (this.freeIso1ColorDialog.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                this.freeIso1ColorSwatch.Appearance.BackColor = this.freeIso1ColorDialog.Color;
            }
            catch (Exception exc)
            {
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Mirrors the first button's handler but uses the second entry's dialog and swatch.
        /// </summary>
        private void freeIso2ColorButton_Click(object sender, EventArgs e)
        {
            try
            {
                this.freeIso2ColorDialog.Color = this.freeIso2ColorSwatch.Appearance.BackColor;
                if (this.freeIso2ColorDialog.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                this.freeIso2ColorSwatch.Appearance.BackColor = this.freeIso2ColorDialog.Color;
            }
            catch (Exception exc)
            {
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Initialization is bracketed by BeginInit/SuspendLayout and the matching
        /// EndInit/ResumeLayout calls at the end. In between, it nests the controls in the two
        /// group boxes and applies resources to them. It also sets the editor ranges, makes the
        /// swatches white and the other backgrounds transparent, and wires the Click,
        /// CheckedChanged and Load handlers the class depends on.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(PsiThermMainDrawExDlg));
            Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            this.isoGroupBox = new UltraGroupBox();
            this.letteringHeightEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.letteringHeightLabel = new UltraLabel();
            this.isoLetteringCheckEditor = new UltraCheckEditor();
            this.isoColoredCheckEditor = new UltraCheckEditor();
            this.freeIsoGroupBox = new UltraGroupBox();
            this.lineWidthLabel = new UltraLabel();
            this.lineWidthEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.lineWidthUnitLabel = new UltraLabel();
            this.freeIso2ColorButton = new UltraButton();
            this.freeIso1ColorButton = new UltraButton();
            this.freeIso2ColorLabel = new UltraLabel();
            this.freeIso2ColorSwatch = new UltraLabel();
            this.freeIso2Label = new UltraLabel();
            this.freeIso2TempLabel = new UltraLabel();
            this.freeIso2TempEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.freeIso1ColorLabel = new UltraLabel();
            this.freeIso1ColorSwatch = new UltraLabel();
            this.freeIso1Label = new UltraLabel();
            this.freeIso1TempLabel = new UltraLabel();
            this.freeIso1TempEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.freeIso2CheckEditor = new UltraCheckEditor();
            this.freeIso1CheckEditor = new UltraCheckEditor();
            this.freeIso1ColorDialog = new ColorDialog();
            this.freeIso2ColorDialog = new ColorDialog();
            ((ISupportInitialize)this.isoGroupBox).BeginInit();
            this.isoGroupBox.SuspendLayout();
            ((ISupportInitialize)this.letteringHeightEditor).BeginInit();
            ((ISupportInitialize)this.isoLetteringCheckEditor).BeginInit();
            ((ISupportInitialize)this.isoColoredCheckEditor).BeginInit();
            ((ISupportInitialize)this.freeIsoGroupBox).BeginInit();
            this.freeIsoGroupBox.SuspendLayout();
            ((ISupportInitialize)this.lineWidthEditor).BeginInit();
            ((ISupportInitialize)this.freeIso2TempEditor).BeginInit();
            ((ISupportInitialize)this.freeIso1TempEditor).BeginInit();
            ((ISupportInitialize)this.freeIso2CheckEditor).BeginInit();
            ((ISupportInitialize)this.freeIso1CheckEditor).BeginInit();
            base.SuspendLayout();
            componentResourceManager.ApplyResources(this.isoGroupBox, A.TF.L(50282));
            this.isoGroupBox.Controls.Add(this.letteringHeightEditor);
            this.isoGroupBox.Controls.Add(this.letteringHeightLabel);
            this.isoGroupBox.Controls.Add(this.isoLetteringCheckEditor);
            this.isoGroupBox.Controls.Add(this.isoColoredCheckEditor);
            this.isoGroupBox.HeaderBorderStyle = UIElementBorderStyle.Solid;
            this.isoGroupBox.HeaderPosition = GroupBoxHeaderPosition.TopOnBorder;
            this.isoGroupBox.Name = A.TF.L(50282);
            this.isoGroupBox.ViewStyle = GroupBoxViewStyle.Office2007;
            this.letteringHeightEditor.BackColor = System.Drawing.Color.Transparent;
            this.letteringHeightEditor.DecimalPlaces = 2;
            this.letteringHeightEditor.LabelWidth = 40;
            componentResourceManager.ApplyResources(this.letteringHeightEditor, A.TF.L(50303));
            this.letteringHeightEditor.MaxValue = 10.0;
            this.letteringHeightEditor.Name = A.TF.L(50303);
            this.letteringHeightEditor.Value = 1.0;
            this.letteringHeightEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Scaled;
            appearance.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance, A.TF.L(40168));
            componentResourceManager.ApplyResources(appearance.FontData, A.TF.L(50338));
            appearance.ForceApplyResources = A.TF.L(37235);
            this.letteringHeightLabel.Appearance = appearance;
            componentResourceManager.ApplyResources(this.letteringHeightLabel, A.TF.L(50379));
            this.letteringHeightLabel.Name = A.TF.L(50379);
            componentResourceManager.ApplyResources(this.isoLetteringCheckEditor, A.TF.L(50418));
            this.isoLetteringCheckEditor.BackColor = System.Drawing.Color.Transparent;
            this.isoLetteringCheckEditor.BackColorInternal = System.Drawing.Color.Transparent;
            appearance2.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance2.FontData, A.TF.L(39356));
            componentResourceManager.ApplyResources(appearance2, A.TF.L(39333));
            appearance2.ForceApplyResources = A.TF.L(37235);
            this.isoLetteringCheckEditor.CheckedAppearance = appearance2;
            this.isoLetteringCheckEditor.Name = A.TF.L(50418);
            this.isoColoredCheckEditor.BackColor = System.Drawing.Color.Transparent;
            this.isoColoredCheckEditor.BackColorInternal = System.Drawing.Color.Transparent;
            appearance3.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance3.FontData, A.TF.L(41859));
            componentResourceManager.ApplyResources(appearance3, A.TF.L(40005));
            appearance3.ForceApplyResources = A.TF.L(37235);
            this.isoColoredCheckEditor.CheckedAppearance = appearance3;
            componentResourceManager.ApplyResources(this.isoColoredCheckEditor, A.TF.L(50457));
            this.isoColoredCheckEditor.Name = A.TF.L(50457);
            componentResourceManager.ApplyResources(this.freeIsoGroupBox, A.TF.L(50488));
            this.freeIsoGroupBox.Controls.Add(this.lineWidthLabel);
            this.freeIsoGroupBox.Controls.Add(this.lineWidthEditor);
            this.freeIsoGroupBox.Controls.Add(this.lineWidthUnitLabel);
            this.freeIsoGroupBox.Controls.Add(this.freeIso2ColorButton);
            this.freeIsoGroupBox.Controls.Add(this.freeIso1ColorButton);
            this.freeIsoGroupBox.Controls.Add(this.freeIso2ColorLabel);
            this.freeIsoGroupBox.Controls.Add(this.freeIso2ColorSwatch);
            this.freeIsoGroupBox.Controls.Add(this.freeIso2Label);
            this.freeIsoGroupBox.Controls.Add(this.freeIso2TempLabel);
            this.freeIsoGroupBox.Controls.Add(this.freeIso2TempEditor);
            this.freeIsoGroupBox.Controls.Add(this.freeIso1ColorLabel);
            this.freeIsoGroupBox.Controls.Add(this.freeIso1ColorSwatch);
            this.freeIsoGroupBox.Controls.Add(this.freeIso1Label);
            this.freeIsoGroupBox.Controls.Add(this.freeIso1TempLabel);
            this.freeIsoGroupBox.Controls.Add(this.freeIso1TempEditor);
            this.freeIsoGroupBox.Controls.Add(this.freeIso2CheckEditor);
            this.freeIsoGroupBox.Controls.Add(this.freeIso1CheckEditor);
            this.freeIsoGroupBox.HeaderBorderStyle = UIElementBorderStyle.Solid;
            this.freeIsoGroupBox.HeaderPosition = GroupBoxHeaderPosition.TopOnBorder;
            this.freeIsoGroupBox.Name = A.TF.L(50488);
            this.freeIsoGroupBox.ViewStyle = GroupBoxViewStyle.Office2007;
            appearance4.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance4, A.TF.L(41432));
            componentResourceManager.ApplyResources(appearance4.FontData, A.TF.L(50523));
            appearance4.ForceApplyResources = A.TF.L(37235);
            this.lineWidthLabel.Appearance = appearance4;
            componentResourceManager.ApplyResources(this.lineWidthLabel, A.TF.L(50566));
            this.lineWidthLabel.Name = A.TF.L(50566);
            this.lineWidthEditor.BackColor = System.Drawing.Color.Transparent;
            this.lineWidthEditor.DecimalPlaces = 2;
            this.lineWidthEditor.LabelWidth = 40;
            componentResourceManager.ApplyResources(this.lineWidthEditor, A.TF.L(50595));
            this.lineWidthEditor.MaxValue = 10.0;
            this.lineWidthEditor.Name = A.TF.L(50595);
            this.lineWidthEditor.Value = 1.0;
            appearance5.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance5, A.TF.L(41407));
            componentResourceManager.ApplyResources(appearance5.FontData, A.TF.L(50620));
            appearance5.ForceApplyResources = A.TF.L(37235);
            this.lineWidthUnitLabel.Appearance = appearance5;
            componentResourceManager.ApplyResources(this.lineWidthUnitLabel, A.TF.L(50663));
            this.lineWidthUnitLabel.Name = A.TF.L(50663);
            componentResourceManager.ApplyResources(this.freeIso2ColorButton, A.TF.L(50688));
            this.freeIso2ColorButton.Name = A.TF.L(50688);
            this.freeIso2ColorButton.Click += this.freeIso2ColorButton_Click;
            componentResourceManager.ApplyResources(this.freeIso1ColorButton, A.TF.L(50723));
            this.freeIso1ColorButton.Name = A.TF.L(50723);
            this.freeIso1ColorButton.Click += this.freeIso1ColorButton_Click;
            appearance6.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance6, A.TF.L(37573));
            componentResourceManager.ApplyResources(appearance6.FontData, A.TF.L(37596));
            appearance6.ForceApplyResources = A.TF.L(37235);
            this.freeIso2ColorLabel.Appearance = appearance6;
            componentResourceManager.ApplyResources(this.freeIso2ColorLabel, A.TF.L(50758));
            this.freeIso2ColorLabel.Name = A.TF.L(50758);
            appearance7.BackColor = System.Drawing.Color.White;
            componentResourceManager.ApplyResources(appearance7.FontData, A.TF.L(37194));
            componentResourceManager.ApplyResources(appearance7, A.TF.L(37171));
            appearance7.ForceApplyResources = A.TF.L(37235);
            this.freeIso2ColorSwatch.Appearance = appearance7;
            componentResourceManager.ApplyResources(this.freeIso2ColorSwatch, A.TF.L(50777));
            this.freeIso2ColorSwatch.Name = A.TF.L(50777);
            appearance8.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance8, A.TF.L(41253));
            componentResourceManager.ApplyResources(appearance8.FontData, A.TF.L(50802));
            appearance8.ForceApplyResources = A.TF.L(37235);
            this.freeIso2Label.Appearance = appearance8;
            componentResourceManager.ApplyResources(this.freeIso2Label, A.TF.L(50845));
            this.freeIso2Label.Name = A.TF.L(50845);
            appearance9.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance9, A.TF.L(40225));
            componentResourceManager.ApplyResources(appearance9.FontData, A.TF.L(50862));
            appearance9.ForceApplyResources = A.TF.L(37235);
            this.freeIso2TempLabel.Appearance = appearance9;
            componentResourceManager.ApplyResources(this.freeIso2TempLabel, A.TF.L(50905));
            this.freeIso2TempLabel.Name = A.TF.L(50905);
            this.freeIso2TempEditor.BackColor = System.Drawing.Color.Transparent;
            this.freeIso2TempEditor.DecimalPlaces = 2;
            this.freeIso2TempEditor.LabelWidth = 40;
            componentResourceManager.ApplyResources(this.freeIso2TempEditor, A.TF.L(50928));
            this.freeIso2TempEditor.MaxValue = 100000.0;
            this.freeIso2TempEditor.MinValue = -100000.0;
            this.freeIso2TempEditor.Name = A.TF.L(50928);
            this.freeIso2TempEditor.Value = 1.0;
            appearance10.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance10, A.TF.L(41332));
            componentResourceManager.ApplyResources(appearance10.FontData, A.TF.L(50951));
            appearance10.ForceApplyResources = A.TF.L(37235);
            this.freeIso1ColorLabel.Appearance = appearance10;
            componentResourceManager.ApplyResources(this.freeIso1ColorLabel, A.TF.L(50994));
            this.freeIso1ColorLabel.Name = A.TF.L(50994);
            appearance11.BackColor = System.Drawing.Color.White;
            componentResourceManager.ApplyResources(appearance11.FontData, A.TF.L(51013));
            componentResourceManager.ApplyResources(appearance11, A.TF.L(41382));
            appearance11.ForceApplyResources = A.TF.L(37235);
            this.freeIso1ColorSwatch.Appearance = appearance11;
            componentResourceManager.ApplyResources(this.freeIso1ColorSwatch, A.TF.L(51056));
            this.freeIso1ColorSwatch.Name = A.TF.L(51056);
            appearance12.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance12, A.TF.L(38085));
            componentResourceManager.ApplyResources(appearance12.FontData, A.TF.L(38969));
            appearance12.ForceApplyResources = A.TF.L(37235);
            this.freeIso1Label.Appearance = appearance12;
            componentResourceManager.ApplyResources(this.freeIso1Label, A.TF.L(51081));
            this.freeIso1Label.Name = A.TF.L(51081);
            appearance13.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance13, A.TF.L(40111));
            componentResourceManager.ApplyResources(appearance13.FontData, A.TF.L(51098));
            appearance13.ForceApplyResources = A.TF.L(37235);
            this.freeIso1TempLabel.Appearance = appearance13;
            componentResourceManager.ApplyResources(this.freeIso1TempLabel, A.TF.L(51139));
            this.freeIso1TempLabel.Name = A.TF.L(51139);
            this.freeIso1TempEditor.BackColor = System.Drawing.Color.Transparent;
            this.freeIso1TempEditor.DecimalPlaces = 2;
            this.freeIso1TempEditor.LabelWidth = 40;
            componentResourceManager.ApplyResources(this.freeIso1TempEditor, A.TF.L(51162));
            this.freeIso1TempEditor.MaxValue = 100000.0;
            this.freeIso1TempEditor.MinValue = -100000.0;
            this.freeIso1TempEditor.Name = A.TF.L(51162);
            this.freeIso1TempEditor.Value = 1.0;
            this.freeIso2CheckEditor.BackColor = System.Drawing.Color.Transparent;
            this.freeIso2CheckEditor.BackColorInternal = System.Drawing.Color.Transparent;
            appearance14.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance14.FontData, A.TF.L(37470));
            componentResourceManager.ApplyResources(appearance14, A.TF.L(37447));
            appearance14.ForceApplyResources = A.TF.L(37235);
            this.freeIso2CheckEditor.CheckedAppearance = appearance14;
            componentResourceManager.ApplyResources(this.freeIso2CheckEditor, A.TF.L(51185));
            this.freeIso2CheckEditor.Name = A.TF.L(51185);
            this.freeIso2CheckEditor.CheckedChanged += this.freeIso2CheckEditor_CheckedChanged;
            this.freeIso1CheckEditor.BackColor = System.Drawing.Color.Transparent;
            this.freeIso1CheckEditor.BackColorInternal = System.Drawing.Color.Transparent;
            appearance15.BackColor = System.Drawing.Color.Transparent;
            componentResourceManager.ApplyResources(appearance15.FontData, A.TF.L(42382));
            componentResourceManager.ApplyResources(appearance15, A.TF.L(40028));
            appearance15.ForceApplyResources = A.TF.L(37235);
            this.freeIso1CheckEditor.CheckedAppearance = appearance15;
            componentResourceManager.ApplyResources(this.freeIso1CheckEditor, A.TF.L(51214));
            this.freeIso1CheckEditor.Name = A.TF.L(51214);
            this.freeIso1CheckEditor.CheckedChanged += this.freeIso1CheckEditor_CheckedChanged;
            componentResourceManager.ApplyResources(this, A.TF.L(37666));
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.freeIsoGroupBox);
            this.Controls.Add(this.isoGroupBox);
            this.Name = A.TF.L(51243);
            this.Load += this.PsiThermMainDrawExDlg_Load;
            ((ISupportInitialize)this.isoGroupBox).EndInit();
            this.isoGroupBox.ResumeLayout(false);
            ((ISupportInitialize)this.letteringHeightEditor).EndInit();
            ((ISupportInitialize)this.isoLetteringCheckEditor).EndInit();
            ((ISupportInitialize)this.isoColoredCheckEditor).EndInit();
            ((ISupportInitialize)this.freeIsoGroupBox).EndInit();
            this.freeIsoGroupBox.ResumeLayout(false);
            ((ISupportInitialize)this.lineWidthEditor).EndInit();
            ((ISupportInitialize)this.freeIso2TempEditor).EndInit();
            ((ISupportInitialize)this.freeIso1TempEditor).EndInit();
            ((ISupportInitialize)this.freeIso2CheckEditor).EndInit();
            ((ISupportInitialize)this.freeIso1CheckEditor).EndInit();
            base.ResumeLayout(false);
        }
    }
}
