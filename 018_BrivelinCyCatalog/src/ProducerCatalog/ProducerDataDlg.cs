/*
 * Edits a producer node from the catalog tree in a dialog. The constructor copies the node's
 * fields into the controls and fills the country list from region names of the system cultures,
 * then selects the node's country or the current culture's region. Text fields and the country are
 * written back to the node only when the dialog finishes with OK. The two image buttons load a
 * file and assign the image to the node at once, and both images are also copied back on OK from
 * the picture boxes.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Globalization;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Serialization;
using Brivelin.CyGUI.Controls.CatalogTreeView;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyCatalog.ProducerCatalog
{
	public class ProducerDataDlg : Brivelin.CyGUI.Base.CyDialog
	{
		/// <summary>
		/// Node being edited; the constructor reads from it, and OnFinishedDialog and the image
		/// buttons write to it.
		/// </summary>
		private Brivelin.CyGUI.Controls.CatalogTreeView.CatalogTreeNodeProducer m_info;
		private System.ComponentModel.IContainer components;
		
		private void InitializeComponent()
		{
			this.m_eTextBoxName = new System.Windows.Forms.TextBox();
			this.m_eTextBoxAddress1 = new System.Windows.Forms.TextBox();
			this.m_eTextBoxAddress2 = new System.Windows.Forms.TextBox();
			this.m_eTextBoxPostalCode = new System.Windows.Forms.TextBox();
			this.m_lblName = new System.Windows.Forms.Label();
			this.m_lbladdress1 = new System.Windows.Forms.Label();
			this.m_lbladdress2 = new System.Windows.Forms.Label();
			this.m_lblPostalCode = new System.Windows.Forms.Label();
			this.m_lblTown = new System.Windows.Forms.Label();
			this.m_eTextBoxTown = new System.Windows.Forms.TextBox();
			this.m_eTextBoxUrl = new System.Windows.Forms.TextBox();
			this.m_eTextBoxPhone = new System.Windows.Forms.TextBox();
			this.m_lblPhone = new System.Windows.Forms.Label();
			this.m_lblUrl = new System.Windows.Forms.Label();
			this.m_lblCountry = new System.Windows.Forms.Label();
			this.m_ctlGeneralGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
			this.m_eComboBoxCountry = new System.Windows.Forms.ComboBox();
			this.m_lblBelow = new System.Windows.Forms.Label();
			this.m_lblFax = new System.Windows.Forms.Label();
			this.m_eTextBoxFax = new System.Windows.Forms.TextBox();
			this.m_lblMail = new System.Windows.Forms.Label();
			this.m_eTextBoxMail = new System.Windows.Forms.TextBox();
			this.m_ctlLogoGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
			this.m_ePictureBoxLogo = new System.Windows.Forms.PictureBox();
			this.m_eButtonReset = new Infragistics.Win.Misc.UltraButton();
			this.m_eButtonLoadLogo = new Infragistics.Win.Misc.UltraButton();
			this.m_ePictureBoxSmallIcon = new System.Windows.Forms.PictureBox();
			this.m_lblStoreIcon = new System.Windows.Forms.Label();
			this.m_ePictureBoxPreview = new System.Windows.Forms.PictureBox();
			((System.ComponentModel.ISupportInitialize)(this.m_ctlGeneralGroupBox)).BeginInit();
			this.m_ctlGeneralGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_ctlLogoGroupBox)).BeginInit();
			this.m_ctlLogoGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_ePictureBoxLogo)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.m_ePictureBoxSmallIcon)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.m_ePictureBoxPreview)).BeginInit();
			this.SuspendLayout();
			// 
			// m_eTextBoxName
			// 
			this.m_eTextBoxName.Location = new System.Drawing.Point(107, 22);
			this.m_eTextBoxName.Name = "m_eTextBoxName";
			this.m_eTextBoxName.Size = new System.Drawing.Size(218, 20);
			this.m_eTextBoxName.TabIndex = 4;
			// 
			// m_eTextBoxAddress1
			// 
			this.m_eTextBoxAddress1.Location = new System.Drawing.Point(107, 48);
			this.m_eTextBoxAddress1.Name = "m_eTextBoxAddress1";
			this.m_eTextBoxAddress1.Size = new System.Drawing.Size(218, 20);
			this.m_eTextBoxAddress1.TabIndex = 5;
			// 
			// m_eTextBoxAddress2
			// 
			this.m_eTextBoxAddress2.Location = new System.Drawing.Point(107, 74);
			this.m_eTextBoxAddress2.Name = "m_eTextBoxAddress2";
			this.m_eTextBoxAddress2.Size = new System.Drawing.Size(218, 20);
			this.m_eTextBoxAddress2.TabIndex = 6;
			// 
			// m_eTextBoxPostalCode
			// 
			this.m_eTextBoxPostalCode.Location = new System.Drawing.Point(107, 100);
			this.m_eTextBoxPostalCode.Name = "m_eTextBoxPostalCode";
			this.m_eTextBoxPostalCode.Size = new System.Drawing.Size(218, 20);
			this.m_eTextBoxPostalCode.TabIndex = 7;
			// 
			// m_lblName
			// 
			this.m_lblName.AutoSize = true;
			this.m_lblName.Location = new System.Drawing.Point(6, 25);
			this.m_lblName.Name = "m_lblName";
			this.m_lblName.Size = new System.Drawing.Size(35, 13);
			this.m_lblName.TabIndex = 5;
			this.m_lblName.Text = "Name:";
			// 
			// m_lbladdress1
			// 
			this.m_lbladdress1.AutoSize = true;
			this.m_lbladdress1.Location = new System.Drawing.Point(6, 51);
			this.m_lbladdress1.Name = "m_lbladdress1";
			this.m_lbladdress1.Size = new System.Drawing.Size(54, 13);
			this.m_lbladdress1.TabIndex = 6;
			this.m_lbladdress1.Text = "Address 1:";
			// 
			// m_lbladdress2
			// 
			this.m_lbladdress2.AutoSize = true;
			this.m_lbladdress2.Location = new System.Drawing.Point(6, 77);
			this.m_lbladdress2.Name = "m_lbladdress2";
			this.m_lbladdress2.Size = new System.Drawing.Size(54, 13);
			this.m_lbladdress2.TabIndex = 7;
			this.m_lbladdress2.Text = "Address 2:";
			// 
			// m_lblPostalCode
			// 
			this.m_lblPostalCode.AutoSize = true;
			this.m_lblPostalCode.Location = new System.Drawing.Point(6, 103);
			this.m_lblPostalCode.Name = "m_lblPostalCode";
			this.m_lblPostalCode.Size = new System.Drawing.Size(60, 13);
			this.m_lblPostalCode.TabIndex = 8;
			this.m_lblPostalCode.Text = "Postal code:";
			// 
			// m_lblTown
			// 
			this.m_lblTown.AutoSize = true;
			this.m_lblTown.Location = new System.Drawing.Point(6, 129);
			this.m_lblTown.Name = "m_lblTown";
			this.m_lblTown.Size = new System.Drawing.Size(21, 13);
			this.m_lblTown.TabIndex = 10;
			this.m_lblTown.Text = "Town";
			// 
			// m_eTextBoxTown
			// 
			this.m_eTextBoxTown.Location = new System.Drawing.Point(107, 126);
			this.m_eTextBoxTown.Name = "m_eTextBoxTown";
			this.m_eTextBoxTown.Size = new System.Drawing.Size(218, 20);
			this.m_eTextBoxTown.TabIndex = 8;
			// 
			// m_eTextBoxUrl
			// 
			this.m_eTextBoxUrl.Location = new System.Drawing.Point(107, 232);
			this.m_eTextBoxUrl.Name = "m_eTextBoxUrl";
			this.m_eTextBoxUrl.Size = new System.Drawing.Size(218, 20);
			this.m_eTextBoxUrl.TabIndex = 12;
			// 
			// m_eTextBoxPhone
			// 
			this.m_eTextBoxPhone.Location = new System.Drawing.Point(107, 180);
			this.m_eTextBoxPhone.Name = "m_eTextBoxPhone";
			this.m_eTextBoxPhone.Size = new System.Drawing.Size(218, 20);
			this.m_eTextBoxPhone.TabIndex = 10;
			// 
			// m_lblPhone
			// 
			this.m_lblPhone.AutoSize = true;
			this.m_lblPhone.Location = new System.Drawing.Point(6, 235);
			this.m_lblPhone.Name = "m_lblPhone";
			this.m_lblPhone.Size = new System.Drawing.Size(43, 13);
			this.m_lblPhone.TabIndex = 13;
			this.m_lblPhone.Text = "Url";
			// 
			// m_lblUrl
			// 
			this.m_lblUrl.AutoSize = true;
			this.m_lblUrl.Location = new System.Drawing.Point(6, 183);
			this.m_lblUrl.Name = "m_lblUrl";
			this.m_lblUrl.Size = new System.Drawing.Size(43, 13);
			this.m_lblUrl.TabIndex = 14;
			this.m_lblUrl.Text = "Phone";
			// 
			// m_lblCountry
			// 
			this.m_lblCountry.AutoSize = true;
			this.m_lblCountry.Location = new System.Drawing.Point(16, 184);
			this.m_lblCountry.Name = "m_lblCountry";
			this.m_lblCountry.Size = new System.Drawing.Size(194, 13);
			this.m_lblCountry.TabIndex = 15;
			this.m_lblCountry.Text = "Please select country and zipcode rule";
			// 
			// m_ctlGeneralGroupBox
			// 
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_eComboBoxCountry);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_lblBelow);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_lblFax);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_eTextBoxFax);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_lblMail);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_eTextBoxMail);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_lblName);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_eTextBoxName);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_lblUrl);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_eTextBoxAddress1);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_lblPhone);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_eTextBoxAddress2);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_eTextBoxPhone);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_eTextBoxPostalCode);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_eTextBoxUrl);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_lbladdress1);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_lblTown);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_lbladdress2);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_eTextBoxTown);
			this.m_ctlGeneralGroupBox.Controls.Add(this.m_lblPostalCode);
			this.m_ctlGeneralGroupBox.Location = new System.Drawing.Point(12, 12);
			this.m_ctlGeneralGroupBox.Name = "m_ctlGeneralGroupBox";
			this.m_ctlGeneralGroupBox.Size = new System.Drawing.Size(340, 287);
			this.m_ctlGeneralGroupBox.TabIndex = 16;
			this.m_ctlGeneralGroupBox.Text = "General data";
			// 
			// m_eComboBoxCountry
			// 
			this.m_eComboBoxCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.m_eComboBoxCountry.FormattingEnabled = true;
			this.m_eComboBoxCountry.Location = new System.Drawing.Point(107, 153);
			this.m_eComboBoxCountry.Name = "m_eComboBoxCountry";
			this.m_eComboBoxCountry.Size = new System.Drawing.Size(218, 21);
			this.m_eComboBoxCountry.TabIndex = 9;
			// 
			// m_lblBelow
			// 
			this.m_lblBelow.AutoSize = true;
			this.m_lblBelow.Location = new System.Drawing.Point(8, 155);
			this.m_lblBelow.Name = "m_lblBelow";
			this.m_lblBelow.Size = new System.Drawing.Size(31, 13);
			this.m_lblBelow.TabIndex = 19;
			this.m_lblBelow.Text = "Below";
			// 
			// m_lblFax
			// 
			this.m_lblFax.AutoSize = true;
			this.m_lblFax.Location = new System.Drawing.Point(6, 209);
			this.m_lblFax.Name = "m_lblFax";
			this.m_lblFax.Size = new System.Drawing.Size(24, 13);
			this.m_lblFax.TabIndex = 18;
			this.m_lblFax.Text = "Fax";
			// 
			// m_eTextBoxFax
			// 
			this.m_eTextBoxFax.Location = new System.Drawing.Point(107, 206);
			this.m_eTextBoxFax.Name = "m_eTextBoxFax";
			this.m_eTextBoxFax.Size = new System.Drawing.Size(218, 20);
			this.m_eTextBoxFax.TabIndex = 11;
			// 
			// m_lblMail
			// 
			this.m_lblMail.AutoSize = true;
			this.m_lblMail.Location = new System.Drawing.Point(6, 259);
			this.m_lblMail.Name = "m_lblMail";
			this.m_lblMail.Size = new System.Drawing.Size(36, 13);
			this.m_lblMail.TabIndex = 16;
			this.m_lblMail.Text = "Mail";
			// 
			// m_eTextBoxMail
			// 
			this.m_eTextBoxMail.Location = new System.Drawing.Point(107, 256);
			this.m_eTextBoxMail.Name = "m_eTextBoxMail";
			this.m_eTextBoxMail.Size = new System.Drawing.Size(218, 20);
			this.m_eTextBoxMail.TabIndex = 13;
			// 
			// m_ctlLogoGroupBox
			// 
			this.m_ctlLogoGroupBox.Controls.Add(this.m_ePictureBoxLogo);
			this.m_ctlLogoGroupBox.Controls.Add(this.m_eButtonReset);
			this.m_ctlLogoGroupBox.Controls.Add(this.m_eButtonLoadLogo);
			this.m_ctlLogoGroupBox.Controls.Add(this.m_ePictureBoxSmallIcon);
			this.m_ctlLogoGroupBox.Controls.Add(this.m_lblStoreIcon);
			this.m_ctlLogoGroupBox.Controls.Add(this.m_ePictureBoxPreview);
			this.m_ctlLogoGroupBox.Controls.Add(this.m_lblCountry);
			this.m_ctlLogoGroupBox.Location = new System.Drawing.Point(12, 305);
			this.m_ctlLogoGroupBox.Name = "m_ctlLogoGroupBox";
			this.m_ctlLogoGroupBox.Size = new System.Drawing.Size(340, 243);
			this.m_ctlLogoGroupBox.TabIndex = 17;
			this.m_ctlLogoGroupBox.Text = "Logo data";
			// 
			// m_ePictureBoxLogo
			// 
			this.m_ePictureBoxLogo.Location = new System.Drawing.Point(9, 19);
			this.m_ePictureBoxLogo.Name = "m_ePictureBoxLogo";
			this.m_ePictureBoxLogo.Size = new System.Drawing.Size(316, 92);
			this.m_ePictureBoxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.m_ePictureBoxLogo.TabIndex = 21;
			this.m_ePictureBoxLogo.TabStop = false;
			// 
			// m_eButtonReset
			// 
			this.m_eButtonReset.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2007RibbonButton;
			this.m_eButtonReset.Location = new System.Drawing.Point(302, 207);
			this.m_eButtonReset.Name = "m_eButtonReset";
			this.m_eButtonReset.Size = new System.Drawing.Size(32, 26);
			this.m_eButtonReset.TabIndex = 20;
			this.m_eButtonReset.Text = "...";
			this.m_eButtonReset.Click += new System.EventHandler(this.OnButtonReset);
			// 
			// m_eButtonLoadLogo
			// 
			this.m_eButtonLoadLogo.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2007RibbonButton;
			this.m_eButtonLoadLogo.Location = new System.Drawing.Point(230, 117);
			this.m_eButtonLoadLogo.Name = "m_eButtonLoadLogo";
			this.m_eButtonLoadLogo.Size = new System.Drawing.Size(95, 21);
			this.m_eButtonLoadLogo.TabIndex = 0;
			this.m_eButtonLoadLogo.Text = "load logo";
			this.m_eButtonLoadLogo.Click += new System.EventHandler(this.OnButtonLoadLogo);
			// 
			// m_ePictureBoxSmallIcon
			// 
			this.m_ePictureBoxSmallIcon.Location = new System.Drawing.Point(262, 217);
			this.m_ePictureBoxSmallIcon.Name = "m_ePictureBoxSmallIcon";
			this.m_ePictureBoxSmallIcon.Size = new System.Drawing.Size(16, 16);
			this.m_ePictureBoxSmallIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.m_ePictureBoxSmallIcon.TabIndex = 18;
			this.m_ePictureBoxSmallIcon.TabStop = false;
			// 
			// m_lblStoreIcon
			// 
			this.m_lblStoreIcon.AutoSize = true;
			this.m_lblStoreIcon.Location = new System.Drawing.Point(16, 213);
			this.m_lblStoreIcon.Name = "m_lblStoreIcon";
			this.m_lblStoreIcon.Size = new System.Drawing.Size(195, 13);
			this.m_lblStoreIcon.TabIndex = 17;
			this.m_lblStoreIcon.Text = "Logo as icon in product catalog tree view";
			// 
			// m_ePictureBoxPreview
			// 
			this.m_ePictureBoxPreview.Location = new System.Drawing.Point(230, 156);
			this.m_ePictureBoxPreview.Name = "m_ePictureBoxPreview";
			this.m_ePictureBoxPreview.Size = new System.Drawing.Size(48, 48);
			this.m_ePictureBoxPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.m_ePictureBoxPreview.TabIndex = 16;
			this.m_ePictureBoxPreview.TabStop = false;
			// 
			// ProducerDataDlg
			// 
			this.ClientSize = new System.Drawing.Size(394, 560);
			this.Controls.Add(this.m_ctlLogoGroupBox);
			this.Controls.Add(this.m_ctlGeneralGroupBox);
			this.Name = "ProducerDataDlg";
			this.Text = "Modify distributor information";
			this.FinishedDialog += new Brivelin.CyGUI.Base.CyFinishDialogEventHandler(this.OnFinishedDialog);
			this.Controls.SetChildIndex(this.m_ctlGeneralGroupBox, 0);
			this.Controls.SetChildIndex(this.m_ctlLogoGroupBox, 0);
			((System.ComponentModel.ISupportInitialize)(this.m_ctlGeneralGroupBox)).EndInit();
			this.m_ctlGeneralGroupBox.ResumeLayout(false);
			this.m_ctlGeneralGroupBox.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_ctlLogoGroupBox)).EndInit();
			this.m_ctlLogoGroupBox.ResumeLayout(false);
			this.m_ctlLogoGroupBox.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_ePictureBoxLogo)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.m_ePictureBoxSmallIcon)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.m_ePictureBoxPreview)).EndInit();
			this.ResumeLayout(false);

		}

		/// <summary>
		/// Die zu verwendenden Ressourcen bereinigen.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// The container may be null, since nothing in this class assigns it.
			if( disposing && this.components != null )
			{
				this.components.Dispose();
			}
			base.Dispose( disposing );
		}
		#region Constructor
		/// <summary>
		/// info must not be null, because its properties are read directly.
		/// </summary>
		public ProducerDataDlg(Brivelin.CyGUI.Controls.CatalogTreeView.CatalogTreeNodeProducer info)
		{
			InitializeComponent();

			m_info = info;

			this.m_eTextBoxName.Text = info.Name;
			this.m_eTextBoxAddress1.Text = info.Address1;
			this.m_eTextBoxAddress2.Text = info.Address2;
			this.m_eTextBoxPostalCode.Text = info.PostalCode;
			this.m_eTextBoxTown.Text = info.Town;

			this.m_eTextBoxUrl.Text = info.Url;
			this.m_eTextBoxMail.Text = info.MailAddress;
			this.m_ePictureBoxSmallIcon.Image = info.SmallIcon;
			this.m_ePictureBoxLogo.Image = info.Logo;
			this.m_eTextBoxPhone.Text = info.Phone;
			this.m_eTextBoxFax.Text = info.Fax;

			this.m_eComboBoxCountry.SelectedItem = info.Country;

      ArrayList cults = new ArrayList();

      CultureInfo [] sCultures = CultureInfo.GetCultures(CultureTypes.AllCultures);
      for (int i = 0; i < sCultures.Length; i++)
      {
        // Neutral cultures carry no region and the invariant culture has an empty name; RegionInfo
        // rejects both, so they are skipped.
        if (!sCultures[i].IsNeutralCulture)
        {
          if (!sCultures[i].Name.Equals(String.Empty))
          {
            RegionInfo r = new RegionInfo(sCultures[i].Name);
            cults.Add(r.DisplayName);
          }
        }
      }

      // Sorting before adding keeps the list alphabetical; duplicate names end up adjacent and are
      // filtered below.
      cults.Sort();

      foreach (string s in cults)
      {
        // Several cultures map to one region, e.g. en-US and es-US both map to region US, so each
        // name is added once.
        if (!m_eComboBoxCountry.Items.Contains(s))
        {
          m_eComboBoxCountry.Items.Add(s);
        }
      }

      // A null or empty country falls through to the current culture's region name.
      if (info.Country != null)
      {
        if (!info.Country.Equals(string.Empty))
        {
          m_eComboBoxCountry.SelectedItem = info.Country;
          return;
        }
      }

      m_eComboBoxCountry.SelectedItem = new RegionInfo(Application.CurrentCulture.Name).DisplayName;
    }

		private void OnFinishedDialog(object sender, CyFinishDialogEventArgs e)
		{
			// Any other result leaves the node's text fields as they were.
			if(e.Result == DialogResult.OK)
			{
				this.m_info.Name = this.m_eTextBoxName.Text;
				this.m_info.Address1 = this.m_eTextBoxAddress1.Text;
				this.m_info.Address2 = this.m_eTextBoxAddress2.Text;
				this.m_info.PostalCode = this.m_eTextBoxPostalCode.Text;
				this.m_info.Town = this.m_eTextBoxTown.Text;
				// Keeps the node's country if no item is selected.
				if (this.m_eComboBoxCountry.SelectedItem != null)
					this.m_info.Country = this.m_eComboBoxCountry.SelectedItem.ToString();

				this.m_info.Url = this.m_eTextBoxUrl.Text;
				this.m_info.MailAddress = this.m_eTextBoxMail.Text;
				this.m_info.Phone = this.m_eTextBoxPhone.Text;
				// These picture boxes hold the node's images from the constructor or from the load
				// buttons, so OK writes back those same images.
				this.m_info.SmallIcon = this.m_ePictureBoxSmallIcon.Image;
				this.m_info.Logo = this.m_ePictureBoxLogo.Image;
				this.m_info.Fax = this.m_eTextBoxFax.Text;
			}
		}
		#endregion	

    /// <summary>
    /// Loads a logo image from a file chosen in the database folder and sets it on the node right
    /// away, so it stays on the node even if the dialog is cancelled.
    /// </summary>
    private void OnButtonLoadLogo(object sender, System.EventArgs e)
    {
      CyOpenFileDialog dialog = new CyOpenFileDialog(CyFileType.Image, IOManager.IORegistry [CyFileType.Image].Loaders);
      dialog.InitialFolder = new FileSystemFolder(GlobalConfig.DatabasePath);

      if (dialog.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
      {
        // Copying into a new Bitmap and then disposing the loaded image releases the file that
        // Image.FromFile keeps open.
        using (Image loaded = Image.FromFile (dialog.ChosenFile))
        {
          m_info.Logo = new Bitmap (loaded);
        }
        this.m_ePictureBoxLogo.Image = this.m_info.Logo;
      }
    }

    /// <summary>
    /// Same steps as OnButtonLoadLogo, but sets the node's small icon.
    /// </summary>
    private void OnButtonReset(object sender, System.EventArgs e)
    {
      CyOpenFileDialog dialog = new CyOpenFileDialog(CyFileType.Image, IOManager.IORegistry [CyFileType.Image].Loaders);
      dialog.InitialFolder = new FileSystemFolder(GlobalConfig.DatabasePath);

      if (dialog.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
      {
        using (Image loaded = Image.FromFile (dialog.ChosenFile))
        {
          m_info.SmallIcon = new Bitmap (loaded);
        }
        this.m_ePictureBoxSmallIcon.Image = this.m_info.SmallIcon;
      }

    }
    #region Interface
		private System.Windows.Forms.TextBox m_eTextBoxName;

		private System.Windows.Forms.TextBox m_eTextBoxAddress1;

		private System.Windows.Forms.TextBox m_eTextBoxAddress2;

		private System.Windows.Forms.TextBox m_eTextBoxPostalCode;

		private System.Windows.Forms.Label m_lblName;
		private System.Windows.Forms.Label m_lbladdress1;
		private System.Windows.Forms.Label m_lbladdress2;
		private System.Windows.Forms.Label m_lblPostalCode;
		private System.Windows.Forms.Label m_lblTown;

		private System.Windows.Forms.TextBox m_eTextBoxTown;

		
		private System.Windows.Forms.TextBox m_eTextBoxUrl;
		
		private System.Windows.Forms.TextBox m_eTextBoxPhone;
		

		private System.Windows.Forms.Label m_lblPhone;
		private System.Windows.Forms.Label m_lblUrl;
		private System.Windows.Forms.Label m_lblCountry;
		
		private Infragistics.Win.Misc.UltraGroupBox m_ctlGeneralGroupBox;
		private Infragistics.Win.Misc.UltraGroupBox m_ctlLogoGroupBox;
		
		private System.Windows.Forms.PictureBox m_ePictureBoxLogo;

		private System.Windows.Forms.PictureBox m_ePictureBoxSmallIcon;

		private System.Windows.Forms.Label m_lblStoreIcon;
		
		private Infragistics.Win.Misc.UltraButton m_eButtonReset;
		private Infragistics.Win.Misc.UltraButton m_eButtonLoadLogo;
		private System.Windows.Forms.Label m_lblBelow;
		private System.Windows.Forms.Label m_lblFax;
		private System.Windows.Forms.TextBox m_eTextBoxFax;
		private System.Windows.Forms.Label m_lblMail;
		private System.Windows.Forms.TextBox m_eTextBoxMail;
		private System.Windows.Forms.ComboBox m_eComboBoxCountry;
		private System.Windows.Forms.PictureBox m_ePictureBoxPreview;
		#endregion
	}
}
