/*
 * Edits a TextData object through a panel of font, color, style, alignment and height controls,
 * writing each change straight into that object and raising DataChanged. Assigning Data copies the
 * object's values into the controls. After that, each control's change handler updates one
 * property and fires the event. The height comes from one of two inputs: a combo box of fixed
 * sizes or typed text, or, when the Scaled box is checked, a numeric world-height editor. Only one
 * of the two is enabled at a time. A suppressEvents flag keeps handlers from reacting to check and
 * selection changes the control makes itself, such as keeping exactly one alignment button checked
 * per axis.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Drawing;

using Infragistics.Win;
using Brivelin.CyGUI.Controls.ColorSelection;

namespace Brivelin.CyGUI.Controls
{
    public class TextDataControl : UserControl
    {
        #region Member variables

        GroupBox grpFont;
        /// <summary>
        /// The object being edited. Every handler writes into it directly, so Data must be assigned
        /// before the user touches any control.
        /// </summary>
        private TextData m_TextData = null;
        /// <summary>
        /// Replaced in the constructor by the current culture's separator. TryParseSize normalizes
        /// both '.' and ',' to this value.
        /// </summary>
        private String numberDecimalSeparator = ".";
        /// <summary>
        /// True while the control changes its own alignment buttons or combo selection, so the
        /// matching handlers return early instead of writing back to the data or firing again.
        /// </summary>
        bool suppressEvents = false;
        private IContainer components;
        private GroupBox grpText;
        private Infragistics.Win.UltraWinEditors.UltraFontNameEditor ultraFontNameEditor1;

        #endregion

        #region Events

        /// <summary>
        /// Raised after each change a handler writes into the data, with arguments built from the
        /// edited TextData instance.
        /// </summary>
        [Description("Occurs when the user changed the text settings.")]
        public event TextDataChangedEventHandler DataChanged;

        #endregion

        #region Constructor
        /// <summary>
        /// Initializes a new instance of the <see cref="TextDataControl"/> class.
        /// </summary>
        public TextDataControl()
        {
            InitializeComponent();

            // Fixed sizes in ascending order, from 1.2 to 20. UpdateHeightControl selects an entry
            // only when the data's Height equals its value exactly, so a Height of 2.5 selects the
            // normal entry while 2.4 falls back to typed text.
            cboHeight.Items.Add(new PredefinedSizeItem(
                    TextCGUI.LOCALIZED_TINY, 1.2f));
            int iSmall = cboHeight.Items.Add(new PredefinedSizeItem( 
                TextCGUI.LOCALIZED_SMALL, 1.8f));
            int iNormal = cboHeight.Items.Add(new PredefinedSizeItem(
                TextCGUI.LOCALIZED_NORMAL, 2.5f));
            cboHeight.Items.Add(new PredefinedSizeItem(
                TextCGUI.LOCALIZED_LARGE, 3.5f));
            int iVeryLarge = cboHeight.Items.Add(new PredefinedSizeItem(
                TextCGUI.LOCALIZED_VERY_LARGE, 5));
            int iHuge = cboHeight.Items.Add(new PredefinedSizeItem(
                TextCGUI.LOCALIZED_HUGE, 7f));
            cboHeight.Items.Add(new PredefinedSizeItem(
                TextCGUI.LOCALIZED_VERY_HUGE, 10f));
            int iGigantic = cboHeight.Items.Add(new PredefinedSizeItem(
                TextCGUI.LOCALIZED_GIGANTIC, 14f));
            int iColossal = cboHeight.Items.Add(new PredefinedSizeItem(
                TextCGUI.LOCALIZED_COLOSSAL, 20f));

            // Read once here, so a later change of the application culture does not change the
            // separator TryParseSize uses.
            numberDecimalSeparator = System.Windows.Forms.Application.CurrentCulture.NumberFormat.NumberDecimalSeparator;
        }
        #endregion

        #region Properties

        /// <summary>
        /// Assigning a non-null object loads every property into the controls. Assigning null only
        /// clears the reference and leaves the controls showing the previous values. Setting
        /// control values here can raise their change handlers, which write the same values back
        /// and may raise DataChanged.
        /// </summary>
        public TextData Data
        {
            get { return m_TextData; }
            set
            {
                m_TextData = value;

                if (m_TextData != null)
                {
                    ultraFontNameEditor1.Value = m_TextData.FamilyName;
                    colorSelector1.Color = m_TextData.Color;
                    btnBold.Checked = m_TextData.Bold;
                    btnItalic.Checked = m_TextData.Italic;
                    btnUnderline.Checked = m_TextData.Underline;
                    chkScaled.Checked = m_TextData.Scaled;
                    // Selects the matching preset under suppressEvents, or shows the height as
                    // text, before the world height and the enabled state are updated.
                    UpdateHeightControl();
                    numEditor.Value = m_TextData.WorldHeight;
                    // Called explicitly because chkScaled_CheckedChanged only runs when the check
                    // state actually changes, so an unchanged Scaled flag would otherwise leave
                    // the enabled state as it was.
                    updateScaleControls();
                    UpdateHAlignControl();
                    UpdateVAlignControl();
                }
            }
        }

        /// <summary>
        /// Enables or disables all six alignment buttons together. The getter reports only the
        /// left-align button, which matches the others as long as they are changed only through
        /// this property.
        /// </summary>
        [Browsable(false)]
        public bool TextPositionControlsEnabled
        {
            get { return btnLeftAlignHA.Enabled; }
            set
            {
                btnCenterAlignHA.Enabled = value;
                btnLeftAlignHA.Enabled = value;
                btnRightAlignHA.Enabled = value;

                btnBottomAlignVA.Enabled = value;
                btnCenterAlignVA.Enabled = value;
                btnTopAlignVA.Enabled = value;
            }
        }

        #endregion

        #region Event handlers

        /// <summary>
        /// Invokes any subscribers synchronously on the calling thread. Derived classes can
        /// override this to intercept every notification.
        /// </summary>
        protected virtual void FireTextDataChanged(TextDataChangedEventArgs e)
        {
            if (DataChanged != null)
            {
                DataChanged(this, e);
            }
        }

        private void fontList_ValueChanged(object sender, EventArgs e)
        {
            m_TextData.FamilyName = (string)ultraFontNameEditor1.Value;
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
        }

        private void colorSelector1_ColorChanged(object sender, EventArgs e)
        {
            m_TextData.Color = colorSelector1.Color;
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
        }

        private void btnBold_CheckedChanged(object sender, EventArgs e)
        {
            m_TextData.Bold = btnBold.Checked;
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
        }

        private void btnItalic_CheckedChanged(object sender, EventArgs e)
        {
            m_TextData.Italic = btnItalic.Checked;
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
        }

        private void btnUnderline_CheckedChanged(object sender, EventArgs e)
        {
            m_TextData.Underline = btnUnderline.Checked;
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
        }

        /// <summary>
        /// Enables the matching height input before listeners are notified.
        /// </summary>
        private void chkScaled_CheckedChanged(object sender, EventArgs e)
        {
            m_TextData.Scaled = chkScaled.Checked;
            this.updateScaleControls();
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
        }

        /// <summary>
        /// Buttons toggle on click, so clicking the already checked Left button unchecks it and the
        /// alignment falls back to Center. UpdateHAlignControl then re-checks exactly one button,
        /// and the guard stops the CheckedChanged events that this raises from running the logic
        /// again.
        /// </summary>
        private void btnLeftAlignHA_CheckedChanged(object sender, EventArgs e)
        {
            if (suppressEvents)
                return;

            suppressEvents = true;
            m_TextData.HAlign = (btnLeftAlignHA.Checked ? HAlignment.Left : HAlignment.Center);
            UpdateHAlignControl();
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
            suppressEvents = false;
        }

        /// <summary>
        /// Unchecking Center falls back to Left, and so does unchecking Right below.
        /// </summary>
        private void btnCenterAlignHA_CheckedChanged(object sender, EventArgs e)
        {
            if (suppressEvents)
                return;

            suppressEvents = true;
            m_TextData.HAlign = (btnCenterAlignHA.Checked ? HAlignment.Center : HAlignment.Left);
            UpdateHAlignControl();
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
            suppressEvents = false;
        }

        private void btnRightAlignHA_CheckedChanged(object sender, EventArgs e)
        {
            if (suppressEvents)
                return;

            suppressEvents = true;
            m_TextData.HAlign = (btnRightAlignHA.Checked ? HAlignment.Right : HAlignment.Left);
            UpdateHAlignControl();
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
            suppressEvents = false;            
        }

        /// <summary>
        /// Vertical buttons follow the same pattern: unchecking Bottom or Center falls back to Top,
        /// and unchecking Top falls back to Center.
        /// </summary>
        private void btnBottomAlignVA_CheckedChanged(object sender, EventArgs e)
        {
            if (suppressEvents)
                return;

            suppressEvents = true;
            m_TextData.VAlign = (btnBottomAlignVA.Checked ? VAlignment.Bottom : VAlignment.Top);
            UpdateVAlignControl();
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
            suppressEvents = false;
        }

        private void btnCenterAlignVA_CheckedChanged(object sender, EventArgs e)
        {
            if (suppressEvents)
                return;

            suppressEvents = true;
            m_TextData.VAlign = (btnCenterAlignVA.Checked ? VAlignment.Center : VAlignment.Top);
            UpdateVAlignControl();
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
            suppressEvents = false;
        }

        private void btnTopAlignVA_CheckedChanged(object sender, EventArgs e)
        {
            if (suppressEvents)
                return;

            suppressEvents = true;
            m_TextData.VAlign = (btnTopAlignVA.Checked ? VAlignment.Top : VAlignment.Center);
            UpdateVAlignControl();
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
            suppressEvents = false;
        }

        /// <summary>
        /// Ignored when UpdateHeightControl sets the selection itself, and when nothing is selected
        /// (index -1).
        /// </summary>
        private void cboHeight_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (suppressEvents)
                return;

            if (cboHeight.SelectedIndex >= 0)
            {
                PredefinedSizeItem item = cboHeight.Items[cboHeight.SelectedIndex] as PredefinedSizeItem;
                if (item != null)
                {
                    m_TextData.Height = item.Value;
                    FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
                }
            }
        }

        /// <summary>
        /// TryParseSize writes a successfully parsed height into the data itself. Text that cannot
        /// be parsed leaves Height unchanged and raises nothing.
        /// </summary>
        private void cboHeight_TextUpdate(object sender, EventArgs e)
        {
            if (TryParseSize())
            {
                FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
            }
        }

        /// <summary>
        /// Suppresses the keys that are not accepted for the height input.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyEventArgs"/> instance containing the event data.</param>
        private void cboHeight_KeyDown(object sender, KeyEventArgs e)
        {
           // KeyCode excludes modifiers, so Shift with a digit key is still accepted. Suppressed
           // keys never reach the text.
           if (!IsInputKeyAccepted(e.KeyCode)) e.SuppressKeyPress = true;
        }

        /// <summary>
        /// World height used when Scaled is on. The editor is enabled only in that mode, but its
        /// value is written whenever it changes, including when Data is assigned.
        /// </summary>
        void numEditor_ValueChanged(object sender, System.EventArgs e)
        {
            m_TextData.WorldHeight = numEditor.Value;
            FireTextDataChanged(new TextDataChangedEventArgs(m_TextData));
        }
        #endregion

        #region Methods

        /// <summary>
        /// Exactly one height input is enabled: the preset combo for unscaled text, or the
        /// world-height editor for scaled text.
        /// </summary>
        private void updateScaleControls()
        {
            this.cboHeight.Enabled = !this.chkScaled.Checked;
            this.numEditor.Enabled = this.chkScaled.Checked;
        }

        /// <summary>
        /// Accepts digits from both the main key row and the keypad, comma, period and the keypad
        /// decimal key, plus the deletion and caret-movement keys listed. Any other key is
        /// rejected.
        /// </summary>
        private bool IsInputKeyAccepted(Keys keyCode)
        {
            if (
                keyCode == Keys.D0 || keyCode == Keys.D1 || keyCode == Keys.D2 || keyCode == Keys.D3 ||
                keyCode == Keys.D4 || keyCode == Keys.D5 || keyCode == Keys.D6 || keyCode == Keys.D7 ||
                keyCode == Keys.D8 || keyCode == Keys.D9 || keyCode == Keys.NumPad0 ||
                keyCode == Keys.NumPad1 || keyCode == Keys.NumPad2 || keyCode == Keys.NumPad3 ||
                keyCode == Keys.NumPad4 || keyCode == Keys.NumPad5 || keyCode == Keys.NumPad6 ||
                keyCode == Keys.NumPad7 || keyCode == Keys.NumPad8 || keyCode == Keys.NumPad9 ||
                keyCode == Keys.Oemcomma || keyCode == Keys.OemPeriod || keyCode == Keys.Decimal ||
                keyCode == Keys.Delete || keyCode == Keys.Back ||
                keyCode == Keys.Home || keyCode == Keys.End || keyCode == Keys.Left || keyCode == Keys.Right
                )
                return true;

            return false;
        }

        /// <summary>
        /// Searches the presets in list order and selects the first whose value equals Height
        /// exactly, with suppressEvents set so the selection does not write the height back. With
        /// no match, the height is shown through the localized user format string instead.
        /// </summary>
        private void UpdateHeightControl()
        {
            for (int i = 0; i < cboHeight.Items.Count; i++)
            {
                PredefinedSizeItem item = cboHeight.Items[i] as PredefinedSizeItem;
                if (item != null)
                {
                    if (item.Value == m_TextData.Height)
                    {
                        suppressEvents = true;
                        this.cboHeight.SelectedIndex = i;
                        suppressEvents = false;
                        return;
                    }
                }
            }
             
            // no entry found, enter a text.
            cboHeight.Text = String.Format(TextCGUI.LOCALIZED_USER_FORMAT, m_TextData.Height);
        }

        /// <summary>
        /// Normalizes the typed text to a single decimal separator before converting. Returns false
        /// without touching the data when nothing usable is left or the conversion fails.
        /// </summary>
        private bool TryParseSize()
        {
            String strSize = cboHeight.Text;
            if (strSize.Length == 0)
                return false;

            // Both '.' and ',' become the culture separator. With ',' as separator, '2.5' becomes
            // '2,5'.
            if (String.Compare(".", this.numberDecimalSeparator) != 0)
            {
                strSize = strSize.Replace(".", this.numberDecimalSeparator);
            }
            if (String.Compare(",", this.numberDecimalSeparator) != 0)
            {
                strSize = strSize.Replace(",", this.numberDecimalSeparator);
            }

            // Each pass cuts the text at the last separator, so everything from the second
            // separator onward is dropped. For example, '1.2.3' becomes '1.2', and the loop then
            // stops because the last separator is also the first.
            int iFirstComma = strSize.IndexOf(this.numberDecimalSeparator);
            if (iFirstComma >= 0)
            {
                int iComma;
                while ((iComma = strSize.LastIndexOf(this.numberDecimalSeparator)) > iFirstComma)
                    strSize = strSize.Remove(iComma);
            }

            if (strSize.Length == 0)
                return false;

            // A trailing separator is removed so that '3.' parses as 3. Only the first character
            // of the separator is compared.
            if (strSize[strSize.Length - 1] == this.numberDecimalSeparator[0])
                strSize = strSize.Remove(strSize.Length - 1);

            if (strSize.Length == 0)
                return false;

            // A leading separator gets a zero in front, so '.5' becomes '0.5'.
            if (strSize[0] == this.numberDecimalSeparator[0])
                strSize = strSize.Insert(0, "0");

            try
            {
                // Convert.ToSingle parses with the current thread culture's number format.
                m_TextData.Height = Convert.ToSingle(strSize);
            }
            catch (Exception ex)
            {
                // Conversion failures are logged at debug level and reported as false, leaving
                // Height as it was.
                Logging.Log(this, TextCGUI.LOCALIZED_CONVERSION_OF, ex.Message, LoggingType.Debug);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Checks exactly one horizontal button for the current alignment. An unrecognized value is
        /// shown as Left.
        /// </summary>
        private void UpdateHAlignControl()
        {
            switch (m_TextData.HAlign)
            {
                case HAlignment.Left:
                default:
                    btnLeftAlignHA.Checked = true;
                    btnCenterAlignHA.Checked = false;
                    btnRightAlignHA.Checked = false;
                    break;
                case HAlignment.Center:
                    btnLeftAlignHA.Checked = false;
                    btnCenterAlignHA.Checked = true;
                    btnRightAlignHA.Checked = false;
                    break;
                case HAlignment.Right:
                    btnLeftAlignHA.Checked = false;
                    btnCenterAlignHA.Checked = false;
                    btnRightAlignHA.Checked = true;
                    break;
            }
        }

        /// <summary>
        /// Checks exactly one vertical button for the current alignment. An unrecognized value is
        /// shown as Top.
        /// </summary>
        private void UpdateVAlignControl()
        {
            switch (m_TextData.VAlign)
            {
                case VAlignment.Top:
                default:
                    btnTopAlignVA.Checked = true;
                    btnCenterAlignVA.Checked = false;
                    btnBottomAlignVA.Checked = false;
                    break;
                case VAlignment.Center:
                    btnTopAlignVA.Checked = false;
                    btnCenterAlignVA.Checked = true;
                    btnBottomAlignVA.Checked = false;
                    break;
                case VAlignment.Bottom:
                    btnTopAlignVA.Checked = false;
                    btnCenterAlignVA.Checked = false;
                    btnBottomAlignVA.Checked = true;
                    break;
            }
        }
        #endregion

        #region Embedded class: PredefinedSizeItem
        /// <summary>
        /// Preset entry for the height combo. ToString supplies the text the ComboBox displays, and
        /// Value is the height written to the data.
        /// </summary>
        private class PredefinedSizeItem
        {
            private String m_strShow;
            private float m_fSize;
            public PredefinedSizeItem(String strShow, float fSize)
            {
                m_strShow = strShow;
                m_fSize = fSize;
            }
            public override string ToString()
            {
                return m_strShow;
            }
            public String Text
            {
                get { return m_strShow; }
            }
            public float Value
            {
                get { return m_fSize; }
            }
        }
        #endregion

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer-created components only on an explicit Dispose, not during
            // finalization.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TextDataControl));
            this.grpText = new System.Windows.Forms.GroupBox();
            this.toolStripContainer2 = new System.Windows.Forms.Panel();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.btnBold = new System.Windows.Forms.ToolStripButton();
            this.btnItalic = new System.Windows.Forms.ToolStripButton();
            this.btnUnderline = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.btnLeftAlignHA = new System.Windows.Forms.ToolStripButton();
            this.btnCenterAlignHA = new System.Windows.Forms.ToolStripButton();
            this.btnRightAlignHA = new System.Windows.Forms.ToolStripButton();
            this.ultraFontNameEditor1 = new Infragistics.Win.UltraWinEditors.UltraFontNameEditor();
            this.colorSelector1 = new Brivelin.CyGUI.Controls.ColorSelection.ColorSelector();
            this.grpFont = new System.Windows.Forms.GroupBox();
            this.numEditor = new NumericEditor();
            this.chkScaled = new System.Windows.Forms.CheckBox();
            this.cboHeight = new System.Windows.Forms.ComboBox();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.btnTopAlignVA = new System.Windows.Forms.ToolStripButton();
            this.btnCenterAlignVA = new System.Windows.Forms.ToolStripButton();
            this.btnBottomAlignVA = new System.Windows.Forms.ToolStripButton();
            this.grpText.SuspendLayout();
            this.toolStripContainer2.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraFontNameEditor1)).BeginInit();
            this.grpFont.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numEditor)).BeginInit();
            this.SuspendLayout();
            // 
            // grpText
            // 
            this.grpText.Controls.Add(this.toolStripContainer2);
            this.grpText.Controls.Add(this.ultraFontNameEditor1);
            this.grpText.Controls.Add(this.colorSelector1);
            resources.ApplyResources(this.grpText, "grpText");
            this.grpText.Name = "grpText";
            this.grpText.TabStop = false;
            // 
            // toolStripContainer2
            // 
            this.toolStripContainer2.Controls.Add(this.toolStrip1);
            resources.ApplyResources(this.toolStripContainer2, "toolStripContainer2");
            this.toolStripContainer2.Name = "toolStripContainer2";
            // 
            // toolStrip1
            // 
            this.toolStrip1.AllowMerge = false;
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnBold,
            this.btnItalic,
            this.btnUnderline,
            this.toolStripSeparator2,
            this.btnLeftAlignHA,
            this.btnCenterAlignHA,
            this.btnRightAlignHA,
            this.toolStripSeparator1,
            this.btnTopAlignVA,
            this.btnCenterAlignVA,
            this.btnBottomAlignVA});
            this.toolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            // 
            // btnBold
            // 
            this.btnBold.CheckOnClick = true;
            this.btnBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btnBold, "btnBold");
            this.btnBold.Name = "btnBold";
            this.btnBold.CheckedChanged += new System.EventHandler(this.btnBold_CheckedChanged);
            // 
            // btnItalic
            // 
            this.btnItalic.CheckOnClick = true;
            this.btnItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btnItalic, "btnItalic");
            this.btnItalic.Name = "btnItalic";
            this.btnItalic.CheckedChanged += new System.EventHandler(this.btnItalic_CheckedChanged);
            // 
            // btnUnderline
            // 
            this.btnUnderline.CheckOnClick = true;
            this.btnUnderline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btnUnderline, "btnUnderline");
            this.btnUnderline.Name = "btnUnderline";
            this.btnUnderline.CheckedChanged += new System.EventHandler(this.btnUnderline_CheckedChanged);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // btnLeftAlignHA
            // 
            this.btnLeftAlignHA.CheckOnClick = true;
            this.btnLeftAlignHA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btnLeftAlignHA, "btnLeftAlignHA");
            this.btnLeftAlignHA.Name = "btnLeftAlignHA";
            this.btnLeftAlignHA.CheckedChanged += new System.EventHandler(this.btnLeftAlignHA_CheckedChanged);
            // 
            // btnCenterAlignHA
            // 
            this.btnCenterAlignHA.CheckOnClick = true;
            this.btnCenterAlignHA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btnCenterAlignHA, "btnCenterAlignHA");
            this.btnCenterAlignHA.Name = "btnCenterAlignHA";
            this.btnCenterAlignHA.CheckedChanged += new System.EventHandler(this.btnCenterAlignHA_CheckedChanged);
            // 
            // btnRightAlignHA
            // 
            this.btnRightAlignHA.CheckOnClick = true;
            this.btnRightAlignHA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btnRightAlignHA, "btnRightAlignHA");
            this.btnRightAlignHA.Name = "btnRightAlignHA";
            this.btnRightAlignHA.CheckedChanged += new System.EventHandler(this.btnRightAlignHA_CheckedChanged);
            // 
            // ultraFontNameEditor1
            // 
            this.ultraFontNameEditor1.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown;
            resources.ApplyResources(this.ultraFontNameEditor1, "ultraFontNameEditor1");
            this.ultraFontNameEditor1.Name = "ultraFontNameEditor1";
            this.ultraFontNameEditor1.ValueChanged += new System.EventHandler(this.fontList_ValueChanged);
            // 
            // colorSelector1
            // 
            this.colorSelector1.Color = System.Drawing.Color.White;
            resources.ApplyResources(this.colorSelector1, "colorSelector1");
            this.colorSelector1.Name = "colorSelector1";
            this.colorSelector1.ColorChanged += new System.EventHandler(this.colorSelector1_ColorChanged);
            // 
            // grpFont
            // 
            this.grpFont.Controls.Add(this.numEditor);
            this.grpFont.Controls.Add(this.chkScaled);
            this.grpFont.Controls.Add(this.cboHeight);
            resources.ApplyResources(this.grpFont, "grpFont");
            this.grpFont.Name = "grpFont";
            this.grpFont.TabStop = false;
            // 
            // numEditor
            // 
            this.numEditor.BackColor = System.Drawing.Color.Transparent;
            this.numEditor.LabelWidth = 28;
            resources.ApplyResources(this.numEditor, "numEditor");
            this.numEditor.Name = "numEditor";
            this.numEditor.Value = 1;
            this.numEditor.ValueType = NumericValueType.Length;
            this.numEditor.ValueChanged += new System.EventHandler(this.numEditor_ValueChanged);
            // 
            // chkScaled
            // 
            resources.ApplyResources(this.chkScaled, "chkScaled");
            this.chkScaled.Name = "chkScaled";
            this.chkScaled.UseVisualStyleBackColor = true;
            this.chkScaled.CheckedChanged += new System.EventHandler(this.chkScaled_CheckedChanged);
            // 
            // cboHeight
            // 
            this.cboHeight.FormattingEnabled = true;
            resources.ApplyResources(this.cboHeight, "cboHeight");
            this.cboHeight.Name = "cboHeight";
            this.cboHeight.SelectedIndexChanged += new System.EventHandler(this.cboHeight_SelectedIndexChanged);
            this.cboHeight.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cboHeight_KeyDown);
            this.cboHeight.TextUpdate += new System.EventHandler(this.cboHeight_TextUpdate);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // btnTopAlignVA
            // 
            this.btnTopAlignVA.CheckOnClick = true;
            this.btnTopAlignVA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btnTopAlignVA, "btnTopAlignVA");
            this.btnTopAlignVA.Name = "btnTopAlignVA";
            this.btnTopAlignVA.CheckedChanged += new System.EventHandler(this.btnTopAlignVA_CheckedChanged);
            // 
            // btnCenterAlignVA
            // 
            this.btnCenterAlignVA.CheckOnClick = true;
            this.btnCenterAlignVA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btnCenterAlignVA, "btnCenterAlignVA");
            this.btnCenterAlignVA.Name = "btnCenterAlignVA";
            this.btnCenterAlignVA.CheckedChanged += new System.EventHandler(this.btnCenterAlignVA_CheckedChanged);
            // 
            // btnBottomAlignVA
            // 
            this.btnBottomAlignVA.CheckOnClick = true;
            this.btnBottomAlignVA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btnBottomAlignVA, "btnBottomAlignVA");
            this.btnBottomAlignVA.Name = "btnBottomAlignVA";
            this.btnBottomAlignVA.CheckedChanged += new System.EventHandler(this.btnBottomAlignVA_CheckedChanged);
            // 
            // TextDataControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grpFont);
            this.Controls.Add(this.grpText);
            this.Name = "TextDataControl";
            this.grpText.ResumeLayout(false);
            this.grpText.PerformLayout();
            this.toolStripContainer2.ResumeLayout(false);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraFontNameEditor1)).EndInit();
            this.grpFont.ResumeLayout(false);
            this.grpFont.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numEditor)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

        private Brivelin.CyGUI.Controls.ColorSelection.ColorSelector colorSelector1;
        /// <summary>
        /// Holds the world height used in scaled mode.
        /// </summary>
        private NumericEditor numEditor;
        private System.Windows.Forms.CheckBox chkScaled;
        /// <summary>
        /// Holds the preset heights plus free text. KeyDown filters the keys and TextUpdate parses
        /// the text.
        /// </summary>
        private System.Windows.Forms.ComboBox cboHeight;
        private System.Windows.Forms.Panel toolStripContainer2;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton btnBold;
        private System.Windows.Forms.ToolStripButton btnItalic;
        private System.Windows.Forms.ToolStripButton btnUnderline;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton btnLeftAlignHA;
        private System.Windows.Forms.ToolStripButton btnCenterAlignHA;
        private System.Windows.Forms.ToolStripButton btnRightAlignHA;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton btnTopAlignVA;
        private System.Windows.Forms.ToolStripButton btnCenterAlignVA;
        private System.Windows.Forms.ToolStripButton btnBottomAlignVA;
    }
}
