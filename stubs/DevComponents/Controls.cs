// Stand-in for DevComponents.DotNetBar.Controls: switch button, symbol box, circular progress, page slider.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar.Controls
{
    /// <summary>An on/off switch: a check box shown as a button, its text the on or off text.</summary>
    public class SwitchButton : CheckBox
    {
        private string onText = "I", offText = "O";
        public SwitchButton() { Appearance = Appearance.Button; TextAlign = ContentAlignment.MiddleCenter; UpdateText(); }
        public bool Value { get { return Checked; } set { Checked = value; } }
        public string OnText { get { return onText; } set { onText = value ?? ""; UpdateText(); } }
        public string OffText { get { return offText; } set { offText = value ?? ""; UpdateText(); } }
        /// <summary>
        /// OnBackColor, OffBackColor, the two text colours, SwitchBackColor and BorderColor are
        /// only stored. The stub draws a plain toggle button, where DotNetBar paints the switch
        /// with these colours.
        /// </summary>
        public Color OnBackColor { get; set; }
        public Color OffBackColor { get; set; }
        public Color OnTextColor { get; set; }
        public Color OffTextColor { get; set; }
        public Color SwitchBackColor { get; set; }
        public Color BorderColor { get; set; }
        public bool IsReadOnly { get { return AutoCheck == false; } set { AutoCheck = !value; } }
        public eDotNetBarStyle Style { get; set; }
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public object ValueObject { get { return Value ? "Y" : "N"; } set { Value = value is bool b ? b : string.Equals(System.Convert.ToString(value), "Y", StringComparison.OrdinalIgnoreCase); } }
        public event EventHandler ValueChanged;
        protected override void OnCheckedChanged(EventArgs e) { base.OnCheckedChanged(e); UpdateText(); ValueChanged?.Invoke(this, e); }
        private void UpdateText() { Text = Checked ? onText : offText; }
    }

    /// <summary>Shows one symbol (a character of a symbol font) as its text.</summary>
    public class SymbolBox : Label
    {
        private string symbol = "";
        public SymbolBox() { TextAlign = ContentAlignment.MiddleCenter; }
        public string Symbol { get { return symbol; } set { symbol = value ?? ""; Text = symbol; } }
        public eSymbolSet SymbolSet { get; set; }
        public Color SymbolColor { get { return ForeColor; } set { ForeColor = value; } }
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
    }

    /// <summary>Busy indicator: a marquee progress bar shown while running.</summary>
    public class CircularProgress : ProgressBar
    {
        /// <summary>
        /// The marquee runs at the ProgressBar default speed from creation, before Start is called.
        /// DotNetBar's CircularProgress stays still until it is started.
        /// </summary>
        public CircularProgress() { Style = ProgressBarStyle.Marquee; }
        public eCircularProgressType ProgressBarType { get; set; }
        public Color ProgressColor { get { return ForeColor; } set { ForeColor = value; } }
        public bool IsRunning { get; set; }
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public new eDotNetBarStyle Style2 { get; set; }
        public void Start() { IsRunning = true; MarqueeAnimationSpeed = 30; }
        public void Stop() { IsRunning = false; MarqueeAnimationSpeed = 0; }
    }

    public class PageSlider : Panel { }
}
