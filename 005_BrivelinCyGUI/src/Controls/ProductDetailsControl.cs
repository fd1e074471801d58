using System;
using System.Windows.Forms;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Files;

namespace Brivelin.CyGUI.Controls
{
	/// <summary>
	/// Summary description for ProductDetailsControl.
	/// </summary>
	public class ProductDetailsControl : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// These fields back the public properties only; SetChunkInfo and SetProductDetails write
		/// straight to the child controls and leave them unchanged.
		/// </summary>
		private string product;
		private string productLink;
		private string productLinkText;
		private string company;
		private string companyLink;
		private string companyLinkText;
		private byte[] pdfData;
		private System.ComponentModel.IContainer components;

		public ProductDetailsControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Fills this <see cref="ProductDetailsControl"/> with information gathered
		/// from the <see cref="IFileChunkList"/> specified.
		/// </summary>
		/// <param name="objectInfo">The <see cref="IFileChunkList"/> instance to analyse.</param>
		public void SetChunkInfo(IFileChunkList objectInfo)
		{
			// A null list leaves the control as it is; a non-null one is scanned fully, so a later
			// chunk of the same ID overwrites an earlier one.
			if (objectInfo==null)
				return;

			foreach (FileChunk fc in objectInfo)
			{
				if (fc.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_PDF)
				{
					this.pdfChunkButton1.PdfChunk = fc;
				}
				else if (fc.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_INFO)
				{
					// An info chunk that decodes to null is skipped, leaving the current labels in
					// place.
					CygFileInfo info = CygFile.DecodeInfoChunk(fc);
					if (info!=null)
					{
						this.cL2ProductName.Text = info.Product;
						this.cLLProductLink.SetValues(info.ProductLink, info.ProductLinkText);
						this.aL3CompanyName.Text = info.Company;
						this.cLLCompanyLink.SetValues(info.CompanyLink, info.CompanyLinkText);
					}
				}
			}
		}

		/// <summary>
		/// Fills this <see cref="ProductDetailsControl"/> with information gathered
		/// from the <see cref="IProductDetails"/> interface.
		/// </summary>
		/// <param name="productDetails">The <see cref="IProductDetails"/> interface to query.</param>
		public void SetProductDetails(IProductDetails productDetails)
		{
			// Without PDF data the button keeps whatever chunk it had before.
			if (productDetails.PdfData!=null)
				this.pdfChunkButton1.PdfChunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_PDF, productDetails.PdfData);

			// productDetails must not be null; unlike SetChunkInfo there is no null check.
			this.cL2ProductName.Text = productDetails.Product;
			this.cLLProductLink.SetValues(productDetails.ProductLink, productDetails.ProductLinkText);
			this.aL3CompanyName.Text = productDetails.Company;
			this.cLLCompanyLink.SetValues(productDetails.CompanyLink, productDetails.CompanyLinkText);
		}

		/// <summary>
		/// Gets or sets the product name.
		/// </summary>
		public string Product
		{
			get
			{
				return this.product;
			}
			set
			{
				this.product = value;
			}
		}

		/// <summary>
		/// Gets or sets the URL of the product information.
		/// </summary>
		public string ProductLink
		{
			get
			{
				return this.productLink;
			}
			set
			{
				this.productLink = value;
				// A null or empty link text is replaced by the link itself, so the URL is shown.
				// Once filled, later link changes do not refresh the text.
				if (this.productLinkText==null || this.productLinkText==string.Empty)
					this.productLinkText = this.productLink;
				// The label is updated only when the link is set; setting ProductLinkText alone
				// does not refresh it, so set the text before the link.
				this.cLLProductLink.SetValues(this.productLink, this.productLinkText);
			}
		}

		/// <summary>
		/// Gets or sets the text to display for the product link.
		/// </summary>
		public string ProductLinkText
		{
			get
			{
				return this.productLinkText;
			}
			set
			{
				this.productLinkText = value;
			}
		}

		/// <summary>
		/// Gets or sets the company name.
		/// </summary>
		public string Company
		{
			get
			{
				return this.company;
			}
			set
			{
				this.company = value;
			}
		}

		/// <summary>
		/// Gets or sets the URL of the company website.
		/// </summary>
		public string CompanyLink
		{
			get
			{
				return this.companyLink;
			}
			set
			{
				this.companyLink = value;
				// Unlike ProductLink, an empty text is not replaced by the URL here.
				this.cLLCompanyLink.SetValues(this.companyLink, this.companyLinkText);
			}
		}

		/// <summary>
		/// Gets or sets the text to display for the company link.
		/// </summary>
		public string CompanyLinkText
		{
			get
			{
				return this.companyLinkText;
			}
			set
			{
				this.companyLinkText = value;
			}
		}

		/// <summary>
		/// Gets or sets the PDF document data.
		/// </summary>
		public byte[] PdfData
		{
			get
			{
				return this.pdfData;
			}
			set
			{
				this.pdfData = value;
			}
		}

		private void ProductDetailsControl_Resize(object sender, EventArgs e)
		{
			// The group box is kept the same size as the control on every size change; it has no
			// docking.
			cGB1ProductDetails.Size=this.Size;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProductDetailsControl));
			this.cGB1ProductDetails = new System.Windows.Forms.GroupBox();
			this.pdfChunkButton1 = new PdfChunkButton();
			this.cLLCompanyLink = new CyLinkLabel();
			this.cLLProductLink = new CyLinkLabel();
			this.cL1Product = new System.Windows.Forms.Label();
			this.aL4CompanyLink = new System.Windows.Forms.Label();
			this.aL3CompanyName = new System.Windows.Forms.Label();
			this.aL2Company = new System.Windows.Forms.Label();
			this.cL2ProductName = new System.Windows.Forms.Label();
			this.aL1ProductLink = new System.Windows.Forms.Label();
			this.cGB1ProductDetails.SuspendLayout();
			this.SuspendLayout();
			// 
			// cGB1ProductDetails
			// 
			this.cGB1ProductDetails.Controls.Add(this.pdfChunkButton1);
			this.cGB1ProductDetails.Controls.Add(this.cLLCompanyLink);
			this.cGB1ProductDetails.Controls.Add(this.cLLProductLink);
			this.cGB1ProductDetails.Controls.Add(this.cL1Product);
			this.cGB1ProductDetails.Controls.Add(this.aL4CompanyLink);
			this.cGB1ProductDetails.Controls.Add(this.aL3CompanyName);
			this.cGB1ProductDetails.Controls.Add(this.aL2Company);
			this.cGB1ProductDetails.Controls.Add(this.cL2ProductName);
			this.cGB1ProductDetails.Controls.Add(this.aL1ProductLink);
			resources.ApplyResources(this.cGB1ProductDetails, "cGB1ProductDetails");
			this.cGB1ProductDetails.Name = "cGB1ProductDetails";
			// 
			// pdfChunkButton1
			// 
			resources.ApplyResources(this.pdfChunkButton1, "pdfChunkButton1");
			this.pdfChunkButton1.Name = "pdfChunkButton1";
			// 
			// cLLCompanyLink
			// 
			resources.ApplyResources(this.cLLCompanyLink, "cLLCompanyLink");
			this.cLLCompanyLink.Name = "cLLCompanyLink";
			// 
			// cLLProductLink
			// 
			resources.ApplyResources(this.cLLProductLink, "cLLProductLink");
			this.cLLProductLink.Name = "cLLProductLink";
			// 
			// cL1Product
			// 
			resources.ApplyResources(this.cL1Product, "cL1Product");
			this.cL1Product.BackColor = System.Drawing.Color.Transparent;
			this.cL1Product.Name = "cL1Product";
			// 
			// aL4CompanyLink
			// 
			resources.ApplyResources(this.aL4CompanyLink, "aL4CompanyLink");
			this.aL4CompanyLink.BackColor = System.Drawing.Color.Transparent;
			this.aL4CompanyLink.Name = "aL4CompanyLink";
			// 
			// aL3CompanyName
			// 
			resources.ApplyResources(this.aL3CompanyName, "aL3CompanyName");
			this.aL3CompanyName.BackColor = System.Drawing.Color.Transparent;
			this.aL3CompanyName.Name = "aL3CompanyName";
			// 
			// aL2Company
			// 
			resources.ApplyResources(this.aL2Company, "aL2Company");
			this.aL2Company.BackColor = System.Drawing.Color.Transparent;
			this.aL2Company.Name = "aL2Company";
			// 
			// cL2ProductName
			// 
			resources.ApplyResources(this.cL2ProductName, "cL2ProductName");
			this.cL2ProductName.BackColor = System.Drawing.Color.Transparent;
			this.cL2ProductName.Name = "cL2ProductName";
			// 
			// aL1ProductLink
			// 
			resources.ApplyResources(this.aL1ProductLink, "aL1ProductLink");
			this.aL1ProductLink.BackColor = System.Drawing.Color.Transparent;
			this.aL1ProductLink.Name = "aL1ProductLink";
			// 
			// ProductDetailsControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.Transparent;
			this.Controls.Add(this.cGB1ProductDetails);
			this.Name = "ProductDetailsControl";
			this.SizeChanged += new System.EventHandler(this.ProductDetailsControl_Resize);
			this.cGB1ProductDetails.ResumeLayout(false);
			this.cGB1ProductDetails.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

		private System.Windows.Forms.GroupBox cGB1ProductDetails;
		private PdfChunkButton pdfChunkButton1;
		private CyLinkLabel cLLCompanyLink;
		private CyLinkLabel cLLProductLink;
		private System.Windows.Forms.Label cL1Product;
		private System.Windows.Forms.Label aL4CompanyLink;
		private System.Windows.Forms.Label aL3CompanyName;
		private System.Windows.Forms.Label aL2Company;
		private System.Windows.Forms.Label cL2ProductName;
		private System.Windows.Forms.Label aL1ProductLink;
	}
}
