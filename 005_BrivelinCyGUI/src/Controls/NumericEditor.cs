/*
 * Edits one double through a text box beside an optional label, keeping the number in the default
 * unit of the Unit picked by ValueType and showing it in that unit's presentation form. Program
 * writes go through SetValue, which clamps to MinValue and MaxValue, reformats the text and raises
 * ValueChanged when the number moved. Typing only marks the text as typed and raises
 * ValueChanging; Enter or leaving the box commits it through TryParseText and SetValue, while
 * Escape rewrites it from Value. Between BeginInit and EndInit clamping and events are held back.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Controls
{
    /// <summary>
    /// A labelled editor for one number. Value is held in the default unit of the ValueType
    /// (GlobalConfig.Units); the text shows it in the unit's presentation description.
    /// </summary>
    [ToolboxItem(true)]
    [Designer(typeof(Brivelin.CyGUI.Controls.Design.NumericEditorDesigner))]
    [DefaultEvent("ValueChanged")]
    public class NumericEditor : UserControl, ISupportInitialize
    {
        private Label label;
        private TextBox textBox;

        /// <summary>
        /// Stored in the default unit; between BeginInit and EndInit it may lie outside MinValue
        /// and MaxValue until EndInit clamps it.
        /// </summary>
        private double value;
        private double minValue = double.MinValue;
        private double maxValue = double.MaxValue;
        private int decimalPlaces = -1;
        private bool roundValue = true;
        private NumericValueType valueType = NumericValueType.Common;
        private LabelVisibility labelVisibility = LabelVisibility.Default;
        private int labelWidth = 60;
        /// <summary>
        /// True between BeginInit and EndInit; SetValue then neither clamps nor raises
        /// ValueChanged, and the bound setters do not re-apply the value.
        /// </summary>
        private bool initializing;
        /// <summary>
        /// True only while UpdateText writes the box, so TextBox_TextChanged can tell its own
        /// writes from typing.
        /// </summary>
        private bool settingText;
        /// <summary>
        /// Set by typing and cleared by UpdateText; CommitText does nothing while it is false.
        /// </summary>
        private bool typed;

        /// <summary>
        /// Raised after Value has changed, by code or by a committed entry.
        /// </summary>
        public event EventHandler ValueChanged;

        /// <summary>
        /// Raised while the user types, before the entry is committed.
        /// </summary>
        public event EventHandler ValueChanging;

        public NumericEditor()
        {
            this.label = new Label();
            this.textBox = new TextBox();

            this.label.AutoSize = false;
            this.label.TextAlign = ContentAlignment.MiddleLeft;
            this.label.Dock = DockStyle.Left;
            this.label.Width = this.labelWidth;

            this.textBox.Dock = DockStyle.Fill;
            this.textBox.TextAlign = HorizontalAlignment.Right;
            this.textBox.TextChanged += new EventHandler(this.TextBox_TextChanged);
            this.textBox.KeyDown += new KeyEventHandler(this.TextBox_KeyDown);
            this.textBox.Leave += new EventHandler(this.TextBox_Leave);

            // The Fill text box is added before the Left-docked label because docking is laid out
            // from the end of the collection, so the label takes its strip first and the text box
            // fills the rest.
            this.Controls.Add(this.textBox);
            this.Controls.Add(this.label);
            // The height follows the text box's preferred height for the current font;
            // OnFontChanged keeps it so.
            this.Size = new Size(160, this.textBox.PreferredHeight);

            this.UpdateLabel();
            this.UpdateText();
        }

        #region ISupportInitialize

        public void BeginInit()
        {
            this.initializing = true;
        }

        public void EndInit()
        {
            this.initializing = false;
            // A value set during initialization is clamped here with the final bounds; no
            // ValueChanged is raised for it.
            this.value = this.Clamp(this.value);
            this.UpdateText();
        }

        #endregion

        #region Properties

        /// <summary>
        /// The value in the default unit of ValueType, kept within MinValue and MaxValue.
        /// </summary>
        [DefaultValue(0.0)]
        public double Value
        {
            get { return this.value; }
            set { this.SetValue(value); }
        }

        [DefaultValue(double.MinValue)]
        public double MinValue
        {
            get { return this.minValue; }
            set
            {
                this.minValue = value;
                if (!this.initializing)
                {
                    // Re-applies the value so it is pulled into the new bound; with Value 5 and a
                    // new MaxValue of 3, Value becomes 3 and ValueChanged fires.
                    this.SetValue(this.value);
                }
            }
        }

        [DefaultValue(double.MaxValue)]
        public double MaxValue
        {
            get { return this.maxValue; }
            set
            {
                this.maxValue = value;
                if (!this.initializing)
                {
                    this.SetValue(this.value);
                }
            }
        }

        /// <summary>
        /// Decimal places shown; a negative value takes those of the unit's presentation description.
        /// </summary>
        [DefaultValue(-1)]
        public int DecimalPlaces
        {
            get { return this.decimalPlaces; }
            set
            {
                // Only the text is reformatted; the stored value keeps all its digits.
                this.decimalPlaces = value;
                this.UpdateText();
            }
        }

        /// <summary>
        /// When set, an entered value is rounded to the shown decimal places.
        /// </summary>
        [DefaultValue(true)]
        public bool RoundValue
        {
            get { return this.roundValue; }
            // Takes effect only for the next committed entry.
            set { this.roundValue = value; }
        }

        [DefaultValue(NumericValueType.Common)]
        public NumericValueType ValueType
        {
            get { return this.valueType; }
            set
            {
                // The stored number stays as it is; only its shown form changes to the new unit.
                this.valueType = value;
                this.UpdateText();
            }
        }

        [DefaultValue(true)]
        public bool Editable
        {
            get { return !this.textBox.ReadOnly; }
            set { this.textBox.ReadOnly = !value; }
        }

        [DefaultValue(60)]
        public int LabelWidth
        {
            get { return this.labelWidth; }
            set
            {
                this.labelWidth = value;
                this.label.Width = value;
            }
        }

        [DefaultValue(LabelVisibility.Default)]
        public LabelVisibility LabelVisibility
        {
            get { return this.labelVisibility; }
            set
            {
                this.labelVisibility = value;
                this.UpdateLabel();
            }
        }

        /// <summary>
        /// The label text.
        /// </summary>
        [Browsable(true)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public override string Text
        {
            get { return this.label.Text; }
            set
            {
                // Re-evaluated because Default visibility hides the label while its text is empty.
                this.label.Text = value;
                this.UpdateLabel();
            }
        }

        /// <summary>
        /// Distance from the top of the control to the text baseline of the editor.
        /// </summary>
        [Browsable(false)]
        public int BaseLine
        {
            get
            {
                Font font = this.textBox.Font;
                FontFamily family = font.FontFamily;
                // Cell ascent over em height gives the ascent as a share of the font size;
                // multiplying by font.Size and by Height over GetHeight() scales it the way Height
                // scales the line spacing, then it is rounded to whole pixels.
                int ascent = (int)Math.Round(font.Size * family.GetCellAscent(font.Style) / family.GetEmHeight(font.Style) * font.Height / font.GetHeight());
                // The text box centres its text line vertically, so the baseline is its top plus
                // half the spare height plus the ascent.
                return this.textBox.Top + (this.textBox.Height - font.Height) / 2 + ascent;
            }
        }

        #endregion

        /// <summary>
        /// Focuses the editor and selects its whole text, so the next keystroke replaces it.
        /// </summary>
        public void SelectText()
        {
            this.textBox.Focus();
            this.textBox.SelectAll();
        }

        #region Conversion

        private Unit GetUnit()
        {
            // The integer value of ValueType indexes the unit table; a missing table or an index
            // out of range gives null, and then the value is shown and parsed unconverted.
            Unit[] units = GlobalConfig.Units;
            int index = (int)this.valueType;
            if (units == null || index < 0 || index >= units.Length)
            {
                return null;
            }
            return units[index];
        }

        private int GetDecimals(Unit unit)
        {
            // An explicit DecimalPlaces wins; otherwise the unit's presentation description
            // decides, and with no unit or no descriptions 2 places are used.
            if (this.decimalPlaces >= 0)
            {
                return this.decimalPlaces;
            }
            if (unit != null && unit.Descriptions.Count > 0)
            {
                return unit.PresentationDescription.DecimalPlaces;
            }
            return 2;
        }

        /// <summary>
        /// With MinValue 0 and MaxValue 10, -3 gives 0 and 12 gives 10; NaN fails both comparisons
        /// and is returned unchanged.
        /// </summary>
        private double Clamp(double v)
        {
            if (v < this.minValue)
            {
                return this.minValue;
            }
            if (v > this.maxValue)
            {
                return this.maxValue;
            }
            return v;
        }

        private string FormatValue(double v)
        {
            Unit unit = this.GetUnit();
            // Conversion happens only for a unit with descriptions; with 2 decimals 3.14159 is
            // shown as 3.14, using the current culture's decimal separator.
            double shown = (unit != null && unit.Descriptions.Count > 0) ? unit.GetPresentationValue(v) : v;
            return shown.ToString("F" + this.GetDecimals(unit), CultureInfo.CurrentCulture);
        }

        /// <summary>
        /// Reads the shown text back into a default-unit value. A comma and a point are both taken
        /// as the decimal separator. Returns false for text that is no number.
        /// </summary>
        private bool TryParseText(string text, out double result)
        {
            result = 0.0;
            // The comma becomes a point before an invariant parse, so "1,5" and "1.5" both read as
            // 1.5 and a comma is never taken as a group separator.
            string s = (text ?? string.Empty).Trim().Replace(',', '.');
            double shown;
            if (!double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out shown))
            {
                return false;
            }

            Unit unit = this.GetUnit();
            // Values at or beyond 1e15 are left unrounded, well inside the decimal range, and
            // decimal rounding allows at most 28 places. Rounding applies to the shown number,
            // before conversion back to the default unit.
            if (this.roundValue && Math.Abs(shown) < 1e15)
            {
                // Rounded as typed in decimal, half away from zero: 12.345 gives 12.35.
                shown = (double)Math.Round((decimal)shown, Math.Min(this.GetDecimals(unit), 28), MidpointRounding.AwayFromZero);
            }
            result = (unit != null && unit.Descriptions.Count > 0) ? unit.GetDefaultValue(shown) : shown;
            return true;
        }

        #endregion

        private void SetValue(double v)
        {
            // During initialization the value is stored as given; EndInit clamps it later.
            double newValue = this.initializing ? v : this.Clamp(v);
            bool changed = newValue != this.value;
            this.value = newValue;
            // Runs even when the value did not change, so the box is rewritten and any typed text
            // is dropped.
            this.UpdateText();
            if (changed && !this.initializing)
            {
                this.OnValueChanged(EventArgs.Empty);
            }
        }

        /// <summary>
        /// Takes the typed text as the new value; text that is no number shows the last value again.
        /// Untouched text is not taken: it is shown rounded, so the value stays as it is.
        /// </summary>
        private void CommitText()
        {
            double parsed;
            if (!this.typed)
            {
                return;
            }
            if (this.TryParseText(this.textBox.Text, out parsed))
            {
                this.SetValue(parsed);
            }
            else
            {
                // Text that is no number puts the last value's text back and clears typed, with no
                // event.
                this.UpdateText();
            }
        }

        private void UpdateText()
        {
            this.settingText = true;
            this.textBox.Text = this.FormatValue(this.value);
            // Cleared after the write so the TextChanged raised by the assignment is ignored;
            // typed is then reset for any earlier typing.
            this.settingText = false;
            this.typed = false;
        }

        private void UpdateLabel()
        {
            switch (this.labelVisibility)
            {
                case LabelVisibility.Never:
                    this.label.Visible = false;
                    break;
                case LabelVisibility.Always:
                    this.label.Visible = true;
                    break;
                default:
                    // Default shows the label only when it has text.
                    this.label.Visible = !string.IsNullOrEmpty(this.label.Text);
                    break;
            }
        }

        protected virtual void OnValueChanged(EventArgs e)
        {
            if (this.ValueChanged != null)
            {
                this.ValueChanged(this, e);
            }
        }

        protected virtual void OnValueChanging(EventArgs e)
        {
            if (this.ValueChanging != null)
            {
                this.ValueChanging(this, e);
            }
        }

        private void TextBox_TextChanged(object sender, EventArgs e)
        {
            if (!this.settingText)
            {
                this.typed = true;
                // Raised on each edit while Value still holds the last committed number.
                this.OnValueChanging(EventArgs.Empty);
            }
        }

        private void TextBox_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                // Enter commits the text; Escape drops the typing by rewriting the text from
                // Value.
                this.CommitText();
            }
            else if (e.KeyCode == Keys.Escape)
            {
                this.UpdateText();
            }
        }

        private void TextBox_Leave(object sender, EventArgs e)
        {
            // Leaving commits, so tabbing away keeps a typed number.
            this.CommitText();
        }

        protected override void OnFontChanged(EventArgs e)
        {
            base.OnFontChanged(e);
            // The text box takes on the new font, so the control height is taken again from its
            // preferred height.
            this.Height = this.textBox.PreferredHeight;
        }
    }
}
