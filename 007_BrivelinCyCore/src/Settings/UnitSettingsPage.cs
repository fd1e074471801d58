using System;
using System.Windows.Forms;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Controls.ControlListView;

using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Unit settings dialog page.
    /// </summary>
    public partial class UnitSettingsPage : CyUserDialogPage
    {
        #region Methods
        /// <summary>
        /// Initializes a new instance of the UnitSettingsPage class.
        /// </summary>
        public UnitSettingsPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Overridden 
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
                // Clear is also run on dispose so the list view's per-row controls are released
                // with the page.
                Clear();
            }
            base.Dispose (disposing);
        }
		#endregion

		#region Private Methods

		/// <summary>
		/// Updates dialog data.
		/// </summary>
		/// <param name="updateDialogData">True to update dialog data,
		/// false otherwise</param>
		/// <returns>Returns <see cref="UpdateDialogDataResult"/> indicating
		/// result.
		/// </returns>
		protected override UpdateDialogDataResult UpdateDialogData(
			bool updateDialogData)
		{
			if (updatingDialogData)
				return UpdateDialogDataResult.NoOperation;

			UnitSettings data = Data as UnitSettings;

			if (data == null)
				return UpdateDialogDataResult.DataInvalid;

			// Set before controls are touched so change events fired by them do not start a nested
			// transfer.
			updatingDialogData = true;
			UpdateDialogDataResult result;

			try
			{
				if (updateDialogData)
				{
					// read values from dialog

					// read from listview
					for (int i = 0; i < data.Units.Length; ++i)
					{
						// Rows are matched to units by index; this relies on AddUnit having added
						// one row per unit in array order.
						CLVItem item = listViewUnitSettings.Items[i];
						if (item != null)
						{
							ComboBox cb = item.SubItems[1].Control as ComboBox;
							if (cb != null)
								data.Units[i].SetPresentationDescription(cb.SelectedIndex);
						}
					}

					// metric
					if (this.useMetricCheckbox.Checked)
						data.Flags &= ~UnitFlags.UseImperialFormat;
					else
						data.Flags |= UnitFlags.UseImperialFormat;

					// decimal marks
					if (this.useDecimalMarksCheckbox.Checked)
						data.Flags |= UnitFlags.DecimalMarks;
					else
						data.Flags &= ~UnitFlags.DecimalMarks;

					// precision
					data.Precision = fractionalComboBox.SelectedPrecision;

					result = UpdateDialogDataResult.DataValidated;
				}
				else
				{
					// clear all controls
					Clear();

					// transfer values to dialog

					// write to listview
					foreach (Unit unit in data.Units)
					{
						AddUnit(unit);
					}

					// metric
					this.useMetricCheckbox.Checked = (((int)data.Flags & (int)UnitFlags.UseImperialFormat) == 0);
					this.useDecimalMarksCheckbox.Checked = (((int)data.Flags & (int)UnitFlags.DecimalMarks) == (int)UnitFlags.DecimalMarks);
					this.fractionalComboBox.SelectedPrecision = data.Precision;

					result = UpdateDialogDataResult.DialogUpdated;
				}
			}
			finally
			{
				// Reset in finally so that an exception cannot leave the page stuck returning
				// Success.
				updatingDialogData = false;
			}

			// update preview
			UpdatePreview();

			return result;
		}

        private void UpdatePreview()
        {
            UnitSettings data = Data as UnitSettings;
            if (data == null)
            {
                previewLabel.Text = "";
                return;
            }

            // The preview always uses the unit at index 1.
            Unit unit = data.Units[1];
            if (unit == null)
            {
                previewLabel.Text = "";
                return;
            }

            // store old values and set new
            UnitFlags oldFlags = Unit.Flags;
            FractionalPrecision oldPrecision = Unit.Precision;

            // The static Unit settings are swapped temporarily so the preview shows the page's
            // unsaved values without changing the global ones.
            Unit.Flags = data.Flags;
            Unit.Precision = data.Precision;

            try
            {
                // update the label
                previewLabel.Text = unit.FormatValue(2.3, true);
            }
            finally
            {
                // restore old values
                Unit.Flags = oldFlags;
                // Restored in finally so that a failing FormatValue cannot leave the preview's
                // flags in force globally.
                Unit.Precision = oldPrecision;
            }
        }
        #endregion

        /// <summary>
        /// Empties the list view, releasing the combo box of each row.
        /// </summary>
        private void Clear()
        {
            foreach (CLVItem item in listViewUnitSettings.Items)
            {
                if (item.SubItems.Count > 1 && item.SubItems[1].Control != null)
                    item.SubItems[1].Control.Dispose();
            }
            listViewUnitSettings.Items.Clear();
        }

        /// <summary>
        /// Adds one row for the unit: its name, and a combo box of its descriptions showing the
        /// one presented now (the row's index is the unit's index, see UpdateDialogData).
        /// </summary>
        private void AddUnit(Unit unit)
        {
            CLVItem item = new CLVItem(listViewUnitSettings);
            CLVSubItem nameItem = new CLVSubItem();
            nameItem.Text = unit.LocalizedName;
            item.SubItems.Add(nameItem);

            ComboBox comboBox = new ComboBox();
            comboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            int selected = -1;
            foreach (UnitDescription description in unit.Descriptions)
            {
                int index = comboBox.Items.Add(description.LocalizedName);
                if (description == unit.PresentationDescription)
                    selected = index;
            }
            comboBox.SelectedIndex = selected;
            comboBox.SelectedIndexChanged += new EventHandler(OnDialogPageChanged);
            CLVSubItem descriptionItem = new CLVSubItem();
            descriptionItem.Control = comboBox;
            item.SubItems.Add(descriptionItem);

            listViewUnitSettings.Items.Add(item);
        }
    }
}
