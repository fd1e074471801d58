/*
 * A dialog that shows a texture file's preview image, path, description and product details, and
 * lets the user edit the name, height and width of an ImageData copy. The file constructor loads
 * the bitmap and asks the loader registered for the file's extension for a preview name and
 * description. It then clones the supplied ImageData under a new GUID, or creates a fresh one, and
 * registers a Dictionary entry under that GUID. UpdateDialogData moves values between the controls
 * and the copy in either direction. On OK, OnFinishingDialog writes the edits back and may raise
 * ImageDataChanged, and OnFinishedDialog removes the Dictionary entry.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Globalization;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Infragistics.Win.UltraWinTabControl;


namespace Brivelin.CyCatalog
{
	/// <summary>
	/// A dialog that displays information about a texture file.
	/// </summary>
	public class InfoTexture : CyDialog
	{
		/// <summary>
		///   Initializes a new instance of the <see
		///   cref="InfoTexture"/> class.
		/// </summary>
		public InfoTexture()
			: base(DialogCreateFlags.None)
		{
			this.InitializeComponent();
			this.Icon = VersionResources.AppIcon;

			// This constructor never assigns texture, reference or previewImage, so they stay
			// null. UpdateDialogData then skips every field transfer and OnFinishedDialog removes
			// no Dictionary entry.
			this.fileName = string.Empty;
		}

		/// <summary>
		///   Initializes a new instance of the <see
		///   cref="InfoTexture"/> class.
		/// </summary>
		/// <param name="fileName">
		///   <para>
		///   Absolute path to the file.
		///   </para>
		///   <para>
		///   The specified file must exist.
		///   </para>
		/// </param>
		/// <param name="internalName">
		///   <para>Always displayed.</para>
		///   <para>May be equal to an empty string.</para>
		/// </param>
		/// <param name="imageDatabaseObject">
		///   <para>An optional file-specific image database object.</para>
		///   <para>May be equal to 'null'.</para>
		/// </param>
		public InfoTexture(string fileName, string internalName, ImageData imageDatabaseObject)
			: base(DialogCreateFlags.None)
		{
			this.InitializeComponent();
			this.Icon = VersionResources.AppIcon;

			this.fileName       = fileName;

			this.productDetails.Product         = internalName;
			this.productDetails.ProductLink     = A.CP.L(6902);
			this.productDetails.CompanyLinkText = A.CP.L(6902);
			this.productDetails.ProductLink     = A.CP.L(6902);
			this.productDetails.CompanyLinkText = A.CP.L(6902);

			#region Get the preview image

			// get the static preview image
			this.previewImage = new Bitmap(fileName);
			// new Bitmap throws if the file cannot be opened as an image, which is why the caller
			// must pass an existing file.
			this.picPreview.PreviewImage = this.previewImage;

			// find the loader and try to retrieve the preview info
			ITextureLoader loader = IOManager.FindLoaderByExtension(fileName) as ITextureLoader;
			// The loader is cast straight to ILoaderPreviewProvider. When no loader is found or it
			// returns no preview info, the name and description stay the empty strings set by
			// InitializeComponent.
			if (loader != null)
			{
				PreviewInfo info = ((ILoaderPreviewProvider)loader).CreatePreviewInfo(fileName);
				if (info != null)
				{
					this.picPreview.PreviewName = info.Name;
					this.picPreview.PreviewDescription = info.Description;
				}
			}

			#endregion

			#region POD

			// description
			this.lblDescription.Text = this.picPreview.PreviewDescription;

			// file name
			this.pathFileName.Text = fileName;
			// The tooltip carries the same full path text as the label.
			this.ToolTips.SetToolTip(this.pathFileName, this.pathFileName.Text);

			if(imageDatabaseObject != null)
			{
				// get a copy of the provided ImageData
				this.texture = (ImageData)imageDatabaseObject.Clone();
				// The copy gets its own GUID so its Dictionary entry does not share the original's
				// key. The entry is still registered under the original's name.
				this.texture.NameGuid = Guid.NewGuid();
				Dictionary.AddEntry(this.texture.NameGuid, imageDatabaseObject.Name);
			}
			else
			{
				// Without a supplied object, the entry is keyed by whatever NameGuid the new
				// ImageData carries and maps to the internal name.
				this.texture = new ImageData();
				Dictionary.AddEntry(this.texture.NameGuid, internalName);
			}
			// The original is kept only for the comparison in OnFinishingDialog; edits go to the
			// copy, not to this object.
			this.reference = imageDatabaseObject;

			#endregion
		}

		/// <summary>
		/// Chains with an empty internal name, then SetProductDetails runs after the chained
		/// constructor has set the product fields.
		/// </summary>
		public InfoTexture(string fileName, IProductDetails details, ImageData imageDatabaseObject)
			: this(fileName, string.Empty, imageDatabaseObject)
		{
			this.productDetails.SetProductDetails(details);
		}


		[Description("Occurs when the associated 'ImageData' object has been modified.")]
		public event ImageDataEventHandler ImageDataChanged;


		#region CyDialog

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (this.components != null)
				{
					this.components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// Re-entry guard: a call made while a transfer is already running returns NoOperation
			// instead of copying values again.
			if (this.updatingDialogData == true)
				return UpdateDialogDataResult.NoOperation;

			this.updatingDialogData = true;
			UpdateDialogDataResult retValue;

			// True copies control values into the copy (name, height, width); false fills the
			// controls from the copy.
			if (updateDialogData)
			{
				if (this.texture != null)
				{
					this.texture.Name   = tbxTextureName.Text;
					this.texture.Height = nedHeight.Value;
					this.texture.Width  = nedWidth.Value;
				}

				retValue = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				if (this.texture != null)
				{
					this.tbxTextureName.Text = this.texture.Name;
					nedHeight.Value    = this.texture.Height;
					nedWidth.Value     = this.texture.Width;
				}

				retValue = UpdateDialogDataResult.DialogUpdated;
			}

			this.updatingDialogData = false;

			return retValue;
		}

		protected override void OnFinishingDialog(object sender, CyFinishDialogEventArgs e)
		{
			base.OnFinishingDialog(sender, e);

			// Returns early when the result is not OK or the close has been cancelled; only a
			// confirmed close applies the edits.
			if (e.Result != DialogResult.OK || e.Cancel)
				return;

			// Pushes the edited control values into the copy before it is compared with the
			// reference; the result value is not used.
			UpdateDialogData(true);

			if (this.texture != null)
			{
				// Raised when there is no reference object, or when the copy compares unequal to
				// it. The event args carry the file path and the copy.
				if(this.reference == null || this.texture != this.reference)
				{
					// dispatch objects have been modified event
					if (this.ImageDataChanged != null)
						this.ImageDataChanged(this, new ImageDataEventArgs(this.fileName, this.texture));
				}
			}
		}

		protected override void OnFinishedDialog(object sender, CyFinishDialogEventArgs e)
		{
			base.OnFinishedDialog(sender, e);

			// Removes the entry added by the file constructor under the same NameGuid, so it lasts
			// only as long as the dialog.
			if (this.texture != null)
				Dictionary.RemoveEntry(this.texture.NameGuid);
		}

		#endregion


		#region InitializeComponent

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(InfoTexture));
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			this.tpgGeneral = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.pnlPreview = new System.Windows.Forms.Panel();
			this.picPreview = new Brivelin.CyGUI.Controls.PreviewPictureBox();
			this.tpgAdvanced = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.grbDimensions = new System.Windows.Forms.GroupBox();
			this.nedHeight = new Brivelin.CyGUI.Controls.NumericEditor();
			this.nedWidth = new Brivelin.CyGUI.Controls.NumericEditor();
			this.lblHeight = new System.Windows.Forms.Label();
			this.lblWidth = new System.Windows.Forms.Label();
			this.productDetails = new Brivelin.CyGUI.Controls.ProductDetailsControl();
			this.grbGeneral = new System.Windows.Forms.GroupBox();
			this.tbxTextureName = new System.Windows.Forms.TextBox();
			this.lblTextureName = new System.Windows.Forms.Label();
			this.lblDescription = new System.Windows.Forms.Label();
			this.pathFileName = new Brivelin.CyGUI.Controls.PathLabel();
			this.lblFileName = new System.Windows.Forms.Label();
			this.lblDescriptionLong = new System.Windows.Forms.Label();
			this.tpnlWorkingArea = new System.Windows.Forms.Panel();
			this.utcMain = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
			this.sharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
			this.tpgGeneral.SuspendLayout();
			this.pnlPreview.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.picPreview)).BeginInit();
			this.tpgAdvanced.SuspendLayout();
			this.grbDimensions.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.nedHeight)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.nedWidth)).BeginInit();
			this.grbGeneral.SuspendLayout();
			this.tpnlWorkingArea.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.utcMain)).BeginInit();
			this.utcMain.SuspendLayout();
			this.SuspendLayout();
			// 
			// tpgGeneral
			// 
			this.tpgGeneral.Controls.Add(this.pnlPreview);
			resources.ApplyResources(this.tpgGeneral, ("tpgGeneral"));
			this.tpgGeneral.Name = ("tpgGeneral");
			// 
			// pnlPreview
			// 
			this.pnlPreview.BackColor = System.Drawing.Color.Transparent;
			this.pnlPreview.Controls.Add(this.picPreview);
			resources.ApplyResources(this.pnlPreview, ("pnlPreview"));
			this.pnlPreview.Name = ("pnlPreview");
			// 
			// picPreview
			// 
			this.picPreview.BorderShadowColor = System.Drawing.Color.Empty;
			this.picPreview.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.picPreview.DefaultImage = ((System.Drawing.Image)(resources.GetObject(("picPreview.DefaultImage"))));
			resources.ApplyResources(this.picPreview, ("picPreview"));
			this.picPreview.ImageTransparentColor = System.Drawing.Color.Transparent;
			this.picPreview.Name = ("picPreview");
			this.picPreview.PreviewDescription = "";
			this.picPreview.PreviewImage = null;
			this.picPreview.PreviewName = "";
			this.picPreview.ShowPreview = true;
			// 
			// tpgAdvanced
			// 
			this.tpgAdvanced.Controls.Add(this.grbDimensions);
			this.tpgAdvanced.Controls.Add(this.productDetails);
			this.tpgAdvanced.Controls.Add(this.grbGeneral);
			resources.ApplyResources(this.tpgAdvanced, ("tpgAdvanced"));
			this.tpgAdvanced.Name = ("tpgAdvanced");
			// 
			// grbDimensions
			// 
			resources.ApplyResources(this.grbDimensions, ("grbDimensions"));
			this.grbDimensions.BackColor = System.Drawing.Color.Transparent;
			this.grbDimensions.Controls.Add(this.nedHeight);
			this.grbDimensions.Controls.Add(this.nedWidth);
			this.grbDimensions.Controls.Add(this.lblHeight);
			this.grbDimensions.Controls.Add(this.lblWidth);
			this.grbDimensions.Name = ("grbDimensions");
			this.grbDimensions.TabStop = false;
			// 
			// nedHeight
			// 
			this.nedHeight.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.nedHeight, ("nedHeight"));
			this.nedHeight.MaxValue = 10000;
			this.nedHeight.MinValue = 0.0001;
			this.nedHeight.Name = ("nedHeight");
			this.nedHeight.Value = 1;
			this.nedHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			// 
			// nedWidth
			// 
			this.nedWidth.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.nedWidth, ("nedWidth"));
			this.nedWidth.MaxValue = 10000;
			this.nedWidth.MinValue = 0.0001;
			this.nedWidth.Name = ("nedWidth");
			this.nedWidth.Value = 1;
			this.nedWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			// 
			// lblHeight
			// 
			this.lblHeight.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.lblHeight, ("lblHeight"));
			this.lblHeight.Name = ("lblHeight");
			// 
			// lblWidth
			// 
			this.lblWidth.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.lblWidth, ("lblWidth"));
			this.lblWidth.Name = ("lblWidth");
			// 
			// productDetails
			// 
			resources.ApplyResources(this.productDetails, ("productDetails"));
			this.productDetails.BackColor = System.Drawing.Color.Transparent;
			this.productDetails.Company = null;
			this.productDetails.CompanyLink = null;
			this.productDetails.CompanyLinkText = null;
			this.productDetails.Name = ("productDetails");
			this.productDetails.PdfData = null;
			this.productDetails.Product = null;
			this.productDetails.ProductLink = null;
			this.productDetails.ProductLinkText = null;
			// 
			// grbGeneral
			// 
			resources.ApplyResources(this.grbGeneral, ("grbGeneral"));
			this.grbGeneral.BackColor = System.Drawing.Color.Transparent;
			this.grbGeneral.Controls.Add(this.tbxTextureName);
			this.grbGeneral.Controls.Add(this.lblTextureName);
			this.grbGeneral.Controls.Add(this.lblDescription);
			this.grbGeneral.Controls.Add(this.pathFileName);
			this.grbGeneral.Controls.Add(this.lblFileName);
			this.grbGeneral.Controls.Add(this.lblDescriptionLong);
			this.grbGeneral.Name = ("grbGeneral");
			this.grbGeneral.TabStop = false;
			// 
			// tbxTextureName
			// 
			resources.ApplyResources(this.tbxTextureName, ("tbxTextureName"));
			this.tbxTextureName.Name = ("tbxTextureName");
			// 
			// lblTextureName
			// 
			this.lblTextureName.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.lblTextureName, ("lblTextureName"));
			this.lblTextureName.Name = ("lblTextureName");
			// 
			// lblDescription
			// 
			resources.ApplyResources(this.lblDescription, ("lblDescription"));
			this.lblDescription.BackColor = System.Drawing.Color.Transparent;
			this.lblDescription.Name = ("lblDescription");
			// 
			// pathFileName
			// 
			resources.ApplyResources(this.pathFileName, ("pathFileName"));
			this.pathFileName.BackColor = System.Drawing.Color.Transparent;
			this.pathFileName.ForeColor = System.Drawing.SystemColors.ControlText;
			this.pathFileName.Name = ("pathFileName");
			// 
			// lblFileName
			// 
			this.lblFileName.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.lblFileName, ("lblFileName"));
			this.lblFileName.Name = ("lblFileName");
			// 
			// lblDescriptionLong
			// 
			this.lblDescriptionLong.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.lblDescriptionLong, ("lblDescriptionLong"));
			this.lblDescriptionLong.Name = ("lblDescriptionLong");
			// 
			// tpnlWorkingArea
			// 
			this.tpnlWorkingArea.Controls.Add(this.utcMain);
			resources.ApplyResources(this.tpnlWorkingArea, ("tpnlWorkingArea"));
			this.tpnlWorkingArea.Name = ("tpnlWorkingArea");
			// 
			// utcMain
			// 
			this.utcMain.Controls.Add(this.sharedControlsPage1);
			this.utcMain.Controls.Add(this.tpgGeneral);
			this.utcMain.Controls.Add(this.tpgAdvanced);
			resources.ApplyResources(this.utcMain, ("utcMain"));
			this.utcMain.Name = ("utcMain");
			this.utcMain.SharedControlsPage = this.sharedControlsPage1;
			ultraTab1.TabPage = this.tpgGeneral;
			resources.ApplyResources(ultraTab1, ("ultraTab1"));
			ultraTab2.TabPage = this.tpgAdvanced;
			resources.ApplyResources(ultraTab2, ("ultraTab2"));
			this.utcMain.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2});
			// 
			// sharedControlsPage1
			// 
			resources.ApplyResources(this.sharedControlsPage1, ("sharedControlsPage1"));
			this.sharedControlsPage1.Name = ("sharedControlsPage1");
			// 
			// InfoTexture
			// 
			resources.ApplyResources(this, ("$this"));
			this.Controls.Add(this.tpnlWorkingArea);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
			this.Name = ("InfoTexture");
			this.Controls.SetChildIndex(this.tpnlWorkingArea, 0);
			this.tpgGeneral.ResumeLayout(false);
			this.pnlPreview.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.picPreview)).EndInit();
			this.tpgAdvanced.ResumeLayout(false);
			this.grbDimensions.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.nedHeight)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.nedWidth)).EndInit();
			this.grbGeneral.ResumeLayout(false);
			this.grbGeneral.PerformLayout();
			this.tpnlWorkingArea.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.utcMain)).EndInit();
			this.utcMain.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion

		#region Variables

		private Panel tpnlWorkingArea;
		private UltraTabControl utcMain;
		private UltraTabPageControl tpgGeneral;
		private Panel pnlPreview;
		private UltraTabSharedControlsPage sharedControlsPage1;
		private Label lblDescriptionLong;
		private PathLabel pathFileName;
		private PreviewPictureBox picPreview;
		private GroupBox grbGeneral;
		private Label lblFileName;
		private Label lblDescription;
		private UltraTabPageControl tpgAdvanced;
		private ProductDetailsControl productDetails;
		private TextBox tbxTextureName;
		private Label lblTextureName;
		private GroupBox grbDimensions;
		private NumericEditor nedHeight;
		private Label lblHeight;
		private Label lblWidth;
		private NumericEditor nedWidth;

		///<summary>
		/// Required designer variable.
		///</summary>
		private readonly System.ComponentModel.IContainer components;


		// *** variables

		/// <summary>
		/// The absolute path to the current file.
		/// </summary>
		private readonly string fileName;

		/// <summary>
		/// The static preview image.
		/// </summary>
		private readonly Image previewImage;

		/// <summary>
		/// The currently associated database object.
		/// </summary>
		private readonly ImageData texture;

		/// <summary>
		/// The reference data object, if any.
		/// Used to determine if the data have changed.
		/// </summary>
		private readonly ImageData reference;

		#endregion
	}
}
