/*
 * Dialog page that shows and edits a RoomProperties instance in two directions. Loading fills the
 * name box, the apartment combo and the area and volume fields from the properties and the parent
 * BRoom. Saving writes the name and the chosen apartment back, and keeps the Rooms lists of the
 * old and new apartments in step with the assignment. The updatingDialogData flag turns away
 * nested calls while either direction runs.
 */
using Brivelin.CyAEC.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Infragistics.Win.Misc;
using System;
using System.Windows.Forms;

namespace Brivelin.CyAEC.Model;

public partial class RoomPropertiesPage : CyUserDialogPage
{
	/// <summary>
	/// Returns None when re-entered and Error when Data is not a RoomProperties. It returns
	/// Unchanged after loading the controls (updateDialogData false) and Changed after writing back
	/// (true).
	/// </summary>
	protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
	{
		if (updatingDialogData)
		{
			return UpdateDialogDataResult.None;
		}
		RoomProperties roomProperties = base.Data as RoomProperties;
		if (roomProperties == null)
		{
			return UpdateDialogDataResult.Error;
		}
		updatingDialogData = true;
		BRoom bRoom = roomProperties.Parent as BRoom;
		BBuilding bBuilding = ((bRoom != null) ? bRoom.Building : null);
		// True only when the room's building exists and has at least one apartment. Without it the
		// combo stays disabled on load and the apartment assignment is left untouched on save.
		bool flag = bBuilding != null && bBuilding.Apartments != null && bBuilding.Apartments.Count > 0;
		UpdateDialogDataResult result;
		if (!updateDialogData)
		{
			txtName.Text = roomProperties.ObjectName;
			result = UpdateDialogDataResult.Unchanged;
			if (!flag)
			{
				cmbApartments.Enabled = false;
			}
			else
			{
				cmbApartments.Enabled = true;
				// Index 0 is the no-apartment entry taken from resource 19553.
				cmbApartments.Items.Add(ResourceHelper.GetString("19553"));
				IApartmentEnumerator enumerator = bBuilding.Apartments.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						BApartment current = enumerator.Current;
						// Items follow the no-apartment entry in Apartments order, so combo index i
						// lines up with position i - 1 in that collection.
						cmbApartments.Items.Add(current.Props.ObjectName);
					}
				}
				finally
				{
					if (enumerator is IDisposable disposable)
					{
						disposable.Dispose();
					}
				}
				// The selection is matched by the apartment's name, not its index. With no
				// apartment assigned, nothing is selected and the label is not set here.
				if (roomProperties.Apartment != null)
				{
					cmbApartments.SelectedItem = roomProperties.Apartment.Props.ObjectName;
					lblApartmentDisplay.Text = roomProperties.Apartment.Props.ObjectName;
				}
			}
			if (bRoom != null)
			{
				// Area and volume come from the parent room. Without a BRoom parent both show
				// zero.
				nedArea.Value = bRoom.GetArea(BRoom.AreaType.FloorArea);
				nedVolume.Value = bRoom.GetVolume(BRoom.VolumeType.ContourVolume);
			}
			else
			{
				nedArea.Value = 0.0;
				nedVolume.Value = 0.0;
			}
		}
		else
		{
			roomProperties.ObjectName = txtName.Text;
			if (flag)
			{
				// Both index 0 (the no-apartment entry) and -1 (no selection) clear the assignment
				// and take the room out of its old apartment's Rooms.
				if (cmbApartments.SelectedIndex <= 0)
				{
					if (roomProperties.Apartment != null && roomProperties.Parent != null && roomProperties.Apartment.Props.Rooms.Contains((BRoom)roomProperties.Parent))
					{
						roomProperties.Apartment.Props.Rooms.Remove((BRoom)roomProperties.Parent);
					}
					roomProperties.Apartment = null;
					lblApartmentDisplay.Text = ResourceHelper.GetString("19553");
				}
				else
				{
					// Combo index i maps to Apartments[i - 1]; for example, index 3 selects
					// Apartments[2]. The room leaves its previous apartment's list only when the
					// target differs, and is then added to the new list unless it is already
					// there.
					if (roomProperties.Apartment != null && roomProperties.Apartment != bBuilding.Apartments[cmbApartments.SelectedIndex - 1] && roomProperties.Parent != null && roomProperties.Apartment.Props.Rooms.Contains((BRoom)roomProperties.Parent))
					{
						roomProperties.Apartment.Props.Rooms.Remove((BRoom)roomProperties.Parent);
					}
					roomProperties.Apartment = bBuilding.Apartments[cmbApartments.SelectedIndex - 1];
					if (roomProperties.Parent != null && !roomProperties.Apartment.Props.Rooms.Contains((BRoom)roomProperties.Parent))
					{
						roomProperties.Apartment.Props.Rooms.Add((BRoom)roomProperties.Parent);
					}
					lblApartmentDisplay.Text = bBuilding.Apartments[cmbApartments.SelectedIndex - 1].Props.ObjectName;
				}
			}
			result = UpdateDialogDataResult.Changed;
		}
		updatingDialogData = false;
		return result;
	}
}
