/*
 * Provides the settings page of the measuring tool. It has a checkbox for the Permanent flag and a
 * group box holding labelled line and fill preview panels, all laid out from the class's resource
 * file. A page built with preInitialize true only reads its size and caption from resources, and
 * its controls are built later in PostInitialize; otherwise the constructor builds them at once.
 * During dialog initialization, OnInitDialogPage hands the line and fill properties of the
 * MeasuringProperties object in Data to the two panels, and UpdateDialogData moves the Permanent
 * flag between that object and the checkbox in either direction. Edits in either preview panel are
 * forwarded as non-visual parameter changes.
 */
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

namespace Brivelin.CyCore.Measuring
{
	/// <summary>
	/// Property page for the measuring tool.
	/// </summary>
	public partial class MeasuringPropertyPage : CyUserDialogPage
	{
		/// <summary>
		/// Stays null in this class because InitializeControls never assigns it, which is why
		/// Dispose checks for null before disposing it.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private Label LabelMeasuringLines;
		private Label LabelMeasuringFilling;
		/// <summary>
		/// Mirrors MeasuringProperties.Permanent; UpdateDialogData is the only code here that reads
		/// or writes it.
		/// </summary>
		private CheckBox PermanentCheckBox;
		/// <summary>
		/// Shows the measuring line style; it receives props.LineProps in OnInitDialogPage and
		/// reports edits through PropertiesChanged to LinePropsChanged.
		/// </summary>
		private Brivelin.CyGUI.Drawing.LinePropertiesPreview LineEditPanel;
		/// <summary>
		/// Shows the measuring fill style; it starts with null FillProperties, receives
		/// props.FillProps in OnInitDialogPage, and reports edits to FillPropsChanged.
		/// </summary>
		private Brivelin.CyGUI.Drawing.FillPropertiesPreview FillEditPanel;
		/// <summary>
		/// Holds both labels and both preview panels, while the Permanent checkbox sits directly on
		/// the page.
		/// </summary>
		private Infragistics.Win.Misc.UltraGroupBox GroupBox1;
		private const float L = 0.125f;
		private const float M = 0.25f;
		private const float P = 0.5f;
		private const float T = 1.0f;


		/// <summary>
		/// Constructor
		/// </summary>
		public MeasuringPropertyPage() : this(false)
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="preInitialize">True, if the properties object is only used for pre initialization of the next tool to start</param>
		public MeasuringPropertyPage(bool preInitialize)
		{
			// With preInitialize true no child control is created; only the size and caption are
			// read, so the page can be sized and titled before PostInitialize builds the controls.
			if (preInitialize)
			{
				preInitialized = true;
				// Uses the same resource set as InitializeControls, so the pre-read size and text
				// match what a fully built page gets.
				System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MeasuringPropertyPage));
				// The "$this" prefix names the page itself in the resource file; the cast fails if
				// the entry is missing or is not a Size.
				this.preInitSize = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
				this.preInitText = resources.GetString("$this.Text");
			}
			else
			{
				// Builds every child control immediately, so this page can be used without waiting
				// for PostInitialize.
				this.InitializeControls();
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Only a disposing call releases the component container; a call with disposing false
			// goes straight to the base.
			if( disposing )
			{
				if (components != null) 
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// If Data is not a MeasuringProperties, including when it is null, the panels keep what
		/// they had, which for the fill panel is the null set in InitializeControls.
		/// </summary>
		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			MeasuringProperties props = Data as MeasuringProperties;
			if (props != null)
			{
				// LineProps goes to the line panel and FillProps to the fill panel; the checkbox
				// is not touched here, because UpdateDialogData handles it.
				LineEditPanel.LineProperties = props.LineProps;
				FillEditPanel.FillProperties = props.FillProps;
			}

			base.OnInitDialogPage(sender, e);
		}

		/// <summary>
		/// Two-way transfer of the Permanent flag. With false it copies props.Permanent into the
		/// checkbox and reports DialogUpdated; with true it copies the checkbox state into props
		/// and reports DataValidated, since no validation is done once props exist.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// A nested call that arrives while a transfer is running returns DataInvalid instead
			// of transferring again.
			if (this.updatingDialogData)
				return UpdateDialogDataResult.DataInvalid;

			MeasuringProperties props = Data as MeasuringProperties;
			
			// Null Data or Data of another type reports DataInvalid and leaves both the controls
			// and the data unchanged.
			if (props == null) 
				return UpdateDialogDataResult.DataInvalid;

			UpdateDialogDataResult result;
			// Set before touching the checkbox, so a call raised while Checked changes hits the
			// guard above.
			this.updatingDialogData = true;

			if (!updateDialogData) // get data from props (set dialog controls)
			{
				// Example: with props.Permanent true the box becomes checked and the method
				// returns DialogUpdated.
				this.PermanentCheckBox.Checked = props.Permanent;

				result = UpdateDialogDataResult.DialogUpdated;
			}
			else // update props (data from dialog controls)
			{
				// Only Permanent is written back here; this method does not touch the line and
				// fill settings.
				props.Permanent = this.PermanentCheckBox.Checked;

				result = UpdateDialogDataResult.DataValidated;
			}

			// Cleared on both branches; the early returns above happen before the flag is set, so
			// they never leave it set.
			this.updatingDialogData = false;

			return result;
		}
		
		/// <summary>
		/// Both preview handlers pass the event unchanged to OnNonVisualParamChanged, so line and
		/// fill edits are reported the same way.
		/// </summary>
		private void LinePropsChanged(object sender, PropertiesPreviewEventArgs e)
		{
			OnNonVisualParamChanged(sender, e);
		}

		private void FillPropsChanged(object sender, PropertiesPreviewEventArgs e)
		{
			OnNonVisualParamChanged(sender, e);
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeControls()
		{
			// Creates all child controls before any property is set, so the later Controls.Add
			// calls on the group box and the page can reference every one of them.
			this.PermanentCheckBox = new System.Windows.Forms.CheckBox();
			this.LineEditPanel = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
			this.FillEditPanel = new Brivelin.CyGUI.Drawing.FillPropertiesPreview();
			this.GroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
			this.LabelMeasuringFilling = new System.Windows.Forms.Label();
			this.LabelMeasuringLines = new System.Windows.Forms.Label();
			// Every layout, caption and accessibility value below is read from this resource set
			// under keys of the form ControlName.Property; each cast fails if its entry is missing
			// or of another type.
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MeasuringPropertyPage));
			((System.ComponentModel.ISupportInitialize)(this.GroupBox1)).BeginInit();
			// BeginInit and SuspendLayout on the group box and the page are paired with EndInit
			// and ResumeLayout at the end, so layout is not recomputed after each single
			// assignment.
			this.GroupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// LabelMeasuringFilling
			// 
			this.LabelMeasuringFilling.AccessibleDescription = resources.GetString("LabelMeasuringFilling.AccessibleDescription");
			this.LabelMeasuringFilling.AccessibleName = resources.GetString("LabelMeasuringFilling.AccessibleName");
			this.LabelMeasuringFilling.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("LabelMeasuringFilling.Anchor")));
			this.LabelMeasuringFilling.AutoSize = ((bool)(resources.GetObject("LabelMeasuringFilling.AutoSize")));
			this.LabelMeasuringFilling.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("LabelMeasuringFilling.Dock")));
			this.LabelMeasuringFilling.Enabled = ((bool)(resources.GetObject("LabelMeasuringFilling.Enabled")));
			this.LabelMeasuringFilling.Font = ((System.Drawing.Font)(resources.GetObject("LabelMeasuringFilling.Font")));
			this.LabelMeasuringFilling.Image = ((System.Drawing.Image)(resources.GetObject("LabelMeasuringFilling.Image")));
			this.LabelMeasuringFilling.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("LabelMeasuringFilling.ImageAlign")));
			this.LabelMeasuringFilling.ImageIndex = ((int)(resources.GetObject("LabelMeasuringFilling.ImageIndex")));
			this.LabelMeasuringFilling.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("LabelMeasuringFilling.ImeMode")));
			this.LabelMeasuringFilling.Location = ((System.Drawing.Point)(resources.GetObject("LabelMeasuringFilling.Location")));
			// Name is a code literal rather than a resource entry, so it stays the same whatever
			// resources are loaded.
			this.LabelMeasuringFilling.Name = "LabelMeasuringFilling";
			this.LabelMeasuringFilling.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("LabelMeasuringFilling.RightToLeft")));
			this.LabelMeasuringFilling.Size = ((System.Drawing.Size)(resources.GetObject("LabelMeasuringFilling.Size")));
			this.LabelMeasuringFilling.TabIndex = ((int)(resources.GetObject("LabelMeasuringFilling.TabIndex")));
			this.LabelMeasuringFilling.Text = resources.GetString("LabelMeasuringFilling.Text");
			this.LabelMeasuringFilling.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("LabelMeasuringFilling.TextAlign")));
			this.LabelMeasuringFilling.Visible = ((bool)(resources.GetObject("LabelMeasuringFilling.Visible")));
			// 
			// LabelMeasuringLines
			// 
			this.LabelMeasuringLines.AccessibleDescription = resources.GetString("LabelMeasuringLines.AccessibleDescription");
			this.LabelMeasuringLines.AccessibleName = resources.GetString("LabelMeasuringLines.AccessibleName");
			this.LabelMeasuringLines.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("LabelMeasuringLines.Anchor")));
			this.LabelMeasuringLines.AutoSize = ((bool)(resources.GetObject("LabelMeasuringLines.AutoSize")));
			this.LabelMeasuringLines.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("LabelMeasuringLines.Dock")));
			this.LabelMeasuringLines.Enabled = ((bool)(resources.GetObject("LabelMeasuringLines.Enabled")));
			this.LabelMeasuringLines.Font = ((System.Drawing.Font)(resources.GetObject("LabelMeasuringLines.Font")));
			this.LabelMeasuringLines.Image = ((System.Drawing.Image)(resources.GetObject("LabelMeasuringLines.Image")));
			this.LabelMeasuringLines.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("LabelMeasuringLines.ImageAlign")));
			this.LabelMeasuringLines.ImageIndex = ((int)(resources.GetObject("LabelMeasuringLines.ImageIndex")));
			this.LabelMeasuringLines.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("LabelMeasuringLines.ImeMode")));
			this.LabelMeasuringLines.Location = ((System.Drawing.Point)(resources.GetObject("LabelMeasuringLines.Location")));
			this.LabelMeasuringLines.Name = "LabelMeasuringLines";
			this.LabelMeasuringLines.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("LabelMeasuringLines.RightToLeft")));
			this.LabelMeasuringLines.Size = ((System.Drawing.Size)(resources.GetObject("LabelMeasuringLines.Size")));
			this.LabelMeasuringLines.TabIndex = ((int)(resources.GetObject("LabelMeasuringLines.TabIndex")));
			this.LabelMeasuringLines.Text = resources.GetString("LabelMeasuringLines.Text");
			this.LabelMeasuringLines.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("LabelMeasuringLines.TextAlign")));
			this.LabelMeasuringLines.Visible = ((bool)(resources.GetObject("LabelMeasuringLines.Visible")));
			// 
			// PermanentCheckBox
			// 
			this.PermanentCheckBox.AccessibleDescription = resources.GetString("PermanentCheckBox.AccessibleDescription");
			this.PermanentCheckBox.AccessibleName = resources.GetString("PermanentCheckBox.AccessibleName");
			this.PermanentCheckBox.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("PermanentCheckBox.Anchor")));
			this.PermanentCheckBox.Appearance = ((System.Windows.Forms.Appearance)(resources.GetObject("PermanentCheckBox.Appearance")));
			this.PermanentCheckBox.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("PermanentCheckBox.BackgroundImage")));
			this.PermanentCheckBox.CheckAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("PermanentCheckBox.CheckAlign")));
			this.PermanentCheckBox.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("PermanentCheckBox.Dock")));
			this.PermanentCheckBox.Enabled = ((bool)(resources.GetObject("PermanentCheckBox.Enabled")));
			this.PermanentCheckBox.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("PermanentCheckBox.FlatStyle")));
			this.PermanentCheckBox.Font = ((System.Drawing.Font)(resources.GetObject("PermanentCheckBox.Font")));
			this.PermanentCheckBox.Image = ((System.Drawing.Image)(resources.GetObject("PermanentCheckBox.Image")));
			this.PermanentCheckBox.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("PermanentCheckBox.ImageAlign")));
			this.PermanentCheckBox.ImageIndex = ((int)(resources.GetObject("PermanentCheckBox.ImageIndex")));
			this.PermanentCheckBox.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("PermanentCheckBox.ImeMode")));
			this.PermanentCheckBox.Location = ((System.Drawing.Point)(resources.GetObject("PermanentCheckBox.Location")));
			this.PermanentCheckBox.Name = "PermanentCheckBox";
			this.PermanentCheckBox.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("PermanentCheckBox.RightToLeft")));
			this.PermanentCheckBox.Size = ((System.Drawing.Size)(resources.GetObject("PermanentCheckBox.Size")));
			this.PermanentCheckBox.TabIndex = ((int)(resources.GetObject("PermanentCheckBox.TabIndex")));
			this.PermanentCheckBox.Text = resources.GetString("PermanentCheckBox.Text");
			this.PermanentCheckBox.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("PermanentCheckBox.TextAlign")));
			this.PermanentCheckBox.Visible = ((bool)(resources.GetObject("PermanentCheckBox.Visible")));
			// 
			// LineEditPanel
			// 
			this.LineEditPanel.AccessibleDescription = resources.GetString("LineEditPanel.AccessibleDescription");
			this.LineEditPanel.AccessibleName = resources.GetString("LineEditPanel.AccessibleName");
			this.LineEditPanel.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("LineEditPanel.Anchor")));
			this.LineEditPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("LineEditPanel.BackgroundImage")));
			// The cursor is set in code rather than from resources; both preview panels use the
			// hand cursor.
			this.LineEditPanel.Cursor = System.Windows.Forms.Cursors.Hand;
			this.LineEditPanel.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("LineEditPanel.Dock")));
			this.LineEditPanel.Enabled = ((bool)(resources.GetObject("LineEditPanel.Enabled")));
			this.LineEditPanel.Font = ((System.Drawing.Font)(resources.GetObject("LineEditPanel.Font")));
			this.LineEditPanel.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("LineEditPanel.ImeMode")));
			this.LineEditPanel.Location = ((System.Drawing.Point)(resources.GetObject("LineEditPanel.Location")));
			this.LineEditPanel.Name = "LineEditPanel";
			this.LineEditPanel.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("LineEditPanel.RightToLeft")));
			this.LineEditPanel.Size = ((System.Drawing.Size)(resources.GetObject("LineEditPanel.Size")));
			this.LineEditPanel.TabIndex = ((int)(resources.GetObject("LineEditPanel.TabIndex")));
			this.LineEditPanel.Text = resources.GetString("LineEditPanel.Text");
			this.LineEditPanel.Visible = ((bool)(resources.GetObject("LineEditPanel.Visible")));
			// This is the only place in the class where LinePropsChanged is attached.
			this.LineEditPanel.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.LinePropsChanged);
			// 
			// FillEditPanel
			// 
			this.FillEditPanel.AccessibleDescription = resources.GetString("FillEditPanel.AccessibleDescription");
			this.FillEditPanel.AccessibleName = resources.GetString("FillEditPanel.AccessibleName");
			this.FillEditPanel.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("FillEditPanel.Anchor")));
			this.FillEditPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("FillEditPanel.BackgroundImage")));
			this.FillEditPanel.Cursor = System.Windows.Forms.Cursors.Hand;
			this.FillEditPanel.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("FillEditPanel.Dock")));
			this.FillEditPanel.Enabled = ((bool)(resources.GetObject("FillEditPanel.Enabled")));
			// Starts the fill panel with no properties; the real object arrives in
			// OnInitDialogPage when Data is a MeasuringProperties.
			this.FillEditPanel.FillProperties = null;
			this.FillEditPanel.Font = ((System.Drawing.Font)(resources.GetObject("FillEditPanel.Font")));
			this.FillEditPanel.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("FillEditPanel.ImeMode")));
			this.FillEditPanel.Location = ((System.Drawing.Point)(resources.GetObject("FillEditPanel.Location")));
			this.FillEditPanel.Name = "FillEditPanel";
			this.FillEditPanel.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("FillEditPanel.RightToLeft")));
			this.FillEditPanel.Size = ((System.Drawing.Size)(resources.GetObject("FillEditPanel.Size")));
			this.FillEditPanel.TabIndex = ((int)(resources.GetObject("FillEditPanel.TabIndex")));
			this.FillEditPanel.Text = resources.GetString("FillEditPanel.Text");
			this.FillEditPanel.Visible = ((bool)(resources.GetObject("FillEditPanel.Visible")));
			// This is the only place in the class where FillPropsChanged is attached.
			this.FillEditPanel.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.FillPropsChanged);
			// 
			// GroupBox1
			// 
			this.GroupBox1.AccessibleDescription = resources.GetString("GroupBox1.AccessibleDescription");
			this.GroupBox1.AccessibleName = resources.GetString("GroupBox1.AccessibleName");
			this.GroupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("GroupBox1.Anchor")));
			this.GroupBox1.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("GroupBox1.BackgroundImage")));
			// The order of these Controls.Add calls sets the children's z-order, and with it the
			// docking order for any child whose resource Dock value is not None.
			this.GroupBox1.Controls.Add(this.LabelMeasuringFilling);
			this.GroupBox1.Controls.Add(this.FillEditPanel);
			this.GroupBox1.Controls.Add(this.LabelMeasuringLines);
			this.GroupBox1.Controls.Add(this.LineEditPanel);
			this.GroupBox1.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("GroupBox1.Dock")));
			this.GroupBox1.Enabled = ((bool)(resources.GetObject("GroupBox1.Enabled")));
			this.GroupBox1.Font = ((System.Drawing.Font)(resources.GetObject("GroupBox1.Font")));
			this.GroupBox1.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("GroupBox1.ImeMode")));
			this.GroupBox1.Location = ((System.Drawing.Point)(resources.GetObject("GroupBox1.Location")));
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("GroupBox1.RightToLeft")));
			this.GroupBox1.Size = ((System.Drawing.Size)(resources.GetObject("GroupBox1.Size")));
			this.GroupBox1.SupportThemes = false;
			this.GroupBox1.TabIndex = ((int)(resources.GetObject("GroupBox1.TabIndex")));
			this.GroupBox1.Text = resources.GetString("GroupBox1.Text");
			this.GroupBox1.Visible = ((bool)(resources.GetObject("GroupBox1.Visible")));
			// 
			// MeasuringPropertyPage
			// 
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			// Only the group box and the checkbox are direct children of the page.
			this.Controls.Add(this.GroupBox1);
			this.Controls.Add(this.PermanentCheckBox);
			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.Name = "MeasuringPropertyPage";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			// Same "$this.Size" entry that the pre-initializing constructor reads.
			this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
			this.Text = resources.GetString("$this.Text");
			((System.ComponentModel.ISupportInitialize)(this.GroupBox1)).EndInit();
			// ResumeLayout(false) lifts the suspension without forcing an immediate layout pass;
			// the page's own ResumeLayout below does the same.
			this.GroupBox1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
		/// <summary>
		/// Runs the base post-initialization first and then builds the controls; for a page
		/// constructed with preInitialize true, this is where its controls first come into being.
		/// </summary>
		public override void PostInitialize()
		{
			base.PostInitialize();

			this.InitializeControls();
		}
	}
}
