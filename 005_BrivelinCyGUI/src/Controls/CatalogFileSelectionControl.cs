/*
 * Holds a CatalogCategoryListView and a "use object size" check box whose state is stored in the
 * DefaultData configuration category. The constructor reads the saved option, and each change of
 * the check box writes it back and persists it. The Category setter forwards to the list view and
 * decides whether the check box applies: from the file-type category's AllowUseObjectSize flag if
 * one is set, otherwise only for Objects and AECElements. The layout handler hides the box and
 * stretches the list when it does not apply.
 */
#region Using Directives

using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

#endregion

namespace Brivelin.CyGUI.Controls
	{
	public class CatalogFileSelectionControl : System.Windows.Forms.UserControl
		{
		#region Private Fields

		private System.Windows.Forms.Panel panel1;
		private CatalogCategoryListView m_CatalogCategoryListView;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkUseObjectSize;
 		private System.Windows.Forms.Label lblSelectAnImage;
 		private System.ComponentModel.IContainer components;
 		/// <summary>
 		/// This stays false until Category is set, so UseObjectSize returns false and the check box
 		/// is hidden before then.
 		/// </summary>
 		private bool allowUseObjectSizeChange = false;

 		public CatalogFileSelectionControl()
			{
			InitializeComponent();

			string configCatName = GlobalConfig.GetCategoryName( CyConfigCategoryType.DefaultData, this );

			CyConfigCategory configCat;

			configCat = GlobalConfig.Categories[ configCatName ];
				
			if ( configCat != null )
				{
				// The option is found by a resource-string name, and a missing option or null
				// value leaves the box checked.
				CyConfigOption option = configCat.Options[ ResourceHelper.GetString("GUI_FileSelectionControl_UseObjectSizeOptionName") ];

				if ( option != null && option.Value != null )
					chkUseObjectSize.Checked = (bool)option.Value;
				else
					chkUseObjectSize.Checked = true; // Default to checked
				}
			else
				{
				chkUseObjectSize.Checked = true; // Default to checked
				}
			
			}
		#endregion
		
		#region Dispose

		protected override void Dispose( bool disposing )
			{
			if( disposing )
				{
				if( components != null )
					components.Dispose();
				}

			base.Dispose( disposing );
			}
		#endregion
		
		#region Public Properties

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public CatalogCategoryListView CategoryListView
			{
			get
				{
				return m_CatalogCategoryListView;
				}
			}

		[DefaultValue( CatalogCategoryType.Textures )]
		[Browsable(true)]
		[Description("The current category shown by this control.")]
		public CatalogCategoryType Category
			{
			get
				{
				return m_CatalogCategoryListView.Category;
				}

			set
				{
				m_CatalogCategoryListView.Category = value;
				// The flag is recomputed only here, so a FileTypeCategory set on the list view
				// after Category does not change it until Category is set again.
				if ( m_CatalogCategoryListView.FileTypeCategory != null )
					allowUseObjectSizeChange = ( m_CatalogCategoryListView.FileTypeCategory.Flags & Brivelin.PrilaZo.IO.FileTypeCategoryFlags.AllowUseObjectSize ) != 0;
				else
					allowUseObjectSizeChange = m_CatalogCategoryListView.Category == CatalogCategoryType.AECElements || m_CatalogCategoryListView.Category == CatalogCategoryType.Objects;
				}
			}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool UseObjectSize
			{
			get
				{
				// When the option does not apply, the result is false whatever the box shows.
				if (allowUseObjectSizeChange)
					return chkUseObjectSize.Checked;
				else
					return false;
				}
			}
		#endregion
		
		#region OnLayout & chkUseObjectSize_CheckedChanged

		private void CatalogFileDialog_Layout(object sender, System.Windows.Forms.LayoutEventArgs e)
			{
			SuspendLayout();

			// The list keeps a 4-pixel gap. For example, with the check box at Top 200 and the
			// list at Top 10, the height becomes 186.
			if (allowUseObjectSizeChange)
				m_CatalogCategoryListView.Height = chkUseObjectSize.Top - m_CatalogCategoryListView.Top - 4;
			else
				m_CatalogCategoryListView.Height = Height - m_CatalogCategoryListView.Top - 4;
			m_CatalogCategoryListView.Width = Width - m_CatalogCategoryListView.Left - 4;
			chkUseObjectSize.Visible = allowUseObjectSizeChange;

			ResumeLayout();
			}
		
		private void chkUseObjectSize_CheckedChanged(object sender, System.EventArgs e)
			{
			string configCatName = GlobalConfig.GetCategoryName( CyConfigCategoryType.DefaultData, this );

			CyConfigCategory configCat;

			// Unlike the constructor, both lookups pass true as a second argument. PersistChanges
			// runs even when no option was returned.
			configCat = GlobalConfig.Categories[ configCatName, true ];
				
			if ( configCat != null )
				{
				CyConfigOption option = configCat.Options[ ResourceHelper.GetString("GUI_FileSelectionControl_UseObjectSizeOptionName"), true ];

				if ( option != null )
					option.Value = chkUseObjectSize.Checked;

				configCat.Configuration.PersistChanges();
				}
			}
		#endregion
		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
			{
			this.components = new System.ComponentModel.Container();
 			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(CatalogFileSelectionControl));
 			this.panel1 = new System.Windows.Forms.Panel();
 			this.lblSelectAnImage = new System.Windows.Forms.Label();
 			this.m_CatalogCategoryListView = new Brivelin.CyGUI.Controls.CatalogCategoryListView(this.components);
 			this.chkUseObjectSize = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
 			this.panel1.SuspendLayout();
 			((System.ComponentModel.ISupportInitialize)(this.m_CatalogCategoryListView)).BeginInit();
 			this.SuspendLayout();
 			// 
 			// panel1
 			// 
 			this.panel1.AccessibleDescription = resources.GetString("panel1.AccessibleDescription");
 			this.panel1.AccessibleName = resources.GetString("panel1.AccessibleName");
 			this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("panel1.Anchor")));
 			this.panel1.AutoScroll = ((bool)(resources.GetObject("panel1.AutoScroll")));
 			this.panel1.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("panel1.AutoScrollMargin")));
 			this.panel1.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("panel1.AutoScrollMinSize")));
 			this.panel1.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("panel1.BackgroundImage")));
 			this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
 			this.panel1.Controls.Add(this.lblSelectAnImage);
 			this.panel1.Controls.Add(this.m_CatalogCategoryListView);
 			this.panel1.Controls.Add(this.chkUseObjectSize);
 			this.panel1.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("panel1.Dock")));
 			this.panel1.Enabled = ((bool)(resources.GetObject("panel1.Enabled")));
 			this.panel1.Font = ((System.Drawing.Font)(resources.GetObject("panel1.Font")));
 			this.panel1.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("panel1.ImeMode")));
 			this.panel1.Location = ((System.Drawing.Point)(resources.GetObject("panel1.Location")));
 			this.panel1.Name = "panel1";
 			this.panel1.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("panel1.RightToLeft")));
 			this.panel1.Size = ((System.Drawing.Size)(resources.GetObject("panel1.Size")));
 			this.panel1.TabIndex = ((int)(resources.GetObject("panel1.TabIndex")));
 			this.panel1.Text = resources.GetString("panel1.Text");
 			this.panel1.Visible = ((bool)(resources.GetObject("panel1.Visible")));
 			// 
 			// lblSelectAnImage
 			// 
 			this.lblSelectAnImage.AccessibleDescription = resources.GetString("lblSelectAnImage.AccessibleDescription");
 			this.lblSelectAnImage.AccessibleName = resources.GetString("lblSelectAnImage.AccessibleName");
 			this.lblSelectAnImage.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("lblSelectAnImage.Anchor")));
 			this.lblSelectAnImage.AutoSize = ((bool)(resources.GetObject("lblSelectAnImage.AutoSize")));
 			this.lblSelectAnImage.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("lblSelectAnImage.Dock")));
 			this.lblSelectAnImage.Enabled = ((bool)(resources.GetObject("lblSelectAnImage.Enabled")));
 			this.lblSelectAnImage.Font = ((System.Drawing.Font)(resources.GetObject("lblSelectAnImage.Font")));
 			this.lblSelectAnImage.Image = ((System.Drawing.Image)(resources.GetObject("lblSelectAnImage.Image")));
 			this.lblSelectAnImage.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("lblSelectAnImage.ImageAlign")));
 			this.lblSelectAnImage.ImageIndex = ((int)(resources.GetObject("lblSelectAnImage.ImageIndex")));
 			this.lblSelectAnImage.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("lblSelectAnImage.ImeMode")));
 			this.lblSelectAnImage.Location = ((System.Drawing.Point)(resources.GetObject("lblSelectAnImage.Location")));
 			this.lblSelectAnImage.Name = "lblSelectAnImage";
 			this.lblSelectAnImage.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("lblSelectAnImage.RightToLeft")));
 			this.lblSelectAnImage.Size = ((System.Drawing.Size)(resources.GetObject("lblSelectAnImage.Size")));
 			this.lblSelectAnImage.TabIndex = ((int)(resources.GetObject("lblSelectAnImage.TabIndex")));
 			this.lblSelectAnImage.Text = resources.GetString("lblSelectAnImage.Text");
 			this.lblSelectAnImage.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("lblSelectAnImage.TextAlign")));
 			this.lblSelectAnImage.Visible = ((bool)(resources.GetObject("lblSelectAnImage.Visible")));
 			// 
 			// m_CatalogCategoryListView
 			// 
 			this.m_CatalogCategoryListView.AccessibleDescription = resources.GetString("m_CatalogCategoryListView.AccessibleDescription");
 			this.m_CatalogCategoryListView.AccessibleName = resources.GetString("m_CatalogCategoryListView.AccessibleName");
 			this.m_CatalogCategoryListView.Alignment = ((System.Windows.Forms.ListViewAlignment)(resources.GetObject("m_CatalogCategoryListView.Alignment")));
 			this.m_CatalogCategoryListView.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("m_CatalogCategoryListView.Anchor")));
 			this.m_CatalogCategoryListView.AutoUpdate = true;
 			this.m_CatalogCategoryListView.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("m_CatalogCategoryListView.BackgroundImage")));
 			this.m_CatalogCategoryListView.CatalogView = CatalogViewType.LargeItems;
 			this.m_CatalogCategoryListView.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("m_CatalogCategoryListView.Dock")));
 			this.m_CatalogCategoryListView.Enabled = ((bool)(resources.GetObject("m_CatalogCategoryListView.Enabled")));
 			this.m_CatalogCategoryListView.Font = ((System.Drawing.Font)(resources.GetObject("m_CatalogCategoryListView.Font")));
 			this.m_CatalogCategoryListView.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("m_CatalogCategoryListView.ImeMode")));
 			this.m_CatalogCategoryListView.LabelWrap = ((bool)(resources.GetObject("m_CatalogCategoryListView.LabelWrap")));
 			this.m_CatalogCategoryListView.Location = ((System.Drawing.Point)(resources.GetObject("m_CatalogCategoryListView.Location")));
 			this.m_CatalogCategoryListView.Name = "m_CatalogCategoryListView";
 			this.m_CatalogCategoryListView.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("m_CatalogCategoryListView.RightToLeft")));
 			this.m_CatalogCategoryListView.Size = ((System.Drawing.Size)(resources.GetObject("m_CatalogCategoryListView.Size")));
 			this.m_CatalogCategoryListView.TabIndex = ((int)(resources.GetObject("m_CatalogCategoryListView.TabIndex")));
 			this.m_CatalogCategoryListView.Text = resources.GetString("m_CatalogCategoryListView.Text");
 			this.m_CatalogCategoryListView.Visible = ((bool)(resources.GetObject("m_CatalogCategoryListView.Visible")));
 			// 
 			// chkUseObjectSize
 			// 
 			this.chkUseObjectSize.AccessibleDescription = resources.GetString("chkUseObjectSize.AccessibleDescription");
 			this.chkUseObjectSize.AccessibleName = resources.GetString("chkUseObjectSize.AccessibleName");
 			this.chkUseObjectSize.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("chkUseObjectSize.Anchor")));
 			this.chkUseObjectSize.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("chkUseObjectSize.BackgroundImage")));
 			this.chkUseObjectSize.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("chkUseObjectSize.Dock")));
 			this.chkUseObjectSize.Enabled = ((bool)(resources.GetObject("chkUseObjectSize.Enabled")));
 			this.chkUseObjectSize.Font = ((System.Drawing.Font)(resources.GetObject("chkUseObjectSize.Font")));
 			this.chkUseObjectSize.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("chkUseObjectSize.ImeMode")));
 			this.chkUseObjectSize.Location = ((System.Drawing.Point)(resources.GetObject("chkUseObjectSize.Location")));
 			this.chkUseObjectSize.Name = "chkUseObjectSize";
 			this.chkUseObjectSize.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("chkUseObjectSize.RightToLeft")));
 			this.chkUseObjectSize.Size = ((System.Drawing.Size)(resources.GetObject("chkUseObjectSize.Size")));
 			this.chkUseObjectSize.TabIndex = ((int)(resources.GetObject("chkUseObjectSize.TabIndex")));
 			this.chkUseObjectSize.Text = resources.GetString("chkUseObjectSize.Text");
 			this.chkUseObjectSize.Visible = ((bool)(resources.GetObject("chkUseObjectSize.Visible")));
 			this.chkUseObjectSize.CheckedChanged += new System.EventHandler(this.chkUseObjectSize_CheckedChanged);
 			// 
 			// CatalogFileSelectionControl
 			// 
 			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
 			this.AccessibleName = resources.GetString("$this.AccessibleName");
 			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
 			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
 			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
 			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
 			this.Controls.Add(this.panel1);
 			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
 			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
 			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
 			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
 			this.Name = "CatalogFileSelectionControl";
 			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
 			this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
 			this.Layout += new System.Windows.Forms.LayoutEventHandler(this.CatalogFileDialog_Layout);
 			this.panel1.ResumeLayout(false);
 			((System.ComponentModel.ISupportInitialize)(this.m_CatalogCategoryListView)).EndInit();
 			this.ResumeLayout(false);
 
		}
		#endregion
		}
}
