/*
 * Edits a RoomLabelProperties as one row for each RoomLabelFlags member. Each row has a checkbox
 * for the flag and an editable combo box for that flag's prefix. UpdateDialogData with false
 * rebuilds the rows from the data through CreateItems, and with true reads every row back by its
 * index. This works because row i, flag i in Enum.GetValues order and prefix i all refer to the
 * same label. RoomLabelProperties.AddDialogPages creates this page with preInitialize set to true,
 * so the list view exists only after PostInitialize.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;

using Infragistics.Win;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Controls.ControlListView;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC.Model
{
	/// <summary>
	/// Summary description for RoomLabelPropertiesPage.
	/// </summary>
	public class RoomLabelPropertiesPage : CyUserDialogPage
	{
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Its rows are kept in enum order and never reordered, so a row's index is also the
		/// position of its flag and of its prefix.
		/// </summary>
		ControlListView clvLabelsToAddToText;

		public RoomLabelPropertiesPage() : this(false)
		{
		}

		public RoomLabelPropertiesPage(bool preInitialize)
		{
			if(preInitialize)
			{
				//  this method will be called from a different
				//  thread than the one that creates the UI, so
				//  we can't call InitializeComponent() here
				//  
				preInitialized = true;

				//  
				//  InitializeComponent removes some vital settings form
				//  the Page like its Text and its preInitSzie. Since this
				//  is the constructor to be called on a worker thread we
				//  have to create the page's preInitSzie and Text from the
				//  resourcestring
				//  
				ResourceManager rm = new ResourceManager(typeof(RoomLabelPropertiesPage));
				preInitSize = (Size)rm.GetObject("$size");
				preInitText = rm.GetString("$this.Text");
			}
			else
			{
				//  this is the main/UI thread, we can initialize
				//  all of our UI controls by calling PostInitialize()
				//  
				PostInitialize();
			}

		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}

			base.Dispose( disposing );
		}

		public override void PostInitialize()
		{
			base.PostInitialize ();

			InitializeComponent();
		}

		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			//  avoid entering this method recursively by evaluating the property changing event
			if(updatingDialogData)
				return UpdateDialogDataResult.None;

			RoomLabelProperties props = Data as RoomLabelProperties;
			if(props == null)
				return UpdateDialogDataResult.NoData;

			updatingDialogData = true;

			UpdateDialogDataResult result;

			if(updateDialogData == false)
			{
				//  set dialog controls
				clvLabelsToAddToText.Items.Clear();
				CreateItems(props);
				result	= UpdateDialogDataResult.ControlContentChanged;
			}
			else
			{
				//  update data
				Array values = Enum.GetValues(typeof(RoomLabelProperties.RoomLabelFlags));
				for (int i = 0; i < values.Length; i++)
				{
					CLVItem item = clvLabelsToAddToText.Items[i];

					if (item == null)
						continue;

					// The flags are read again on each pass and stored right back, so the change
					// from each row adds to those of the rows before it.
					int flags = (int)props.RoomLabels;

					if (item.SubItems[0].Checked)
						FlagSet.SetFlag(ref flags, (int)values.GetValue(i));
					else
						FlagSet.RemoveFlag(ref flags, (int)values.GetValue(i));

					props.RoomLabels = (RoomLabelProperties.RoomLabelFlags)flags;

					// The prefix is taken from the combo box Text, so a typed value is stored the
					// same way as a chosen suggestion.
					if (item.SubItems[1].Control is ComboBox)
					{
						props.SetLabelPrefix(i, ((ComboBox)item.SubItems[1].Control).Text);
					}
				}
				result	= UpdateDialogDataResult.Success;
			}

			updatingDialogData = false;
			return result;
		}

		#region Event Handlers

		/// <summary>
		/// A checkbox change in a row is passed on as a page change.
		/// </summary>
		void OnControlItemChanged(object sender, Brivelin.CyGUI.Controls.ControlListView.ChangedEventArgs e)
		{
			OnDialogPageChanged(sender, e);
		}

		#endregion

		#region Internals
		/// <summary>
		/// Builds one row per flag. The checkbox is set only when that flag's bit is present, and
		/// its label comes from the resource "$ROOMLABEL." plus the flag name, for example
		/// "$ROOMLABEL.FloorArea". The second cell is a DropDown combo box, so free text is
		/// allowed.
		/// </summary>
		void CreateItems(RoomLabelProperties props)
		{
			Array values = Enum.GetValues(typeof(RoomLabelProperties.RoomLabelFlags));

			for (int i = 0; i < values.Length; i++)
			{
				RoomLabelProperties.RoomLabelFlags flag = (RoomLabelProperties.RoomLabelFlags)values.GetValue(i);
				CLVItem item = new CLVItem(clvLabelsToAddToText);

				CLVSubItem itemLabel = new CLVSubItem();
				itemLabel.Checked = FlagSet.AllFlagsSet(props.RoomLabels, flag);
				itemLabel.Text = ResourceHelper.GetString(string.Format("$ROOMLABEL.{0}", flag));
				itemLabel.ChangedEvent += new ChangedEventHandler(this.OnControlItemChanged);
				item.SubItems.Add(itemLabel);

				CLVSubItem itemPrefix = new CLVSubItem();
				ComboBox prefixEdit = new ComboBox();
				prefixEdit.DropDownStyle = ComboBoxStyle.DropDown;

				// The area flags, the outline flag and the two volume flags each get two suggested
				// prefixes; every other flag gets an empty list.
				switch (flag)
				{
					case RoomLabelProperties.RoomLabelFlags.FloorArea:
					case RoomLabelProperties.RoomLabelFlags.Din277NetAreaLower:
					case RoomLabelProperties.RoomLabelFlags.Din277NetAreaUpper:
					case RoomLabelProperties.RoomLabelFlags.Din277NetAreaSum:
					case RoomLabelProperties.RoomLabelFlags.WoFlVArea:
						int index;
						index = prefixEdit.Items.Add(ResourceHelper.GetString("$ROOMLABEL.PREFIXAREA"));
						index = prefixEdit.Items.Add(ResourceHelper.GetString("$ROOMLABEL.PREFIXNET"));
						break;
					case RoomLabelProperties.RoomLabelFlags.FloorOutline:
						index = prefixEdit.Items.Add(ResourceHelper.GetString("$ROOMLABEL.PREFIXPOLY"));
						index = prefixEdit.Items.Add(ResourceHelper.GetString("$ROOMLABEL.PREFIXCONT"));
						break;
					case RoomLabelProperties.RoomLabelFlags.ContourVolume:
					case RoomLabelProperties.RoomLabelFlags.Din277NetVolume:
						index = prefixEdit.Items.Add(ResourceHelper.GetString("$ROOMLABEL.PREFIXCOMB"));
						index = prefixEdit.Items.Add(ResourceHelper.GetString("$ROOMLABEL.PREFIXBS"));
						break;
				}

				// The prefix for position i is empty when the stored list is shorter than the
				// number of flags.
				prefixEdit.Text = props.GetLabelPrefix(i);
				// Typing reports the page as changing, and leaving the box reports that it may
				// have changed.
				prefixEdit.Leave += new EventHandler(this.OnDialogPageMayChanged);
				prefixEdit.TextChanged += new EventHandler(this.OnDialogPageChanging);

				itemPrefix.Control = prefixEdit;
				item.SubItems.Add(itemPrefix);


				// Rows are appended in enum order, which keeps the index alignment that
				// UpdateDialogData relies on.
				clvLabelsToAddToText.Items.Add(item);
			}
		}
#endregion
		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify your code here.
		/// The contents of this method may be modified.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			CLVColumn clvColumnLabel = new CLVColumn();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RoomLabelPropertiesPage));
			CLVColumn clvColumnPrefix = new CLVColumn();
			this.clvLabelsToAddToText = new Brivelin.CyGUI.Controls.ControlListView.ControlListView();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// clvLabelsToAddToText
			// 
			this.clvLabelsToAddToText.BackColor = System.Drawing.SystemColors.ControlLightLight;
			clvColumnLabel.CheckBoxes = true;
			clvColumnLabel.Name = "column_labelText";
			resources.ApplyResources(clvColumnLabel, "clvColumnLabel");
			clvColumnLabel.Width = 200;
			clvColumnPrefix.Name = "column_labelPrefix";
			resources.ApplyResources(clvColumnPrefix, "clvColumnPrefix");
			clvColumnPrefix.Width = 140;
			this.clvLabelsToAddToText.Columns.AddRange(new Brivelin.CyGUI.Controls.ControlListView.CLVColumn[] {
																												   clvColumnLabel,
																												   clvColumnPrefix});
			this.clvLabelsToAddToText.ItemHeight = 17;
			resources.ApplyResources(this.clvLabelsToAddToText, "clvLabelsToAddToText");
			this.clvLabelsToAddToText.Name = "clvLabelsToAddToText";
			// 
			// RoomLabelPropertiesPage
			// 
			this.Controls.Add(this.clvLabelsToAddToText);
			this.Name = "RoomLabelPropertiesPage";
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}
#endregion
	}
}
