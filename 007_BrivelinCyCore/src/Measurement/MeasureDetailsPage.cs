/*
 * Dialog page that shows and edits measure settings held in a MeasureProperties object stored in
 * the page's Data. It has three line-style previews (line, guide, margin) and three numeric length
 * editors (extension, guide, margin). On init, the data's line property objects are assigned to
 * the previews. UpdateDialogData copies the lengths from the data into the editors when its
 * argument is false, and from the editors back into the data when it is true. The
 * updatingDialogData flag blocks nested calls while a copy is running, and edits made in any
 * preview are forwarded to OnNonVisualParamChanged.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Controls;

namespace Brivelin.CyCore.Measurement
{
	/// <summary>
	/// Measure details properties dialog page
	/// </summary>
	public class MeasureDetailsPage : CyUserDialogPage
	{
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.GroupBox guideGroup;
		private System.Windows.Forms.Label labelGuide;
		private System.Windows.Forms.Label lengthUnitsLabel;
		private System.Windows.Forms.GroupBox groupBox2;
		private CyGUI.Drawing.LinePropertiesPreview guideLinePreview;
		private System.Windows.Forms.Label labelEL;
		private System.Windows.Forms.Label labelLine;
		private System.Windows.Forms.GroupBox groupBox3;
		private System.Windows.Forms.Label labelCL;
		private System.Windows.Forms.Label labelMargin;
		private CyGUI.Drawing.LinePropertiesPreview lineLinePreview;
		private CyGUI.Drawing.LinePropertiesPreview marginLinePreview;
		/// <summary>
		/// The length editors pair with ExtensionLength, GuideLength and MarginLength in
		/// UpdateDialogData.
		/// </summary>
		private Brivelin.CyGUI.Controls.NumericEditor extensionRepeater;
		private Brivelin.CyGUI.Controls.NumericEditor guideLengthRepeater;
		private Brivelin.CyGUI.Controls.NumericEditor marginLengthRepeater;

		#region Constructors and Destructor
		/// <summary>
		/// Constructor
		/// </summary>
		public MeasureDetailsPage() : base()
		{
			InitializeComponent();
		}
		#endregion

		#region CyUserDialogPage overridables
		/// <summary>
		/// Called when the dialog (and this page) is initializing.
		/// </summary>
		protected override void OnInitDialogPage(System.Object sender, CyInitDialogEventArgs e)
		{
			// Data that is null or not MeasureProperties returns early, so the previews stay
			// unassigned and base.OnInitDialogPage is not called.
			MeasureProperties params_ = this.Data as MeasureProperties;
			if (params_ == null)
				return;

			lineLinePreview.LineProperties = params_.LineProps;
			guideLinePreview.LineProperties = params_.GuideLineProps;
			marginLinePreview.LineProperties = params_.MarginLineProps;

			base.OnInitDialogPage(sender, e);
		}

		/// <summary>
		/// Called when the data is to be updated
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// A nested call made while the flag is set returns DataTypeInvalid and leaves both the
			// data and the editors untouched.
			if (updatingDialogData)
				return UpdateDialogDataResult.DataTypeInvalid;
			MeasureProperties params_ = this.Data as MeasureProperties;
			if (params_ == null)
				return UpdateDialogDataResult.DataInvalid;

			// The flag is set before any editor or property is written, so a nested call during
			// the copy hits the guard above.
			updatingDialogData = true;

			try
			{
				if (!updateDialogData)
				{
					// Data to editors: this direction returns DialogUpdated.
					extensionRepeater.Value = params_.ExtensionLength;
					guideLengthRepeater.Value = params_.GuideLength;
					marginLengthRepeater.Value = params_.MarginLength;
					return UpdateDialogDataResult.DialogUpdated;
				}
				else
				{
					// Editors to data: values are stored as entered, with no range check here, and
					// the result is DataValidated.
					params_.ExtensionLength = extensionRepeater.Value;
					params_.GuideLength = guideLengthRepeater.Value;
					params_.MarginLength = marginLengthRepeater.Value;
					return UpdateDialogDataResult.DataValidated;
				}
			}
			finally
			{
				// The finally block clears the flag even if an assignment throws, so later updates
				// are not locked out.
				updatingDialogData = false;
			}
		}
		#endregion


		/// <summary>
		/// Called when the values in this page changed.
		/// </summary>
		private void OnLinePropertiesChanged(System.Object sender, PropertiesPreviewEventArgs args)
		{
			// All three preview handlers pass the same sender and args on to
			// OnNonVisualParamChanged.
			this.OnNonVisualParamChanged(sender, args);
		}

		private void OnGuidePropertiesChanged(System.Object sender, PropertiesPreviewEventArgs args)
		{
			this.OnNonVisualParamChanged(sender, args);
		}

		private void OnMarginPropertiesChanged(System.Object sender, PropertiesPreviewEventArgs args)
		{
			this.OnNonVisualParamChanged(sender, args);
		}

		#region Hidden helpers and event handlers
		/// <summary>
		/// The editors start at 1 with the Length value type until UpdateDialogData(false) loads
		/// the real values, and each preview's PropertiesChanged event is wired to its handler
		/// here.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MeasureDetailsPage));
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.guideGroup = new System.Windows.Forms.GroupBox();
			this.guideLinePreview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
			this.guideLengthRepeater = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelEL = new System.Windows.Forms.Label();
			this.labelLine = new System.Windows.Forms.Label();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.lineLinePreview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
			this.lengthUnitsLabel = new System.Windows.Forms.Label();
			this.extensionRepeater = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelGuide = new System.Windows.Forms.Label();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.marginLengthRepeater = new Brivelin.CyGUI.Controls.NumericEditor();
			this.marginLinePreview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
			this.labelCL = new System.Windows.Forms.Label();
			this.labelMargin = new System.Windows.Forms.Label();
			this.groupBox1.SuspendLayout();
			this.guideGroup.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.guideLengthRepeater)).BeginInit();
			this.groupBox2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.extensionRepeater)).BeginInit();
			this.groupBox3.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.marginLengthRepeater)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.guideGroup);
			this.groupBox1.Controls.Add(this.groupBox2);
			this.groupBox1.Controls.Add(this.groupBox3);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// guideGroup
			// 
			this.guideGroup.Controls.Add(this.guideLinePreview);
			this.guideGroup.Controls.Add(this.guideLengthRepeater);
			this.guideGroup.Controls.Add(this.labelEL);
			this.guideGroup.Controls.Add(this.labelLine);
			resources.ApplyResources(this.guideGroup, "guideGroup");
			this.guideGroup.Name = "guideGroup";
			this.guideGroup.TabStop = false;
			// 
			// guideLinePreview
			// 
			this.guideLinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
			resources.ApplyResources(this.guideLinePreview, "guideLinePreview");
			this.guideLinePreview.Name = "guideLinePreview";
			this.guideLinePreview.TabStop = false;
			this.guideLinePreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.OnGuidePropertiesChanged);
			// 
			// guideLengthRepeater
			// 
			this.guideLengthRepeater.BackColor = System.Drawing.Color.Transparent;
			this.guideLengthRepeater.LabelWidth = 24;
			resources.ApplyResources(this.guideLengthRepeater, "guideLengthRepeater");
			this.guideLengthRepeater.Name = "guideLengthRepeater";
			this.guideLengthRepeater.Value = 1;
			this.guideLengthRepeater.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			// 
			// labelEL
			// 
			resources.ApplyResources(this.labelEL, "labelEL");
			this.labelEL.Name = "labelEL";
			// 
			// labelLine
			// 
			resources.ApplyResources(this.labelLine, "labelLine");
			this.labelLine.Name = "labelLine";
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.lineLinePreview);
			this.groupBox2.Controls.Add(this.lengthUnitsLabel);
			this.groupBox2.Controls.Add(this.extensionRepeater);
			this.groupBox2.Controls.Add(this.labelGuide);
			resources.ApplyResources(this.groupBox2, "groupBox2");
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.TabStop = false;
			// 
			// lineLinePreview
			// 
			this.lineLinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
			resources.ApplyResources(this.lineLinePreview, "lineLinePreview");
			this.lineLinePreview.Name = "lineLinePreview";
			this.lineLinePreview.TabStop = false;
			this.lineLinePreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.OnLinePropertiesChanged);
			// 
			// lengthUnitsLabel
			// 
			resources.ApplyResources(this.lengthUnitsLabel, "lengthUnitsLabel");
			this.lengthUnitsLabel.Name = "lengthUnitsLabel";
			// 
			// extensionRepeater
			// 
			this.extensionRepeater.BackColor = System.Drawing.Color.Transparent;
			this.extensionRepeater.LabelWidth = 24;
			resources.ApplyResources(this.extensionRepeater, "extensionRepeater");
			this.extensionRepeater.Name = "extensionRepeater";
			this.extensionRepeater.Value = 1;
			this.extensionRepeater.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			// 
			// labelGuide
			// 
			resources.ApplyResources(this.labelGuide, "labelGuide");
			this.labelGuide.Name = "labelGuide";
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.marginLengthRepeater);
			this.groupBox3.Controls.Add(this.marginLinePreview);
			this.groupBox3.Controls.Add(this.labelCL);
			this.groupBox3.Controls.Add(this.labelMargin);
			resources.ApplyResources(this.groupBox3, "groupBox3");
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.TabStop = false;
			// 
			// marginLengthRepeater
			// 
			this.marginLengthRepeater.BackColor = System.Drawing.Color.Transparent;
			this.marginLengthRepeater.LabelWidth = 24;
			resources.ApplyResources(this.marginLengthRepeater, "marginLengthRepeater");
			this.marginLengthRepeater.Name = "marginLengthRepeater";
			this.marginLengthRepeater.Value = 1;
			this.marginLengthRepeater.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			// 
			// marginLinePreview
			// 
			this.marginLinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
			resources.ApplyResources(this.marginLinePreview, "marginLinePreview");
			this.marginLinePreview.Name = "marginLinePreview";
			this.marginLinePreview.TabStop = false;
			this.marginLinePreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.OnMarginPropertiesChanged);
			// 
			// labelCL
			// 
			resources.ApplyResources(this.labelCL, "labelCL");
			this.labelCL.Name = "labelCL";
			// 
			// labelMargin
			// 
			resources.ApplyResources(this.labelMargin, "labelMargin");
			this.labelMargin.Name = "labelMargin";
			// 
			// MeasureDetailsPage
			// 
			this.Controls.Add(this.groupBox1);
			this.Name = "MeasureDetailsPage";
			resources.ApplyResources(this, "$this");
			this.groupBox1.ResumeLayout(false);
			this.guideGroup.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.guideLengthRepeater)).EndInit();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.extensionRepeater)).EndInit();
			this.groupBox3.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.marginLengthRepeater)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion
	}
}
