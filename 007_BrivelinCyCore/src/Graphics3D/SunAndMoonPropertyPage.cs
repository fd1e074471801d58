/*
 * Edits a SunAndMoonData object: sun, moon and ambient colours and intensities, a place on Earth
 * given in degrees, minutes and seconds, a date and time of day, and a time zone. UpdateDialogData
 * moves every value in one direction, from the data to the controls when passed false and from the
 * controls to the data when passed true, and then enables or disables the inputs through
 * UpdateEnabledStates. The two button handlers fill controls from the clock or from a
 * WorldPositionData dialog while updatingDialogData is set, then clear it and write everything to
 * the data once. Latitude and longitude are stored in radians on the data and converted to and
 * from degree, minute and second triples by the two private helpers.
 */
namespace Brivelin.CyCore.Graphics3D
{
    using Brivelin.CyGUI.Base;
    using Brivelin.CyGUI.Controls;
    using Brivelin.CyGUI.Controls.ColorSelection;
    using Brivelin.CyMath;
    using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>
    /// Sun and moon settings page built on CyUserDialogPage; its Data object must be a
    /// SunAndMoonData for any transfer to happen.
    /// </summary>
    public class SunAndMoonPropertyPage : CyUserDialogPage
    {
        private IContainer components;
        /// <summary>
        /// Index 1 means the sun and moon are used. It sets UseSunAndMoon and turns on every input
        /// in UpdateEnabledStates, while index 0 turns them off.
        /// </summary>
        private UltraOptionSet useSunMoonOptionSet;
        private UltraGroupBox sunGroupBox;
        private Label label9;
        private Label label1;
        private UltraGroupBox moonGroupBox;
        private NumericEditor moonIntensityEdit;
        private ColorSelector moonColorSelector;
        private Label label4;
        private Label label2;
        private NumericEditor sunIntensityEdit;
        private ColorSelector sunColorSelector;
        private UltraGroupBox ambientGroupBox;
        private NumericEditor ambientIntensityEdit;
        private ColorSelector ambientColorSelector;
        private Label label5;
        private Label label3;
        private UltraGroupBox worldPositionGroupBox;
        private Label label14;
        private Label label13;
        private Label label12;
        private NumericEditor longitudeSecondsEdit;
        private NumericEditor longitudeMinutesEdit;
        private NumericEditor longitudeDegreesEdit;
        private Label label11;
        private Label label10;
        private Label label8;
        private NumericEditor latitudeSecondsEdit;
        private NumericEditor latitudeMinutesEdit;
        private NumericEditor latitudeDegreesEdit;
        private Label label15;
        private Label label18;
        private Label label19;
        private Label label20;
        private Label label21;
        private UltraGroupBox cycleGroupBox;
        private CheckBox sunAutoOffCheckBox;
        private CheckBox moonAutoOffCheckBox;
        private CheckBox moonShadowCheckBox;
        private DateTimePicker datePicker;
        private Label label30;
        private Label label29;
        private Label label28;
        private NumericEditor cycleSecondsEdit;
        private Label label25;
        private NumericEditor cycleMinutesEdit;
        private NumericEditor cycleHoursEdit;
        private Label label22;
        private Button autoPositionButton;
        private TextBox cityTextBox;
        private TextBox countryTextBox;
        private Button button2;
        /// <summary>
        /// Time zone list. Items whose DataValue is an Infragistics TimeZoneInfo are matched to the
        /// data's TimeZone by the whole hours of their UTC offset.
        /// </summary>
        private UltraTimeZoneEditor utzeTimeZones;

        /// <summary>
        /// Sets the date and the hour, minute and second editors to the local clock. The flag stays
        /// set while the four controls change, so any UpdateDialogData call reached through their
        /// change events returns NoOperation. The single call afterwards then writes all four to
        /// the data together.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {
            this.updatingDialogData = true;
            DateTime now = DateTime.Now;
            this.datePicker.Value = now;
            this.cycleHoursEdit.Value = now.Hour;
            this.cycleMinutesEdit.Value = now.Minute;
            this.cycleSecondsEdit.Value = now.Second;
            this.updatingDialogData = false;
            this.UpdateDialogData(true);
        }

        /// <summary>
        /// Asks for a place in the WorldPositionData dialog and, only on OK, copies country, city,
        /// latitude and longitude into the controls. It then selects the first time zone item whose
        /// UtcOffset.Hours equals the dialog's TimeZone, and keeps the old selection if none
        /// matches. Because TimeSpan.Hours is the whole-hour part, an offset of 5:30 compares as 5.
        /// </summary>
        private void changeWorldPositionButton_Click(object sender, EventArgs e)
        {
            WorldPositionData data = new WorldPositionData();
            if (data.ShowDialog() == DialogResult.OK)
            {
                double degrees;
                double minutes;
                double seconds;
                this.updatingDialogData = true;
                this.countryTextBox.Text = data.Country;
                this.cityTextBox.Text = data.City;
                this.RadToDegMinSec(data.Latitude, out degrees, out minutes, out seconds);
                this.latitudeDegreesEdit.Value = degrees;
                this.latitudeMinutesEdit.Value = minutes;
                this.latitudeSecondsEdit.Value = seconds;
                this.RadToDegMinSec(data.Longitude, out degrees, out minutes, out seconds);
                this.longitudeDegreesEdit.Value = degrees;
                this.longitudeMinutesEdit.Value = minutes;
                this.longitudeSecondsEdit.Value = seconds;
                int index = 0;
                foreach (ValueListItem item in this.utzeTimeZones.Items)
                {
                    Infragistics.Win.TimeZoneInfo zone = item.DataValue as Infragistics.Win.TimeZoneInfo;
                    if (zone != null && data.TimeZone == zone.UtcOffset.Hours)
                    {
                        this.utzeTimeZones.SelectedIndex = index;
                        break;
                    }
                    index++;
                }
                this.updatingDialogData = false;
                this.UpdateDialogData(true);
            }
        }

        /// <summary>
        /// Returns NoOperation while another update is running, and DataInvalid when Data is not a
        /// SunAndMoonData. Otherwise it sets the flag for the whole transfer and clears it in
        /// finally, so an exception from a control or property setter cannot leave the page
        /// blocked.
        /// </summary>
        protected override Brivelin.CyGUI.Base.UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            if (this.updatingDialogData)
            {
                return Brivelin.CyGUI.Base.UpdateDialogDataResult.NoOperation;
            }
            SunAndMoonData data = base.Data as SunAndMoonData;
            if (data == null)
            {
                return Brivelin.CyGUI.Base.UpdateDialogDataResult.DataInvalid;
            }
            this.updatingDialogData = true;
            Brivelin.CyGUI.Base.UpdateDialogDataResult result;
            try
            {
            if (updateDialogData)
            {
                // Only the second option (index 1) counts as on; index 0 or no selection (-1)
                // stores false.
                data.UseSunAndMoon = this.useSunMoonOptionSet.CheckedIndex == 1;
                data.Country = this.countryTextBox.Text;
                data.City = this.cityTextBox.Text;
                data.Latitude = this.DegMinSecToRad(this.latitudeDegreesEdit.Value, this.latitudeMinutesEdit.Value, this.latitudeSecondsEdit.Value);
                data.Longitude = this.DegMinSecToRad(this.longitudeDegreesEdit.Value, this.longitudeMinutesEdit.Value, this.longitudeSecondsEdit.Value);
                data.AmbientColor = this.ambientColorSelector.Color;
                data.AmbientIntensity = this.ambientIntensityEdit.Value;
                data.SunColor = this.sunColorSelector.Color;
                data.SunIntensity = this.sunIntensityEdit.Value;
                data.MoonColor = this.moonColorSelector.Color;
                data.MoonIntensity = this.moonIntensityEdit.Value;
                data.SunAutoOff = this.sunAutoOffCheckBox.Checked;
                data.MoonAutoOff = this.moonAutoOffCheckBox.Checked;
                data.MoonCastsShadow = this.moonShadowCheckBox.Checked;
                // The date comes from the picker and the time of day from the three editors. Their
                // doubles are cast to int, which drops any fraction, so 14.7 hours becomes 14. Any
                // time of day held by the picker is ignored.
                data.Time = new DateTime(this.datePicker.Value.Year, this.datePicker.Value.Month, this.datePicker.Value.Day, (int) this.cycleHoursEdit.Value, (int) this.cycleMinutesEdit.Value, (int) this.cycleSecondsEdit.Value);
                // With no selection, or with an item that holds no TimeZoneInfo, TimeZone keeps
                // its earlier value.
                if (this.utzeTimeZones.SelectedIndex >= 0)
                {
                    Infragistics.Win.TimeZoneInfo dataValue = this.utzeTimeZones.Items[this.utzeTimeZones.SelectedIndex].DataValue as Infragistics.Win.TimeZoneInfo;
                    if (dataValue != null)
                    {
                        data.TimeZone = dataValue.UtcOffset.Hours;
                    }
                }
                result = Brivelin.CyGUI.Base.UpdateDialogDataResult.DataValidated;
            }
            else
            {
                double degrees;
                double minutes;
                double seconds;
                this.useSunMoonOptionSet.CheckedIndex = data.UseSunAndMoon ? 1 : 0;
                this.countryTextBox.Text = data.Country;
                this.cityTextBox.Text = data.City;
                this.RadToDegMinSec(data.Latitude, out degrees, out minutes, out seconds);
                this.latitudeDegreesEdit.Value = degrees;
                this.latitudeMinutesEdit.Value = minutes;
                this.latitudeSecondsEdit.Value = seconds;
                this.RadToDegMinSec(data.Longitude, out degrees, out minutes, out seconds);
                this.longitudeDegreesEdit.Value = degrees;
                this.longitudeMinutesEdit.Value = minutes;
                this.longitudeSecondsEdit.Value = seconds;
                this.ambientColorSelector.Color = data.AmbientColor;
                this.ambientIntensityEdit.Value = data.AmbientIntensity;
                this.sunColorSelector.Color = data.SunColor;
                this.sunIntensityEdit.Value = data.SunIntensity;
                this.moonColorSelector.Color = data.MoonColor;
                this.moonIntensityEdit.Value = data.MoonIntensity;
                this.sunAutoOffCheckBox.Checked = data.SunAutoOff;
                this.moonAutoOffCheckBox.Checked = data.MoonAutoOff;
                this.moonShadowCheckBox.Checked = data.MoonCastsShadow;
                // The picker gets the full DateTime, but only its date is read back when saving;
                // the time of day goes to the three editors below.
                this.datePicker.Value = data.Time;
                this.cycleHoursEdit.Value = Util.Round((double) data.Time.Hour);
                this.cycleMinutesEdit.Value = Util.Round((double) data.Time.Minute);
                this.cycleSecondsEdit.Value = Util.Round((double) data.Time.Second);
                // Same first-match search as in changeWorldPositionButton_Click; with no match the
                // previous selection stays.
                int index = 0;
                foreach (ValueListItem item in this.utzeTimeZones.Items)
                {
                    Infragistics.Win.TimeZoneInfo zone = item.DataValue as Infragistics.Win.TimeZoneInfo;
                    if (zone != null && data.TimeZone == zone.UtcOffset.Hours)
                    {
                        this.utzeTimeZones.SelectedIndex = index;
                        break;
                    }
                    index++;
                }
                result = Brivelin.CyGUI.Base.UpdateDialogDataResult.DialogUpdated;
            }
            // Runs in both directions, so loading data with UseSunAndMoon false greys out the
            // inputs at once.
            this.UpdateEnabledStates();
            }
            finally
            {
                this.updatingDialogData = false;
            }
            return result;
        }

        /// <summary>
        /// Enables every input of the page only when the option set is at index 1. The option set
        /// itself is left enabled so the user can switch back. This runs only from
        /// UpdateDialogData.
        /// </summary>
        private void UpdateEnabledStates()
        {
            bool flag = this.useSunMoonOptionSet.CheckedIndex == 1;
            this.countryTextBox.Enabled = flag;
            this.cityTextBox.Enabled = flag;
            this.latitudeDegreesEdit.Enabled = flag;
            this.latitudeMinutesEdit.Enabled = flag;
            this.latitudeSecondsEdit.Enabled = flag;
            this.longitudeDegreesEdit.Enabled = flag;
            this.longitudeMinutesEdit.Enabled = flag;
            this.longitudeSecondsEdit.Enabled = flag;
            this.autoPositionButton.Enabled = flag;
            this.ambientColorSelector.Enabled = flag;
            this.ambientIntensityEdit.Enabled = flag;
            this.sunColorSelector.Enabled = flag;
            this.sunIntensityEdit.Enabled = flag;
            this.moonColorSelector.Enabled = flag;
            this.moonIntensityEdit.Enabled = flag;
            this.sunAutoOffCheckBox.Enabled = flag;
            this.moonAutoOffCheckBox.Enabled = flag;
            this.moonShadowCheckBox.Enabled = flag;
            this.datePicker.Enabled = flag;
            this.cycleHoursEdit.Enabled = flag;
            this.cycleMinutesEdit.Enabled = flag;
            this.cycleSecondsEdit.Enabled = flag;
            this.button2.Enabled = flag;
            this.utzeTimeZones.Enabled = flag;
        }

        /// <summary>
        /// Adds minutes/60 and seconds/3600 to the degrees before converting, so 48, 30, 36 gives
        /// 48.51 degrees. Minutes and seconds are always added: -33 degrees with 30 minutes gives
        /// -32.5 degrees, which is the form RadToDegMinSec produces for negative angles.
        /// </summary>
        private double DegMinSecToRad(double deg, double min, double sec)
        {
            return Util.DegreesToRadians((deg + (min / 60.0)) + (sec / 3600.0));
        }

        /// <summary>
        /// Splits an angle by flooring at each step, so degrees round toward negative infinity and
        /// minutes and seconds are never negative. For 48.75 degrees: 48, then 0.75 * 60 = 45
        /// minutes, then 0 seconds. For -32.5 degrees: floor gives -33, the remaining 0.5 gives 30
        /// minutes and 0 seconds, and DegMinSecToRad turns this back into -32.5. Fractions of a
        /// second are dropped.
        /// </summary>
        private void RadToDegMinSec(double rad, out double deg, out double min, out double sec)
        {
            rad = Util.RadiansToDegrees(rad);
            deg = Math.Floor(rad);
            min = Math.Floor(((rad - deg) * 60.0));
            sec = Math.Floor(((((rad - deg) * 60.0) - min) * 60.0));
        }

        /// <summary>
        /// Hooks the change events after InitializeComponent, so the default values set there do
        /// not report a change. Text boxes report typing and leaving through separate handlers,
        /// while every other input uses OnDialogPageChanged.
        /// </summary>
        public SunAndMoonPropertyPage()
        {
            InitializeComponent();
            // Each control reports its change to the page, as the grid page's do, so that OK keeps it.
            this.useSunMoonOptionSet.ValueChanged += new EventHandler(this.OnDialogPageChanged);
            this.utzeTimeZones.SelectionChanged += new EventHandler(this.OnDialogPageChanged);
            this.datePicker.ValueChanged += new EventHandler(this.OnDialogPageChanged);
            foreach (TextBox box in new TextBox[] { this.countryTextBox, this.cityTextBox })
            {
                box.TextChanged += new EventHandler(this.OnDialogPageChanging);
                box.Leave += new EventHandler(this.OnDialogPageMayChanged);
            }
            foreach (CheckBox box in new CheckBox[] { this.sunAutoOffCheckBox, this.moonAutoOffCheckBox, this.moonShadowCheckBox })
                box.CheckedChanged += new EventHandler(this.OnDialogPageChanged);
            foreach (ColorSelector selector in new ColorSelector[] { this.ambientColorSelector, this.sunColorSelector, this.moonColorSelector })
                selector.ColorChanged += new EventHandler(this.OnDialogPageChanged);
            foreach (NumericEditor editor in new NumericEditor[] { this.latitudeDegreesEdit, this.latitudeMinutesEdit, this.latitudeSecondsEdit,
                this.longitudeDegreesEdit, this.longitudeMinutesEdit, this.longitudeSecondsEdit, this.ambientIntensityEdit, this.sunIntensityEdit,
                this.moonIntensityEdit, this.cycleHoursEdit, this.cycleMinutesEdit, this.cycleSecondsEdit })
                editor.ValueChanged += new EventHandler(this.OnDialogPageChanged);
        }

        /// <summary>
        /// Disposes the designer container when managed resources are being released, then hands
        /// over to the base class.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates and lays out the controls, reading their text and positions from the page's
        /// resources. It sets the editor ranges: intensities up to 1, latitude degrees -90 to 90,
        /// longitude degrees -180 to 180, minutes and seconds up to 59, and hours up to 23. The
        /// option set gets two items, so index 1 is the second one. The two buttons get their Click
        /// handlers here.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager manager = new ComponentResourceManager(typeof(SunAndMoonPropertyPage));
            ValueListItem item = new ValueListItem();
            ValueListItem item2 = new ValueListItem();
            this.ambientGroupBox = new UltraGroupBox();
            this.ambientIntensityEdit = new NumericEditor();
            this.ambientColorSelector = new ColorSelector();
            this.label5 = new Label();
            this.label3 = new Label();
            this.moonGroupBox = new UltraGroupBox();
            this.moonShadowCheckBox = new CheckBox();
            this.moonAutoOffCheckBox = new CheckBox();
            this.moonIntensityEdit = new NumericEditor();
            this.moonColorSelector = new ColorSelector();
            this.label4 = new Label();
            this.label2 = new Label();
            this.sunGroupBox = new UltraGroupBox();
            this.sunAutoOffCheckBox = new CheckBox();
            this.sunIntensityEdit = new NumericEditor();
            this.sunColorSelector = new ColorSelector();
            this.label9 = new Label();
            this.label1 = new Label();
            this.useSunMoonOptionSet = new UltraOptionSet();
            this.worldPositionGroupBox = new UltraGroupBox();
            this.autoPositionButton = new Button();
            this.utzeTimeZones = new UltraTimeZoneEditor();
            this.cityTextBox = new TextBox();
            this.countryTextBox = new TextBox();
            this.label14 = new Label();
            this.label13 = new Label();
            this.label12 = new Label();
            this.longitudeSecondsEdit = new NumericEditor();
            this.longitudeMinutesEdit = new NumericEditor();
            this.longitudeDegreesEdit = new NumericEditor();
            this.label11 = new Label();
            this.label10 = new Label();
            this.label8 = new Label();
            this.latitudeSecondsEdit = new NumericEditor();
            this.latitudeMinutesEdit = new NumericEditor();
            this.latitudeDegreesEdit = new NumericEditor();
            this.label15 = new Label();
            this.label18 = new Label();
            this.label19 = new Label();
            this.label20 = new Label();
            this.label21 = new Label();
            this.cycleGroupBox = new UltraGroupBox();
            this.button2 = new Button();
            this.label22 = new Label();
            this.label30 = new Label();
            this.label29 = new Label();
            this.label28 = new Label();
            this.cycleSecondsEdit = new NumericEditor();
            this.label25 = new Label();
            this.cycleMinutesEdit = new NumericEditor();
            this.datePicker = new DateTimePicker();
            this.cycleHoursEdit = new NumericEditor();
            ((ISupportInitialize) this.ambientGroupBox).BeginInit();
            this.ambientGroupBox.SuspendLayout();
            ((ISupportInitialize) this.ambientIntensityEdit).BeginInit();
            ((ISupportInitialize) this.moonGroupBox).BeginInit();
            this.moonGroupBox.SuspendLayout();
            ((ISupportInitialize) this.moonIntensityEdit).BeginInit();
            ((ISupportInitialize) this.sunGroupBox).BeginInit();
            this.sunGroupBox.SuspendLayout();
            ((ISupportInitialize) this.sunIntensityEdit).BeginInit();
            ((ISupportInitialize) this.useSunMoonOptionSet).BeginInit();
            ((ISupportInitialize) this.worldPositionGroupBox).BeginInit();
            this.worldPositionGroupBox.SuspendLayout();
            ((ISupportInitialize) this.utzeTimeZones).BeginInit();
            ((ISupportInitialize) this.longitudeSecondsEdit).BeginInit();
            ((ISupportInitialize) this.longitudeMinutesEdit).BeginInit();
            ((ISupportInitialize) this.longitudeDegreesEdit).BeginInit();
            ((ISupportInitialize) this.latitudeSecondsEdit).BeginInit();
            ((ISupportInitialize) this.latitudeMinutesEdit).BeginInit();
            ((ISupportInitialize) this.latitudeDegreesEdit).BeginInit();
            ((ISupportInitialize) this.cycleGroupBox).BeginInit();
            this.cycleGroupBox.SuspendLayout();
            ((ISupportInitialize) this.cycleSecondsEdit).BeginInit();
            ((ISupportInitialize) this.cycleMinutesEdit).BeginInit();
            ((ISupportInitialize) this.cycleHoursEdit).BeginInit();
            ((ISupportInitialize) this).BeginInit();
            this.SuspendLayout();
            this.ambientGroupBox.Controls.Add(this.ambientIntensityEdit);
            this.ambientGroupBox.Controls.Add(this.ambientColorSelector);
            this.ambientGroupBox.Controls.Add(this.label5);
            this.ambientGroupBox.Controls.Add(this.label3);
            manager.ApplyResources(this.ambientGroupBox, "ambientGroupBox");
            this.ambientGroupBox.Name = "ambientGroupBox";
            this.ambientIntensityEdit.BackColor = Color.Transparent;
            manager.ApplyResources(this.ambientIntensityEdit, "ambientIntensityEdit");
            this.ambientIntensityEdit.MaxValue = 1.0;
            this.ambientIntensityEdit.Name = "ambientIntensityEdit";
            this.ambientIntensityEdit.Value = 1.0;
            this.ambientIntensityEdit.ValueType = NumericValueType.Common;
            this.ambientColorSelector.Color = Color.White;
            manager.ApplyResources(this.ambientColorSelector, "ambientColorSelector");
            this.ambientColorSelector.Name = "ambientColorSelector";
            manager.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            manager.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            this.moonGroupBox.Controls.Add(this.moonShadowCheckBox);
            this.moonGroupBox.Controls.Add(this.moonAutoOffCheckBox);
            this.moonGroupBox.Controls.Add(this.moonIntensityEdit);
            this.moonGroupBox.Controls.Add(this.moonColorSelector);
            this.moonGroupBox.Controls.Add(this.label4);
            this.moonGroupBox.Controls.Add(this.label2);
            manager.ApplyResources(this.moonGroupBox, "moonGroupBox");
            this.moonGroupBox.Name = "moonGroupBox";
            manager.ApplyResources(this.moonShadowCheckBox, "moonShadowCheckBox");
            this.moonShadowCheckBox.Name = "moonShadowCheckBox";
            this.moonShadowCheckBox.UseVisualStyleBackColor = true;
            manager.ApplyResources(this.moonAutoOffCheckBox, "moonAutoOffCheckBox");
            this.moonAutoOffCheckBox.Name = "moonAutoOffCheckBox";
            this.moonAutoOffCheckBox.UseVisualStyleBackColor = true;
            this.moonIntensityEdit.BackColor = Color.Transparent;
            manager.ApplyResources(this.moonIntensityEdit, "moonIntensityEdit");
            this.moonIntensityEdit.MaxValue = 1.0;
            this.moonIntensityEdit.Name = "moonIntensityEdit";
            this.moonIntensityEdit.Value = 1.0;
            this.moonIntensityEdit.ValueType = NumericValueType.Common;
            this.moonColorSelector.Color = Color.White;
            manager.ApplyResources(this.moonColorSelector, "moonColorSelector");
            this.moonColorSelector.Name = "moonColorSelector";
            manager.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            manager.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            this.sunGroupBox.Controls.Add(this.sunAutoOffCheckBox);
            this.sunGroupBox.Controls.Add(this.sunIntensityEdit);
            this.sunGroupBox.Controls.Add(this.sunColorSelector);
            this.sunGroupBox.Controls.Add(this.label9);
            this.sunGroupBox.Controls.Add(this.label1);
            manager.ApplyResources(this.sunGroupBox, "sunGroupBox");
            this.sunGroupBox.Name = "sunGroupBox";
            manager.ApplyResources(this.sunAutoOffCheckBox, "sunAutoOffCheckBox");
            this.sunAutoOffCheckBox.Name = "sunAutoOffCheckBox";
            this.sunAutoOffCheckBox.UseVisualStyleBackColor = true;
            this.sunIntensityEdit.BackColor = Color.Transparent;
            manager.ApplyResources(this.sunIntensityEdit, "sunIntensityEdit");
            this.sunIntensityEdit.MaxValue = 1.0;
            this.sunIntensityEdit.Name = "sunIntensityEdit";
            this.sunIntensityEdit.Value = 1.0;
            this.sunIntensityEdit.ValueType = NumericValueType.Common;
            this.sunColorSelector.Color = Color.White;
            manager.ApplyResources(this.sunColorSelector, "sunColorSelector");
            this.sunColorSelector.Name = "sunColorSelector";
            manager.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            manager.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            this.useSunMoonOptionSet.BorderStyle = UIElementBorderStyle.None;
            item.DataValue = "";
            manager.ApplyResources(item, "item");
            item2.DataValue = "ResID_WorldPositionData_UseSunMoon";
            manager.ApplyResources(item2, "item1");
            this.useSunMoonOptionSet.Items.AddRange(new ValueListItem[] { item, item2 });
            this.useSunMoonOptionSet.ItemSpacingVertical = 8;
            manager.ApplyResources(this.useSunMoonOptionSet, "useSunMoonOptionSet");
            this.useSunMoonOptionSet.Name = "useSunMoonOptionSet";
            this.worldPositionGroupBox.Controls.Add(this.autoPositionButton);
            this.worldPositionGroupBox.Controls.Add(this.utzeTimeZones);
            this.worldPositionGroupBox.Controls.Add(this.cityTextBox);
            this.worldPositionGroupBox.Controls.Add(this.countryTextBox);
            this.worldPositionGroupBox.Controls.Add(this.label14);
            this.worldPositionGroupBox.Controls.Add(this.label13);
            this.worldPositionGroupBox.Controls.Add(this.label12);
            this.worldPositionGroupBox.Controls.Add(this.longitudeSecondsEdit);
            this.worldPositionGroupBox.Controls.Add(this.longitudeMinutesEdit);
            this.worldPositionGroupBox.Controls.Add(this.longitudeDegreesEdit);
            this.worldPositionGroupBox.Controls.Add(this.label11);
            this.worldPositionGroupBox.Controls.Add(this.label10);
            this.worldPositionGroupBox.Controls.Add(this.label8);
            this.worldPositionGroupBox.Controls.Add(this.latitudeSecondsEdit);
            this.worldPositionGroupBox.Controls.Add(this.latitudeMinutesEdit);
            this.worldPositionGroupBox.Controls.Add(this.latitudeDegreesEdit);
            this.worldPositionGroupBox.Controls.Add(this.label15);
            this.worldPositionGroupBox.Controls.Add(this.label18);
            this.worldPositionGroupBox.Controls.Add(this.label19);
            this.worldPositionGroupBox.Controls.Add(this.label20);
            this.worldPositionGroupBox.Controls.Add(this.label21);
            manager.ApplyResources(this.worldPositionGroupBox, "worldPositionGroupBox");
            this.worldPositionGroupBox.Name = "worldPositionGroupBox";
            manager.ApplyResources(this.autoPositionButton, "autoPositionButton");
            this.autoPositionButton.Name = "autoPositionButton";
            this.autoPositionButton.UseVisualStyleBackColor = true;
            this.autoPositionButton.Click += new EventHandler(this.changeWorldPositionButton_Click);
            manager.ApplyResources(this.utzeTimeZones, "utzeTimeZones");
            this.utzeTimeZones.Name = "utzeTimeZones";
            manager.ApplyResources(this.cityTextBox, "cityTextBox");
            this.cityTextBox.Name = "cityTextBox";
            manager.ApplyResources(this.countryTextBox, "countryTextBox");
            this.countryTextBox.Name = "countryTextBox";
            manager.ApplyResources(this.label14, "label14");
            this.label14.Name = "label14";
            manager.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            manager.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            this.longitudeSecondsEdit.BackColor = Color.Transparent;
            this.longitudeSecondsEdit.DecimalPlaces = 0;
            manager.ApplyResources(this.longitudeSecondsEdit, "longitudeSecondsEdit");
            this.longitudeSecondsEdit.MaxValue = 59.0;
            this.longitudeSecondsEdit.Name = "longitudeSecondsEdit";
            this.longitudeSecondsEdit.Value = 1.0;
            this.longitudeMinutesEdit.BackColor = Color.Transparent;
            this.longitudeMinutesEdit.DecimalPlaces = 0;
            manager.ApplyResources(this.longitudeMinutesEdit, "longitudeMinutesEdit");
            this.longitudeMinutesEdit.MaxValue = 59.0;
            this.longitudeMinutesEdit.Name = "longitudeMinutesEdit";
            this.longitudeMinutesEdit.Value = 1.0;
            this.longitudeDegreesEdit.BackColor = Color.Transparent;
            this.longitudeDegreesEdit.DecimalPlaces = 0;
            manager.ApplyResources(this.longitudeDegreesEdit, "longitudeDegreesEdit");
            this.longitudeDegreesEdit.MaxValue = 180.0;
            this.longitudeDegreesEdit.MinValue = -180.0;
            this.longitudeDegreesEdit.Name = "longitudeDegreesEdit";
            this.longitudeDegreesEdit.Value = 1.0;
            manager.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            manager.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            manager.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            this.latitudeSecondsEdit.BackColor = Color.Transparent;
            this.latitudeSecondsEdit.DecimalPlaces = 0;
            manager.ApplyResources(this.latitudeSecondsEdit, "latitudeSecondsEdit");
            this.latitudeSecondsEdit.MaxValue = 59.0;
            this.latitudeSecondsEdit.Name = "latitudeSecondsEdit";
            this.latitudeSecondsEdit.Value = 1.0;
            this.latitudeMinutesEdit.BackColor = Color.Transparent;
            this.latitudeMinutesEdit.DecimalPlaces = 0;
            manager.ApplyResources(this.latitudeMinutesEdit, "latitudeMinutesEdit");
            this.latitudeMinutesEdit.MaxValue = 59.0;
            this.latitudeMinutesEdit.Name = "latitudeMinutesEdit";
            this.latitudeMinutesEdit.Value = 1.0;
            this.latitudeDegreesEdit.BackColor = Color.Transparent;
            this.latitudeDegreesEdit.DecimalPlaces = 0;
            manager.ApplyResources(this.latitudeDegreesEdit, "latitudeDegreesEdit");
            this.latitudeDegreesEdit.MaxValue = 90.0;
            this.latitudeDegreesEdit.MinValue = -90.0;
            this.latitudeDegreesEdit.Name = "latitudeDegreesEdit";
            this.latitudeDegreesEdit.Value = 1.0;
            manager.ApplyResources(this.label15, "label15");
            this.label15.Name = "label15";
            manager.ApplyResources(this.label18, "label18");
            this.label18.Name = "label18";
            manager.ApplyResources(this.label19, "label19");
            this.label19.Name = "label19";
            manager.ApplyResources(this.label20, "label20");
            this.label20.Name = "label20";
            manager.ApplyResources(this.label21, "label21");
            this.label21.Name = "label21";
            this.cycleGroupBox.Controls.Add(this.button2);
            this.cycleGroupBox.Controls.Add(this.label22);
            this.cycleGroupBox.Controls.Add(this.label30);
            this.cycleGroupBox.Controls.Add(this.label29);
            this.cycleGroupBox.Controls.Add(this.label28);
            this.cycleGroupBox.Controls.Add(this.cycleSecondsEdit);
            this.cycleGroupBox.Controls.Add(this.label25);
            this.cycleGroupBox.Controls.Add(this.cycleMinutesEdit);
            this.cycleGroupBox.Controls.Add(this.datePicker);
            this.cycleGroupBox.Controls.Add(this.cycleHoursEdit);
            manager.ApplyResources(this.cycleGroupBox, "cycleGroupBox");
            this.cycleGroupBox.Name = "cycleGroupBox";
            manager.ApplyResources(this.button2, "button2");
            this.button2.Name = "button2";
            this.button2.UseVisualStyleBackColor = true;
            this.button2.Click += new EventHandler(this.button2_Click);
            manager.ApplyResources(this.label22, "label22");
            this.label22.Name = "label22";
            manager.ApplyResources(this.label30, "label30");
            this.label30.Name = "label30";
            manager.ApplyResources(this.label29, "label29");
            this.label29.Name = "label29";
            manager.ApplyResources(this.label28, "label28");
            this.label28.Name = "label28";
            this.cycleSecondsEdit.BackColor = Color.Transparent;
            this.cycleSecondsEdit.DecimalPlaces = 0;
            manager.ApplyResources(this.cycleSecondsEdit, "cycleSecondsEdit");
            this.cycleSecondsEdit.MaxValue = 59.0;
            this.cycleSecondsEdit.Name = "cycleSecondsEdit";
            this.cycleSecondsEdit.Value = 1.0;
            manager.ApplyResources(this.label25, "label25");
            this.label25.Name = "label25";
            this.cycleMinutesEdit.BackColor = Color.Transparent;
            this.cycleMinutesEdit.DecimalPlaces = 0;
            manager.ApplyResources(this.cycleMinutesEdit, "cycleMinutesEdit");
            this.cycleMinutesEdit.MaxValue = 59.0;
            this.cycleMinutesEdit.Name = "cycleMinutesEdit";
            this.cycleMinutesEdit.Value = 1.0;
            this.datePicker.CalendarTitleBackColor = SystemColors.Control;
            this.datePicker.CalendarTitleForeColor = SystemColors.ControlText;
            manager.ApplyResources(this.datePicker, "datePicker");
            this.datePicker.Name = "datePicker";
            this.cycleHoursEdit.BackColor = Color.Transparent;
            this.cycleHoursEdit.DecimalPlaces = 0;
            manager.ApplyResources(this.cycleHoursEdit, "cycleHoursEdit");
            this.cycleHoursEdit.MaxValue = 23.0;
            this.cycleHoursEdit.Name = "cycleHoursEdit";
            this.cycleHoursEdit.Value = 12.0;
            this.Controls.Add(this.cycleGroupBox);
            this.Controls.Add(this.useSunMoonOptionSet);
            this.Controls.Add(this.moonGroupBox);
            this.Controls.Add(this.ambientGroupBox);
            this.Controls.Add(this.worldPositionGroupBox);
            this.Controls.Add(this.sunGroupBox);
            this.Name = "SunAndMoonPropertyPage";
            manager.ApplyResources(this, "$this");
            ((ISupportInitialize) this.ambientGroupBox).EndInit();
            this.ambientGroupBox.ResumeLayout(false);
            this.ambientGroupBox.PerformLayout();
            ((ISupportInitialize) this.ambientIntensityEdit).EndInit();
            ((ISupportInitialize) this.moonGroupBox).EndInit();
            this.moonGroupBox.ResumeLayout(false);
            this.moonGroupBox.PerformLayout();
            ((ISupportInitialize) this.moonIntensityEdit).EndInit();
            ((ISupportInitialize) this.sunGroupBox).EndInit();
            this.sunGroupBox.ResumeLayout(false);
            this.sunGroupBox.PerformLayout();
            ((ISupportInitialize) this.sunIntensityEdit).EndInit();
            ((ISupportInitialize) this.useSunMoonOptionSet).EndInit();
            ((ISupportInitialize) this.worldPositionGroupBox).EndInit();
            this.worldPositionGroupBox.ResumeLayout(false);
            this.worldPositionGroupBox.PerformLayout();
            ((ISupportInitialize) this.utzeTimeZones).EndInit();
            ((ISupportInitialize) this.longitudeSecondsEdit).EndInit();
            ((ISupportInitialize) this.longitudeMinutesEdit).EndInit();
            ((ISupportInitialize) this.longitudeDegreesEdit).EndInit();
            ((ISupportInitialize) this.latitudeSecondsEdit).EndInit();
            ((ISupportInitialize) this.latitudeMinutesEdit).EndInit();
            ((ISupportInitialize) this.latitudeDegreesEdit).EndInit();
            ((ISupportInitialize) this.cycleGroupBox).EndInit();
            this.cycleGroupBox.ResumeLayout(false);
            this.cycleGroupBox.PerformLayout();
            ((ISupportInitialize) this.cycleSecondsEdit).EndInit();
            ((ISupportInitialize) this.cycleMinutesEdit).EndInit();
            ((ISupportInitialize) this.cycleHoursEdit).EndInit();
            ((ISupportInitialize) this).EndInit();
            this.ResumeLayout(false);
        }
    }
}
