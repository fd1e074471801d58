/*
 * Shows a country box and a city box and writes the chosen city's data into the bound
 * WorldPositionData. Picking a country refills the city box with that country's cities and selects
 * the first one. The choice is then pushed into the data at once. The shared updatingDialogData
 * flag keeps these steps from running into one another.
 */
using System.Collections.Generic;
using System.ComponentModel;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using System.Windows.Forms;

namespace Brivelin.CyCore
{ public class WorldPositionDialog : CyUserDialogPage
{
    /// <summary>
    /// Country entries the country box can be filled with; each CountryEntry carries its own
    /// cities.
    /// </summary>
    private List<CountryEntry> countries;
    private IContainer components;
    private Label label1;
    private UltraGroupBox groupBox;
    private Label label2;
    private ComboBox cityComboBox;
    private ComboBox countryComboBox;

        public WorldPositionDialog()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        /////////////////////////////////////////////////////////////////////////////
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            if (updatingDialogData)
            {
                return UpdateDialogDataResult.NoOperation;
            }

            WorldPositionData data = this.Data as WorldPositionData;

            if (data == null)
            {
                return UpdateDialogDataResult.DataInvalid;
            }

            // Set for the time of the update so that any nested call returns at once instead of
            // writing the data again.
            updatingDialogData = true;

            UpdateDialogDataResult result;
            
            if (updateDialogData)
            {
                CityEntry item = this.cityComboBox.SelectedItem as CityEntry;

                if (item != null) 
                {
                    data.City = item.City;
                    data.Country = item.Country;
                    data.Latitude = Util.DegreesToRadians(item.Latitude);
                    data.Longitude = Util.DegreesToRadians(item.Longitude);
                    data.TimeZone = item.TimeZone;
                }

                result = UpdateDialogDataResult.DataValidated;
            }
            else
            {
                result = UpdateDialogDataResult.DialogUpdated;
            }

            updatingDialogData = false;

            return result;
        }


        /////////////////////////////////////////////////////////////////////////////
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            base.OnInitDialogPage(sender, e);

            // Writes the current city choice into the data as soon as the page is set up.
            UpdateDialogDataResult updateDialogDataResult = this.UpdateDialogData(true);

            return;
        }


    private void CountryComboBox_SelectedIndexChanged(object sender, System.EventArgs e)
    {
        if (this.countryComboBox.SelectedItem != null)
        {
            CountryEntry item = this.countryComboBox.SelectedItem as CountryEntry;

            if (item != null)
            {
                // Held true while the city list is rebuilt, so updates set off by the clear and
                // the new selection return NoOperation. The single explicit call after it then
                // writes the new first city.
                this.updatingDialogData = true;

                this.cityComboBox.Items.Clear();

                foreach (CityEntry city in item.Cities)
                {
                    this.cityComboBox.Items.Add(city);
                }

                if (this.cityComboBox.Items.Count > 0)
                {
                    // The first city of the country is chosen by default; a country with no cities
                    // leaves the box empty and the data unchanged.
                    this.cityComboBox.SelectedIndex = 0;
                }

                this.updatingDialogData = false;
                UpdateDialogDataResult result = this.UpdateDialogData(true);
            }
        }
    }


        
    private void InitializeComponent()
    {
        ComponentResourceManager resources = new ComponentResourceManager(typeof(WorldPositionDialog));
        this.label1 = new Label();
        this.groupBox = new UltraGroupBox();
        this.cityComboBox = new ComboBox();
        this.countryComboBox = new ComboBox();
        this.label2 = new Label();
        ((ISupportInitialize)this.groupBox).BeginInit();
        this.groupBox.SuspendLayout();
        ((ISupportInitialize)this).BeginInit();
        this.SuspendLayout();
        resources.ApplyResources(this.label1, A.UA.L(14189));
        this.label1.Name = A.UA.L(14189);
        this.groupBox.Controls.Add(this.cityComboBox);
        this.groupBox.Controls.Add(this.countryComboBox);
        this.groupBox.Controls.Add(this.label2);
        this.groupBox.Controls.Add(this.label1);
        resources.ApplyResources(this.groupBox, A.UA.L(10120));
        this.groupBox.Name = A.UA.L(10120);
        this.cityComboBox.FormattingEnabled = true;
        resources.ApplyResources(this.cityComboBox, A.UA.L(14210));
        this.cityComboBox.Name = A.UA.L(14210);
        this.countryComboBox.FormattingEnabled = true;
        resources.ApplyResources(this.countryComboBox, A.UA.L(14229));
        this.countryComboBox.Name = A.UA.L(14229);
        this.countryComboBox.SelectedIndexChanged += new System.EventHandler(CountryComboBox_SelectedIndexChanged);
        resources.ApplyResources(this.label2, A.UA.L(14254));
        this.label2.Name = A.UA.L(14254);
        base.Controls.Add(this.groupBox);
        base.Name = A.UA.L(14269);
        resources.ApplyResources(this, A.UA.L(7918));
        ((ISupportInitialize)this.groupBox).EndInit();
        this.groupBox.ResumeLayout(false);
        this.groupBox.PerformLayout();
        ((ISupportInitialize)this).EndInit();
        base.ResumeLayout(false);
    }


    private class CityEntryList : System.Collections.Generic.List<WorldPositionDialog.CityEntry>
    {
    }


    /// <summary>
    /// Country shown in the country box; ToString gives the text shown in the list.
    /// </summary>
    private class CountryEntry
	{
		public string Name;

		public WorldPositionDialog.CityEntryList Cities;

		public CountryEntry()
		{
		}

		public override string ToString()
		{
			return this.Name;
		}
	}

    /// <summary>
    /// City shown in the city box, with its country, coordinates in degrees and time zone; ToString
    /// gives the text shown.
    /// </summary>
    private class CityEntry 
	{
		public string Country;

		public string City;

		public double Longitude;

		public double Latitude;

		public double TimeZone;

		public CityEntry()
		{

		}

        public override string ToString()
		{
		    return this.City;
		}
	}
	
}
}
