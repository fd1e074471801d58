using System;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyAEC.Elements;
using System.Drawing;

namespace Brivelin.CyAEC.Model
{
	/// <summary>
	/// A tabbed page for properties of a story.
	/// </summary>
	public partial class StoryPropertiesPage : CyUserDialogPage
	{
		#region class members

		private UltraGroupBox groupBoxStory;
		private UltraTextEditor UltraTextEditor_Name;
		private Label labelName;
		private UltraGroupBox groupBoxPresets;
		private NumericEditor rpStdFloorThickness;
		private NumericEditor rpStdCeilingThickness;
		private Label labelCeilingThickness;
		private Label labelFloorThickness;
		private Label labelHeight;
		private NumericEditor rHeight;
		private Label labelLevel;
		private NumericEditor rLevel;
		private Label labelPanelThickness;
		private NumericEditor rpStdPanelPressure;
		private CheckBox rpCloneCeiling;
		private PictureBox pictureBoxStory;
		private Label labelSketch1;
		private Label labelSketch2;
		private Label labelSketch3;
		private Label labelHeadroom;
		private Label labelClearHeight;
		private NumericEditor rHeadroom;
		private NumericEditor rClearHeight;

		/// <summary>
		/// Holds the top of the story, if the new story is placed below.
		/// </summary>
		private double cachedLevelAboveBelow;

		/// <summary>
		/// Holds the placement of the new story.
		/// </summary>
		private StoryPlacement placement;

		private System.ComponentModel.IContainer components;

		#endregion class members
		#region constructors

		/// <summary>
		/// Constructs an instance of the <see cref="StoryPropertiesPage"/> with 
		/// the default pre-initialization off.
		/// </summary>
		public StoryPropertiesPage() : this(false)
		{
		}
			
		/// <summary>
		/// Constructs an instance of the <see cref="StoryPropertiesPage"/>.
		/// </summary>
		/// <param name="preInitialize">Indicates, if the layout controls should be pre-initialized or not.</param>
		/// <remarks><para>
		/// 	If <paramref name="preInitialize"/> is <see langword="true"/>, 
		/// 	the layout of the dialog box is pre-initialized, which provides faster 
		/// 	loading of complex dialogs.
		/// </para><para>
		/// 	<b>Note</b>: If <paramref name="preInitialize"/> is <see langword="true"/>, 
		/// 	the initializations provided by the constructor are not done. Therefore e.g. 
		/// 	the first page of a dialog has to make sure by himself, that the controls 
		/// 	like <see cref="Brivelin.CyGUI.Base.CyDialogConfig.ImageList"/> or 
		/// 	<see cref="Brivelin.CyGUI.Base.CyDialogConfig.HelpProvider"/> are set up properly.
		/// </para></remarks>
		public StoryPropertiesPage(bool preInitialize)
		{
			// Pre-initialization skips InitializeComponent, so every control field stays null on
			// that path and only the cached size and text from the resources are set.
			if (preInitialize)
			{
				this.preInitialized = true;
				System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(StoryPropertiesPage));
				this.preInitSize = (System.Drawing.Size)(resources.GetObject("$this.Size"));
				this.preInitText = resources.GetString("$this.Text");
			}
			else
			{
				InitializeControls();
			}
			// This null check is needed because the pre-initialized path never creates the check
			// box.
			if (this.rpCloneCeiling != null)
			{
				this.rpCloneCeiling.Enabled = true;
			}
		}
		#endregion constructors
		#region dispose

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( this.components != null )
				{
					this.components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion dispose
		#region methods

		#region OnInitDialogPage method
		/// <summary>
		/// Handles the InitDialogPage event. Initially transfers data 
		/// from the <see cref="Brivelin.CyGUI.Base.CyDialogPage.Data"/> to the controls.
		/// </summary>
		/// <param name="sender">The object, which has sent this event.</param>
		/// <param name="e">The <see cref="Brivelin.CyGUI.Base.CyInitDialogEventArgs"/> that contains the event data.</param>
		/// <remarks><para>
		/// 	This event handler is called when the dialog box is loaded and
		/// 	the data should be displayed.
		/// </para><para>
		/// 	Use the <see cref="Brivelin.CyGUI.Base.CyDialogPage.Data"/> 
		/// 	to get the <see cref="Brivelin.CyGUI.Base.CyDialogData"/>, 
		/// 	with which the page is called to initialize, and cast it to 
		/// 	the according type. Set properties of the controls to display 
		/// 	the appropriate data. Even if <paramref name="e"/>.DefaultValue 
		/// 	is <see langword="true"/>, there still should not be defaults 
		/// 	set for <c>CheckBox</c>es.
		/// </para></remarks>
		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			// The transfer settings, if any, are the second entry of DialogDataObjects. Without
			// them the placement stays None and the page edits an existing story.
			StoryTransferProperties storyTransferPropsTemp = null;

			if (this.Data.DialogDataObjects != null)
			{
				if (this.Data.DialogDataObjects.Count > 1)
				{
					storyTransferPropsTemp = this.Data.DialogDataObjects[1] as StoryTransferProperties;
				}
			}
			if (storyTransferPropsTemp != null)
			{
				this.placement = storyTransferPropsTemp.Above ? StoryPlacement.Above : StoryPlacement.Below;
			}

			// When the new story goes below, its top stays fixed at the old story's level plus its
			// height. For example, level 3.0 and height 2.8 give 5.8.
			StoryProperties storyprops = this.Data as StoryProperties;
			if (storyprops != null && this.placement == StoryPlacement.Below) // refer to the top of the story instead of its level
			{
				this.cachedLevelAboveBelow = storyprops.Level + storyprops.Height;
			}

			// disable level editing if not 1st story:
			this.rLevel.Editable = this.placement == StoryPlacement.None;
			
			// The base handler is called last because it fills the controls, which needs the
			// placement and the cached top to be set already.
			base.OnInitDialogPage (sender, e);
		}
		#endregion OnInitDialogPage method
		#region UpdateDialogData method
		/// <summary>
		/// Updates the <see cref="CyDialogPage.Data"/> from the data of the dialog page's controls.
		/// </summary>
		/// <param name="updateDialogData">Indicates if the <see cref="CyDialogPage.DialogData"/> 
		/// should be updated from the data of the dialog page's controls or if controls 
		/// should be updated from the <see cref="CyDialogPage.DialogData"/>.</param>
		/// <returns>The value can be a value of the enumeration <see cref="UpdateDialogDataResult"/> 
		/// and specifies, what has been done with this method. (e.g. If the <see cref="CyDialogPage.DialogData"/> 
		/// data contain errors, and therefore could not be applied to the controls.)</returns>
		/// <remarks>Read data from the controls and apply it to <see cref="CyDialogPage.DialogData"/>
		/// if <paramref name="updateDialogData"/> is <see langword="true"/>. Otherwise get the data 
		/// from <see cref="CyDialogPage.DialogData"/> and apply it to the controls. Perform the 
		/// transfer always in both directions one after the other.</remarks>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// Setting control values here can raise change events that call back into this method.
			// The flag stops that recursion.
			if (updatingDialogData)
			{
				return UpdateDialogDataResult.None;
			}

			StoryProperties dialogData = this.Data as StoryProperties;
			if (dialogData == null)
			{
				return UpdateDialogDataResult.Error;
			}

			BaseCeiling baseCeiling = null;
			// The ceiling is looked up on the parent story. A story without a BStory parent falls
			// back to the preset thickness.
			BStory parentStory = dialogData.Parent as BStory;
			if (parentStory != null)
			{
				baseCeiling = parentStory.GetCeiling();
			}
			
			updatingDialogData = true;
			UpdateDialogDataResult result;
			// Data flows from the properties to the controls.
			if (!updateDialogData) // from props to UI elems
			{
				// update the controls with the data:
				this.UltraTextEditor_Name.Text = dialogData.ObjectName;
				this.rLevel.Value					= dialogData.Level;
				this.rHeight.Value					= dialogData.Height;
				// Clear height and story height are derived values shown in read-only editors.
				// They are displayed but never written back.
				this.rClearHeight.Value				= dialogData.ClearHeight;
				this.rHeadroom.Value				= dialogData.StoryHeight;
				this.rpCloneCeiling.Checked			= dialogData.AutomaticCeiling;
				this.rpStdFloorThickness.Value		= dialogData.FloorHeightPreset;

				if (baseCeiling != null)
				{
					// An existing ceiling takes precedence over the stored preset, so the page
					// shows the thickness actually built.
					this.rpStdCeilingThickness.Value = baseCeiling.Thickness; // read the thickness of the existing ceiling
				}
				else
				{
					this.rpStdCeilingThickness.Value = dialogData.CeilingHeightPreset; // no ceiling: use the preset
				}

				this.rpStdPanelPressure.Value		= dialogData.PanelingThicknessPreset;
				result = UpdateDialogDataResult.UpdateOk;
			}
			else
			{
				// read the data from the controls:
				dialogData.ObjectName				= this.UltraTextEditor_Name.Text;
				dialogData.Level					= this.rLevel.Value;
				dialogData.Height					= this.rHeight.Value;
				dialogData.AutomaticCeiling			= this.rpCloneCeiling.Checked;
				dialogData.FloorHeightPreset		= this.rpStdFloorThickness.Value;
				dialogData.CeilingHeightPreset		= this.rpStdCeilingThickness.Value;
				dialogData.PanelingThicknessPreset	= this.rpStdPanelPressure.Value;

				// update dependent values:
				this.rClearHeight.Value				= dialogData.ClearHeight;
				this.rHeadroom.Value				= dialogData.StoryHeight;
				// For a story placed below, the top stays fixed and the level moves with the
				// height. With a cached top of 5.8 and a new height of 3.0, the level becomes 2.8.
				// The level typed into the control is overwritten.
				if (this.placement == StoryPlacement.Below)
				{
					dialogData.Level = cachedLevelAboveBelow - dialogData.Height;
					this.rLevel.Value	= dialogData.Level;
				}
				result = UpdateDialogDataResult.UpdateProperties;
			}
			// The flag is reset on both paths before returning, so later updates are not blocked.
			updatingDialogData = false;
			return result;
		}
		#endregion UpdateDialogData method
		#endregion methods

		#region Windows Forms Designer generated code

		/// <summary>
		/// Designer layout. The 1D values are placeholders that UpdateDialogData overwrites with
		/// the story data.
		/// </summary>
		private void InitializeControls()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StoryPropertiesPage));
			this.groupBoxStory = new Infragistics.Win.Misc.UltraGroupBox();
			this.labelHeadroom = new System.Windows.Forms.Label();
			this.labelClearHeight = new System.Windows.Forms.Label();
			this.rHeadroom = new Brivelin.CyGUI.Controls.NumericEditor();
			this.rClearHeight = new Brivelin.CyGUI.Controls.NumericEditor();
			this.rpCloneCeiling = new System.Windows.Forms.CheckBox();
			this.labelLevel = new System.Windows.Forms.Label();
			this.rLevel = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelHeight = new System.Windows.Forms.Label();
			this.rHeight = new Brivelin.CyGUI.Controls.NumericEditor();
			this.UltraTextEditor_Name = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.labelName = new System.Windows.Forms.Label();
			this.groupBoxPresets = new Infragistics.Win.Misc.UltraGroupBox();
			this.labelPanelThickness = new System.Windows.Forms.Label();
			this.rpStdPanelPressure = new Brivelin.CyGUI.Controls.NumericEditor();
			this.rpStdFloorThickness = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelFloorThickness = new System.Windows.Forms.Label();
			this.rpStdCeilingThickness = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelCeilingThickness = new System.Windows.Forms.Label();
			this.pictureBoxStory = new System.Windows.Forms.PictureBox();
			this.labelSketch1 = new System.Windows.Forms.Label();
			this.labelSketch2 = new System.Windows.Forms.Label();
			this.labelSketch3 = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.groupBoxStory)).BeginInit();
			this.groupBoxStory.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.rHeadroom)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.rClearHeight)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.rLevel)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.rHeight)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.UltraTextEditor_Name)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.groupBoxPresets)).BeginInit();
			this.groupBoxPresets.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.rpStdPanelPressure)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.rpStdFloorThickness)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.rpStdCeilingThickness)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxStory)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBoxStory
			// 
			this.groupBoxStory.Controls.Add(this.labelHeadroom);
			this.groupBoxStory.Controls.Add(this.labelClearHeight);
			this.groupBoxStory.Controls.Add(this.rHeadroom);
			this.groupBoxStory.Controls.Add(this.rClearHeight);
			this.groupBoxStory.Controls.Add(this.rpCloneCeiling);
			this.groupBoxStory.Controls.Add(this.labelLevel);
			this.groupBoxStory.Controls.Add(this.rLevel);
			this.groupBoxStory.Controls.Add(this.labelHeight);
			this.groupBoxStory.Controls.Add(this.rHeight);
			this.groupBoxStory.Controls.Add(this.UltraTextEditor_Name);
			this.groupBoxStory.Controls.Add(this.labelName);
			resources.ApplyResources(this.groupBoxStory, "groupBoxStory");
			this.groupBoxStory.Name = "groupBoxStory";
			// 
			// labelHeadroom
			// 
			resources.ApplyResources(this.labelHeadroom, "labelHeadroom");
			this.labelHeadroom.Name = "labelHeadroom";
			// 
			// labelClearHeight
			// 
			resources.ApplyResources(this.labelClearHeight, "labelClearHeight");
			this.labelClearHeight.Name = "labelClearHeight";
			// 
			// rHeadroom
			// 
			this.rHeadroom.BackColor = System.Drawing.Color.Transparent;
			// Headroom and clear height are computed from the other values, so they are not
			// editable.
			this.rHeadroom.Editable = false;
			resources.ApplyResources(this.rHeadroom, "rHeadroom");
			this.rHeadroom.Name = "rHeadroom";
			this.rHeadroom.Value = 1D;
			this.rHeadroom.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			// 
			// rClearHeight
			// 
			this.rClearHeight.BackColor = System.Drawing.Color.Transparent;
			this.rClearHeight.Editable = false;
			resources.ApplyResources(this.rClearHeight, "rClearHeight");
			this.rClearHeight.Name = "rClearHeight";
			this.rClearHeight.Value = 1D;
			this.rClearHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			// 
			// rpCloneCeiling
			// 
			resources.ApplyResources(this.rpCloneCeiling, "rpCloneCeiling");
			this.rpCloneCeiling.Name = "rpCloneCeiling";
			this.rpCloneCeiling.UseVisualStyleBackColor = true;
			// 
			// labelLevel
			// 
			resources.ApplyResources(this.labelLevel, "labelLevel");
			this.labelLevel.Name = "labelLevel";
			// 
			// rLevel
			// 
			this.rLevel.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rLevel, "rLevel");
			// A lower bound of -100 allows levels below zero.
			this.rLevel.MinValue = -100D;
			this.rLevel.Name = "rLevel";
			this.rLevel.Value = 1D;
			this.rLevel.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			// 
			// labelHeight
			// 
			resources.ApplyResources(this.labelHeight, "labelHeight");
			this.labelHeight.Name = "labelHeight";
			// 
			// rHeight
			// 
			this.rHeight.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rHeight, "rHeight");
			this.rHeight.Name = "rHeight";
			this.rHeight.Value = 1D;
			this.rHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			// 
			// UltraTextEditor_Name
			// 
			resources.ApplyResources(this.UltraTextEditor_Name, "UltraTextEditor_Name");
			this.UltraTextEditor_Name.Name = "UltraTextEditor_Name";
			// 
			// labelName
			// 
			resources.ApplyResources(this.labelName, "labelName");
			this.labelName.Name = "labelName";
			// 
			// groupBoxPresets
			// 
			this.groupBoxPresets.Controls.Add(this.labelPanelThickness);
			this.groupBoxPresets.Controls.Add(this.rpStdPanelPressure);
			this.groupBoxPresets.Controls.Add(this.rpStdFloorThickness);
			this.groupBoxPresets.Controls.Add(this.labelFloorThickness);
			this.groupBoxPresets.Controls.Add(this.rpStdCeilingThickness);
			this.groupBoxPresets.Controls.Add(this.labelCeilingThickness);
			resources.ApplyResources(this.groupBoxPresets, "groupBoxPresets");
			this.groupBoxPresets.Name = "groupBoxPresets";
			// 
			// labelPanelThickness
			// 
			resources.ApplyResources(this.labelPanelThickness, "labelPanelThickness");
			this.labelPanelThickness.Name = "labelPanelThickness";
			// 
			// rpStdPanelPressure
			// 
			this.rpStdPanelPressure.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rpStdPanelPressure, "rpStdPanelPressure");
			this.rpStdPanelPressure.Name = "rpStdPanelPressure";
			this.rpStdPanelPressure.Value = 1D;
			this.rpStdPanelPressure.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			// 
			// rpStdFloorThickness
			// 
			this.rpStdFloorThickness.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rpStdFloorThickness, "rpStdFloorThickness");
			this.rpStdFloorThickness.Name = "rpStdFloorThickness";
			this.rpStdFloorThickness.Value = 1D;
			this.rpStdFloorThickness.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			// 
			// labelFloorThickness
			// 
			resources.ApplyResources(this.labelFloorThickness, "labelFloorThickness");
			this.labelFloorThickness.Name = "labelFloorThickness";
			// 
			// rpStdCeilingThickness
			// 
			this.rpStdCeilingThickness.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.rpStdCeilingThickness, "rpStdCeilingThickness");
			this.rpStdCeilingThickness.Name = "rpStdCeilingThickness";
			this.rpStdCeilingThickness.Value = 1D;
			this.rpStdCeilingThickness.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			// 
			// labelCeilingThickness
			// 
			resources.ApplyResources(this.labelCeilingThickness, "labelCeilingThickness");
			this.labelCeilingThickness.Name = "labelCeilingThickness";
			// 
			// pictureBoxStory
			// 
			this.pictureBoxStory.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this.pictureBoxStory, "pictureBoxStory");
			this.pictureBoxStory.Name = "pictureBoxStory";
			this.pictureBoxStory.TabStop = false;
			// 
			// labelSketch1
			// 
			resources.ApplyResources(this.labelSketch1, "labelSketch1");
			this.labelSketch1.BackColor = System.Drawing.Color.White;
			this.labelSketch1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.labelSketch1.Name = "labelSketch1";
			// 
			// labelSketch2
			// 
			resources.ApplyResources(this.labelSketch2, "labelSketch2");
			this.labelSketch2.BackColor = System.Drawing.Color.White;
			this.labelSketch2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.labelSketch2.Name = "labelSketch2";
			// 
			// labelSketch3
			// 
			resources.ApplyResources(this.labelSketch3, "labelSketch3");
			this.labelSketch3.BackColor = System.Drawing.Color.White;
			this.labelSketch3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.labelSketch3.Name = "labelSketch3";
			// 
			// StoryPropertiesPage
			// 
			this.Controls.Add(this.labelSketch3);
			this.Controls.Add(this.labelSketch2);
			this.Controls.Add(this.labelSketch1);
			this.Controls.Add(this.pictureBoxStory);
			this.Controls.Add(this.groupBoxStory);
			this.Controls.Add(this.groupBoxPresets);
			this.Name = "StoryPropertiesPage";
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this.groupBoxStory)).EndInit();
			this.groupBoxStory.ResumeLayout(false);
			this.groupBoxStory.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.rHeadroom)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.rClearHeight)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.rLevel)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.rHeight)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.UltraTextEditor_Name)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.groupBoxPresets)).EndInit();
			this.groupBoxPresets.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.rpStdPanelPressure)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.rpStdFloorThickness)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.rpStdCeilingThickness)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxStory)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion Windows Forms Designer generated code

		#region helper classes

		/// <summary>
		/// None means an existing story is edited. Above and Below mean a new story is created
		/// relative to the source story.
		/// </summary>
		private enum StoryPlacement
		{
			None,
			Above,
			Below
		}

		#endregion helper classes
	}
}
