/*
 * Dialog page for measure height settings stored as MeasureProperties in Data. On init, it assigns
 * the section guide line properties and the height fill properties to two previews. Edits in
 * either preview are forwarded to OnNonVisualParamChanged. UpdateDialogData only checks the guard
 * flag and the data type and copies no values in either direction.
 */
using System;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CySolid;

namespace Brivelin.CyCore.Measurement
{
	/// <summary>
	/// Measure height properties dialog page
	/// </summary>
	public class MeasureHeightPage : CyUserDialogPage
	{
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Label labelSGFill;
		private System.Windows.Forms.Label labelSectionGuide;
		private CyGUI.Drawing.FillPropertiesPreview sectionGuideFillPreview;
		private CyGUI.Drawing.LinePropertiesPreview guideLinePreview;

		#region Constructors and Destructor
		/// <summary>
		/// Constructor
		/// </summary>
		public MeasureHeightPage() : base()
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
			// Data that is not MeasureProperties skips both assignments and the base init call.
			MeasureProperties params_ = this.Data as MeasureProperties;
			if (params_ == null)
				return;

			guideLinePreview.LineProperties = params_.SectionGuideLineProps;
			sectionGuideFillPreview.FillProperties = params_.HeightFillProps;

			base.OnInitDialogPage(sender, e);
		}

		/// <summary>
		/// Called when the data is to be updated
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// The guard makes a nested call return DataTypeInvalid.
			if (updatingDialogData)
				return UpdateDialogDataResult.DataTypeInvalid;
			// A type test without a cast is enough because no fields are read here.
			if (!(Data is MeasureProperties))
				return UpdateDialogDataResult.DataInvalid;

			updatingDialogData = true;

			try
			{
				// Both branches only report a status: DialogUpdated for the load direction and
				// DataValidated for the store direction.
				if (!updateDialogData)
				{
					return UpdateDialogDataResult.DialogUpdated;
				}
				else
				{
					return UpdateDialogDataResult.DataValidated;
				}
			}
			finally
			{
				// The finally block resets the flag even if something throws.
				updatingDialogData = false;
			}
		}
		#endregion


		/// <summary>
		/// Called when the values in this page changed.
		/// </summary>
		private void OnPropertiesChanged(System.Object sender, PropertiesPreviewEventArgs args)
		{
			this.OnNonVisualParamChanged(sender, args);
		}

		/// <summary>
		/// The fill handler does the same as the line handler and forwards to
		/// OnNonVisualParamChanged.
		/// </summary>
		private void OnFillPropertiesChanged(System.Object sender, PropertiesPreviewEventArgs args)
		{
			this.OnNonVisualParamChanged(sender, args);
		}

		#region Hidden helpers and event handlers
		/// <summary>
		/// The fill preview starts with null FillProperties, and OnInitDialogPage supplies the real
		/// fill later.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MeasureHeightPage));
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.sectionGuideFillPreview = new Brivelin.CyGUI.Drawing.FillPropertiesPreview();
			this.guideLinePreview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
			this.labelSGFill = new System.Windows.Forms.Label();
			this.labelSectionGuide = new System.Windows.Forms.Label();
			this.groupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.sectionGuideFillPreview);
			this.groupBox1.Controls.Add(this.guideLinePreview);
			this.groupBox1.Controls.Add(this.labelSGFill);
			this.groupBox1.Controls.Add(this.labelSectionGuide);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// sectionGuideFillPreview
			// 
			this.sectionGuideFillPreview.Cursor = System.Windows.Forms.Cursors.Hand;
			this.sectionGuideFillPreview.FillProperties = null;
			resources.ApplyResources(this.sectionGuideFillPreview, "sectionGuideFillPreview");
			this.sectionGuideFillPreview.Name = "sectionGuideFillPreview";
			this.sectionGuideFillPreview.TabStop = false;
			this.sectionGuideFillPreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.OnFillPropertiesChanged);
			// 
			// guideLinePreview
			// 
			this.guideLinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
			resources.ApplyResources(this.guideLinePreview, "guideLinePreview");
			this.guideLinePreview.Name = "guideLinePreview";
			this.guideLinePreview.TabStop = false;
			this.guideLinePreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.OnPropertiesChanged);
			// 
			// labelSGFill
			// 
			resources.ApplyResources(this.labelSGFill, "labelSGFill");
			this.labelSGFill.Name = "labelSGFill";
			// 
			// labelSectionGuide
			// 
			resources.ApplyResources(this.labelSectionGuide, "labelSectionGuide");
			this.labelSectionGuide.Name = "labelSectionGuide";
			// 
			// MeasureHeightPage
			// 
			this.Controls.Add(this.groupBox1);
			this.Name = "MeasureHeightPage";
			resources.ApplyResources(this, "$this");
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion
	}
}
