/*
 * Shows and edits a room's area settings: how much of its area counts, its area type and which
 * boundary walls it includes, and also displays the room's DIN277 lower, upper and summed net
 * areas and its net volume, which the user cannot edit. OnInitDialogPage fills the two combo
 * boxes, reads these values from the room that owns the RoomAreaProperties data, and caches the
 * room's full WoFlV area. UpdateDialogData then moves values in both directions: with false it
 * copies the data into the controls, and with true it copies the controls back into the data. The
 * net contributed area is recomputed each time as the cached full area multiplied by the
 * contribution factor. The control fields stay null until PostInitialize runs InitializeComponent.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;

using Infragistics.Win;
using Infragistics.Win.Misc;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC.Model
{
	/// <summary>
	/// Summary description for RoomAreaPropertiesPage.
	/// </summary>
	public class RoomAreaPropertiesPage : CyUserDialogPage
	{
		/// <summary>
		/// The room's WoFlV area, read with the contribution factor forced to 1.0. It is set in
		/// OnInitDialogPage and multiplied by the chosen factor in UpdateDialogData; it stays 0 if
		/// no owning room was found.
		/// </summary>
		private double				fullArea;
		private UltraGroupBox		ugRoomAreaProps;
		private UltraGroupBox		ugAreaType;
		private ComboBox			cbCountForArea;
		private Label				lCountForArea;
		private RoomAreaTypeSelector	ccRoomAreaType;
		private NumericEditor		netContributedArea;
		private Label				lNetArea;
		private Label				lBoundsIncluding;
		private Label				lCountForArea2;
		private ComboBox			cbBounds;
		private Label				lLowerArea;
		private Label				lUpperArea;
		private Label				lDIN277NetAreaSum;
		private Label				lDin277SpitHeight;
		private NumericEditor		DIN277LowerArea;
		private NumericEditor		DIN277UpperArea;
		private NumericEditor		DIN277SumArea;
		private NumericEditor		DIN277Volume;
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// The chained constructor runs PostInitialize, which builds the controls.
		/// </summary>
		public RoomAreaPropertiesPage() : this(false)
		{
		}

		/// <summary>
		/// With true, the page is only sized and titled from resources and no controls are created,
		/// so PostInitialize must run later before the page can be shown or updated.
		/// </summary>
		public RoomAreaPropertiesPage(bool preInitialize)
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
				//  the Page like its Text and its preInitSize. Since this
				//  is the constructor to be called on a worker thread we
				//  have to create the page's preInitSzie and Text from the
				//  resourcestring
				//  
				ResourceManager rm = new ResourceManager(typeof(RoomAreaPropertiesPage));
				preInitSize = (Size)(rm.GetObject("$size"));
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

			// The subscriptions have to come after InitializeComponent, because the combo boxes
			// and the selector only exist from that point on.
			cbCountForArea.SelectedIndexChanged += new EventHandler(base.OnNonVisualParamChanged);
			ccRoomAreaType.EntryChanged += new EventHandler(base.OnNonVisualParamChanged);
			cbBounds.SelectedIndexChanged += new EventHandler(base.OnNonVisualParamChanged);
		}

		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			int index;

			// The lists are cleared first so that initializing the page again does not add the
			// entries twice. UpdateDialogData relies on this order, index 0 to 3 for
			// cbCountForArea and index 0 to 2 for cbBounds.
			cbCountForArea.Items.Clear();
			index	= cbCountForArea.Items.Add(ResourceHelper.GetString("$cbCountForArea.ALL"));
			index	= cbCountForArea.Items.Add(ResourceHelper.GetString("$cbCountForArea.75"));
			index	= cbCountForArea.Items.Add(ResourceHelper.GetString("$cbCountForArea.50"));
			index	= cbCountForArea.Items.Add(ResourceHelper.GetString("$cbCountForArea.NONE"));

			cbBounds.Items.Clear();
			index	= cbBounds.Items.Add(ResourceHelper.GetString("$cbBounds.NONE"));
			index	= cbBounds.Items.Add(ResourceHelper.GetString("$cbBounds.1/2WALLS"));
			index	= cbBounds.Items.Add(ResourceHelper.GetString("$cbBounds.ALL"));

			//  DIN277 split heights
			this.lDin277SpitHeight.Text = string.Format(ResourceHelper.GetString("$DIN277.SPLIT.HEIGHT"), 
				BRoom.SplitHeightDIN277.ToString("0.00", Application.CurrentCulture));

			// The upper-area label is formatted with the same split height as the split-height
			// label above it.
			this.lUpperArea.Text = string.Format(ResourceHelper.GetString("$LABELDATA.ROOM.ContributedArea"), 
				BRoom.SplitHeightDIN277.ToString("0.00", Application.CurrentCulture));

			// If Data is not a RoomAreaProperties, or it has no BRoom parent, the DIN277 editors
			// keep their designer value of 1 and fullArea keeps its earlier value.
			RoomAreaProperties props = Data as RoomAreaProperties;
			BRoom room = null;

			if (props != null)
			{
				room = props.Parent as BRoom;
			}

			if (room != null)
			{
				DIN277LowerArea.Value	= room.GetArea(BRoom.AreaType.Din277NetAreaLower);
				DIN277UpperArea.Value	= room.GetArea(BRoom.AreaType.Din277NetAreaUpper);
				DIN277SumArea.Value	= room.GetArea(BRoom.AreaType.Din277NetAreaSum);
				DIN277Volume.Value	= room.GetVolume(BRoom.VolumeType.Din277NetVolume);
			}


			if (room != null)
			{
				// The factor is set to 1.0 only while the area is read and is then restored, so
				// the cached value is the whole area. For example, with a saved factor of .5 and a
				// whole area of 20, fullArea becomes 20 and the factor goes back to .5.
				double savedContFac = room.AreaProps.ContributionFactor;
				room.AreaProps.ContributionFactor = 1.0;
				fullArea = room.GetArea(BRoom.AreaType.WoFlVArea);
				room.AreaProps.ContributionFactor = savedContFac;
			}

			// The base call comes last, once the combo items and fullArea are already in place.
			base.OnInitDialogPage (sender, e);
		}

		/// <summary>
		/// Returns None when the method is entered again while it is running; setting SelectedIndex
		/// here raises SelectedIndexChanged, which is wired to OnNonVisualParamChanged. Returns
		/// NoData when Data is not a RoomAreaProperties.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			//  avoid entering this method recursively by evaluating the property changing event
			if(updatingDialogData)
				return UpdateDialogDataResult.None;

			RoomAreaProperties props = Data as RoomAreaProperties;
			if(props == null)
				return UpdateDialogDataResult.NoData;

			updatingDialogData = true;

			UpdateDialogDataResult result;

			// The factor is matched exactly: 0 gives index 3, .25 gives index 2, .5 gives index 1,
			// and any other value, .75 included, gives index 0.
			if(updateDialogData == false)
			{
				//  set dialog controls
				if(props.ContributionFactor == 0)
					cbCountForArea.SelectedIndex = 3;
				else if(props.ContributionFactor == .25)
					cbCountForArea.SelectedIndex = 2;
				else if(props.ContributionFactor == .5)
					cbCountForArea.SelectedIndex = 1;
				else
					cbCountForArea.SelectedIndex = 0;

				netContributedArea.Value = fullArea * props.ContributionFactor;
				ccRoomAreaType.Entry = props.AreaTypeEntry;
				// The numeric value of Bounds is used directly as the combo index, so the order of
				// the BoundaryType values has to match the three entries added in
				// OnInitDialogPage.
				cbBounds.SelectedIndex = (int)props.Bounds;

				result	= UpdateDialogDataResult.ControlContentChanged;
			}
			else
			{
				//  update data
				if(cbCountForArea.SelectedIndex == 3)
					props.ContributionFactor = 0;
				else if(cbCountForArea.SelectedIndex == 2)
					props.ContributionFactor = .25;
				else if(cbCountForArea.SelectedIndex == 1)
					props.ContributionFactor = .5;
				else
					props.ContributionFactor = 1;

				// The contributed area is recomputed right after the factor is written back, so
				// the editor, which the user cannot change, shows the new choice. For example,
				// index 2 with fullArea 40 gives .25 × 40 = 10.
				netContributedArea.Value = fullArea * props.ContributionFactor;
				props.AreaTypeEntry = ccRoomAreaType.Entry;
				// This is the reverse of the index mapping used when the controls are set, so the
				// item order and the enum order must stay aligned.
				props.Bounds = (RoomAreaProperties.BoundaryType)cbBounds.SelectedIndex;

				result	= UpdateDialogDataResult.Success;
			}				

			updatingDialogData = false;
			return result;
		}

#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify your code here.
		/// The contents of this method may be modified.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RoomAreaPropertiesPage));
			this.ugRoomAreaProps = new Infragistics.Win.Misc.UltraGroupBox();
			this.netContributedArea = new Brivelin.CyGUI.Controls.NumericEditor();
			this.lNetArea = new System.Windows.Forms.Label();
			this.cbCountForArea = new System.Windows.Forms.ComboBox();
			this.lCountForArea = new System.Windows.Forms.Label();
			this.ugAreaType = new Infragistics.Win.Misc.UltraGroupBox();
			this.DIN277Volume = new Brivelin.CyGUI.Controls.NumericEditor();
			this.DIN277SumArea = new Brivelin.CyGUI.Controls.NumericEditor();
			this.DIN277LowerArea = new Brivelin.CyGUI.Controls.NumericEditor();
			this.lDIN277NetAreaSum = new System.Windows.Forms.Label();
			this.lLowerArea = new System.Windows.Forms.Label();
			this.lUpperArea = new System.Windows.Forms.Label();
			this.lDin277SpitHeight = new System.Windows.Forms.Label();
			this.DIN277UpperArea = new Brivelin.CyGUI.Controls.NumericEditor();
			this.lBoundsIncluding = new System.Windows.Forms.Label();
			this.lCountForArea2 = new System.Windows.Forms.Label();
			this.cbBounds = new System.Windows.Forms.ComboBox();
			this.ccRoomAreaType = new Brivelin.CyAEC.Model.RoomAreaTypeSelector();
			((System.ComponentModel.ISupportInitialize)(this.ugRoomAreaProps)).BeginInit();
			this.ugRoomAreaProps.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.netContributedArea)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ugAreaType)).BeginInit();
			this.ugAreaType.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.DIN277Volume)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.DIN277SumArea)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.DIN277LowerArea)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.DIN277UpperArea)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ccRoomAreaType)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// ugRoomAreaProps
			// 
			this.ugRoomAreaProps.Controls.Add(this.netContributedArea);
			this.ugRoomAreaProps.Controls.Add(this.lNetArea);
			this.ugRoomAreaProps.Controls.Add(this.cbCountForArea);
			this.ugRoomAreaProps.Controls.Add(this.lCountForArea);
			resources.ApplyResources(this.ugRoomAreaProps, "ugRoomAreaProps");
			this.ugRoomAreaProps.Name = "ugRoomAreaProps";
			// 
			// netContributedArea
			// 
			this.netContributedArea.BackColor = System.Drawing.Color.Transparent;
			this.netContributedArea.Editable = false;
			resources.ApplyResources(this.netContributedArea, "netContributedArea");
			this.netContributedArea.MaxValue = 100000;
			this.netContributedArea.Name = "netContributedArea";
			this.netContributedArea.Value = 1;
			this.netContributedArea.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Area;
			// 
			// lNetArea
			// 
			resources.ApplyResources(this.lNetArea, "lNetArea");
			this.lNetArea.Name = "lNetArea";
			// 
			// cbCountForArea
			// 
			this.cbCountForArea.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			resources.ApplyResources(this.cbCountForArea, "cbCountForArea");
			this.cbCountForArea.Name = "cbCountForArea";
			// 
			// lCountForArea
			// 
			resources.ApplyResources(this.lCountForArea, "lCountForArea");
			this.lCountForArea.Name = "lCountForArea";
			// 
			// ugAreaType
			// 
			this.ugAreaType.Controls.Add(this.DIN277Volume);
			this.ugAreaType.Controls.Add(this.DIN277SumArea);
			this.ugAreaType.Controls.Add(this.DIN277LowerArea);
			this.ugAreaType.Controls.Add(this.lDIN277NetAreaSum);
			this.ugAreaType.Controls.Add(this.lLowerArea);
			this.ugAreaType.Controls.Add(this.lUpperArea);
			this.ugAreaType.Controls.Add(this.lDin277SpitHeight);
			this.ugAreaType.Controls.Add(this.DIN277UpperArea);
			this.ugAreaType.Controls.Add(this.lBoundsIncluding);
			this.ugAreaType.Controls.Add(this.lCountForArea2);
			this.ugAreaType.Controls.Add(this.cbBounds);
			this.ugAreaType.Controls.Add(this.ccRoomAreaType);
			resources.ApplyResources(this.ugAreaType, "ugAreaType");
			this.ugAreaType.Name = "ugAreaType";
			// 
			// DIN277Volume
			// 
			this.DIN277Volume.BackColor = System.Drawing.Color.Transparent;
			this.DIN277Volume.Editable = false;
			resources.ApplyResources(this.DIN277Volume, "DIN277Volume");
			this.DIN277Volume.MaxValue = 100000;
			this.DIN277Volume.Name = "DIN277Volume";
			this.DIN277Volume.Value = 1;
			this.DIN277Volume.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Volume;
			// 
			// DIN277SumArea
			// 
			this.DIN277SumArea.BackColor = System.Drawing.Color.Transparent;
			this.DIN277SumArea.Editable = false;
			resources.ApplyResources(this.DIN277SumArea, "DIN277SumArea");
			this.DIN277SumArea.MaxValue = 100000;
			this.DIN277SumArea.Name = "DIN277SumArea";
			this.DIN277SumArea.Value = 1;
			this.DIN277SumArea.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Area;
			// 
			// DIN277LowerArea
			// 
			this.DIN277LowerArea.BackColor = System.Drawing.Color.Transparent;
			this.DIN277LowerArea.Editable = false;
			resources.ApplyResources(this.DIN277LowerArea, "DIN277LowerArea");
			this.DIN277LowerArea.MaxValue = 100000;
			this.DIN277LowerArea.Name = "DIN277LowerArea";
			this.DIN277LowerArea.Value = 1;
			this.DIN277LowerArea.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Area;
			// 
			// lDIN277NetAreaSum
			// 
			resources.ApplyResources(this.lDIN277NetAreaSum, "lDIN277NetAreaSum");
			this.lDIN277NetAreaSum.Name = "lDIN277NetAreaSum";
			// 
			// lLowerArea
			// 
			resources.ApplyResources(this.lLowerArea, "lLowerArea");
			this.lLowerArea.Name = "lLowerArea";
			// 
			// lUpperArea
			// 
			resources.ApplyResources(this.lUpperArea, "lUpperArea");
			this.lUpperArea.Name = "lUpperArea";
			// 
			// lDin277SpitHeight
			// 
			resources.ApplyResources(this.lDin277SpitHeight, "lDin277SpitHeight");
			this.lDin277SpitHeight.Name = "lDin277SpitHeight";
			// 
			// DIN277UpperArea
			// 
			this.DIN277UpperArea.BackColor = System.Drawing.Color.Transparent;
			this.DIN277UpperArea.Editable = false;
			resources.ApplyResources(this.DIN277UpperArea, "DIN277UpperArea");
			this.DIN277UpperArea.MaxValue = 100000;
			this.DIN277UpperArea.Name = "DIN277UpperArea";
			this.DIN277UpperArea.Value = 1;
			this.DIN277UpperArea.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Area;
			// 
			// lBoundsIncluding
			// 
			resources.ApplyResources(this.lBoundsIncluding, "lBoundsIncluding");
			this.lBoundsIncluding.Name = "lBoundsIncluding";
			// 
			// lCountForArea2
			// 
			resources.ApplyResources(this.lCountForArea2, "lCountForArea2");
			this.lCountForArea2.Name = "lCountForArea2";
			// 
			// cbBounds
			// 
			this.cbBounds.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbBounds.DropDownWidth = 380;
			resources.ApplyResources(this.cbBounds, "cbBounds");
			this.cbBounds.Name = "cbBounds";
			// 
			// ccRoomAreaType
			// 
			resources.ApplyResources(this.ccRoomAreaType, "ccRoomAreaType");
			this.ccRoomAreaType.Name = "ccRoomAreaType";
			// 
			// RoomAreaPropertiesPage
			// 
			this.Controls.Add(this.ugAreaType);
			this.Controls.Add(this.ugRoomAreaProps);
			this.Name = "RoomAreaPropertiesPage";
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this.ugRoomAreaProps)).EndInit();
			this.ugRoomAreaProps.ResumeLayout(false);
			this.ugRoomAreaProps.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.netContributedArea)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ugAreaType)).EndInit();
			this.ugAreaType.ResumeLayout(false);
			this.ugAreaType.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.DIN277Volume)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.DIN277SumArea)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.DIN277LowerArea)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.DIN277UpperArea)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ccRoomAreaType)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}
#endregion
	}
}
