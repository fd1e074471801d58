/*
 * A checked list box that shows a FoilSelectionList, one item per non-null foil, labelled with its
 * NameExtended and checked when selected. Changes flow both ways. The bulk commands change the
 * list and then rebuild the items, while a user's check reaches the list through OnItemCheck. The
 * updatingItems flag keeps the two apart, so a rebuild doesn't write back into the list.
 * FoilSelectionChanged is raised once per bulk command or user check.
 */
using System;
using System.ComponentModel;

using System.Windows.Forms;
using Brivelin.CyGUI.Controls;

using Brivelin.CyCore;

namespace Brivelin.CyCore
{
	[ToolboxItem(true)]
	public class FoilSelectionListBox : System.Windows.Forms.CheckedListBox
	{
		private Brivelin.CyCore.FoilSelectionList foilSelection;

		/// <summary>
		/// True only around FillItems; while it is set, OnItemCheck leaves the selection list
		/// alone.
		/// </summary>
		private bool updatingItems;

		[Category("FoilSelectionListBox")]
		[Description("Occurs when the checked-state of an item changed.")]
		public event System.EventHandler FoilSelectionChanged;

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Brivelin.CyCore.FoilSelectionList FoilSelection
		{
			get
			{
				return this.foilSelection;
			}
			set
			{
				// A null value clears the items and the selection object.
				if (value == null)
				{
					this.foilSelection = null;
					this.Items.Clear();
					return;
				}
				this.foilSelection = value;
				this.updatingItems = true;
				this.FillItems();
				this.updatingItems = false;
			}
		}

		public FoilSelectionListBox()
		{
			// A single click toggles an item's check box.
			this.CheckOnClick = true;
		}

		/// <summary>
		/// Needs FoilSelection to be set. The list is changed first, then the items are rebuilt,
		/// then the event is raised, so handlers see the list and the items in agreement.
		/// </summary>
		public void SelectAll()
		{
			this.foilSelection.SetSelected(-1, true);
			this.updatingItems = true;
			this.FillItems();
			this.updatingItems = false;
			this.FireFoilSelectionChanged(System.EventArgs.Empty);
		}

		public void SelectNone()
		{
			this.foilSelection.SetSelected(-1, false);
			this.updatingItems = true;
			this.FillItems();
			this.updatingItems = false;
			this.FireFoilSelectionChanged(System.EventArgs.Empty);
		}

		public void SelectionInvert()
		{
			this.foilSelection.InvertSelection();
			this.updatingItems = true;
			this.FillItems();
			this.updatingItems = false;
			this.FireFoilSelectionChanged(System.EventArgs.Empty);
		}

		protected override void OnItemCheck(System.Windows.Forms.ItemCheckEventArgs ice)
		{
			// ItemCheck is raised before the check state changes, so the coming state is read from
			// ice.NewValue.
			base.OnItemCheck(ice);
			if (this.updatingItems)
			{
				return;
			}
			this.ApplyItemCheck(ice);
		}

		protected virtual void FireFoilSelectionChanged(System.EventArgs e)
		{
			if (this.FoilSelectionChanged != null)
			{
				this.FoilSelectionChanged(this, e);
			}
		}

		private void FillItems()
		{
			// Items are rebuilt from scratch, and their check states are reloaded from the
			// selection list.
			this.Items.Clear();
			for (int i = 0; i < this.foilSelection.Count; i++)
			{
				Brivelin.CyCore.BFoil foil = this.foilSelection.GetFoil(i);
				// Null layers are skipped. Item indices then no longer match selection indices,
				// so ApplyItemCheck maps them back.
				if (foil != null)
				{
					int num = this.Items.Add(foil.NameExtended, this.foilSelection.IsSelected(i));
				}
			}
		}

		private void ApplyItemCheck(System.Windows.Forms.ItemCheckEventArgs e)
		{
			// The item index is mapped to the selection index, skipping null layers.
			this.foilSelection.SetSelected(this.SelectionIndexOfItem(e.Index), e.NewValue == System.Windows.Forms.CheckState.Checked);
			this.FireFoilSelectionChanged(e);
		}

		/// <summary>
		/// Example: foils [a, null, b] show items [a, b]. For item 1, index 1 is passed over
		/// because ++shown runs only for non-null foils, so it maps to index 2. An item index with
		/// no match is returned unchanged.
		/// </summary>
		private int SelectionIndexOfItem(int itemIndex)
		{
			int shown = -1;
			for (int i = 0; i < this.foilSelection.Count; i++)
			{
				if (this.foilSelection.GetFoil(i) != null && ++shown == itemIndex)
				{
					return i;
				}
			}
			return itemIndex;
		}
	}
}
