/*
 * A drop-down button that shows the chosen catalog file's name and opens a
 * CatalogFileSelectionControl popup for picking another file. The popup control is created the
 * first time the popup opens and is given the stored category and file-type category; after that,
 * the Category and FileTypeCategory setters forward to it directly. Double-clicking an item that
 * is not a folder sets File, which updates the button text and raises FileChanged with the popup's
 * UseObjectSize. Pressing Escape closes the popup.
 */
#region Using Directives

using System;
using System.IO;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;

#endregion

namespace Brivelin.CyGUI.Controls
	{
	[ToolboxItem( true )]
    [DefaultEvent("FileChanged")]
	public class CatalogFileSelector : System.Windows.Forms.UserControl, ISupportInitialize
		{
		#region Private Fields

		private string file;
		private CatalogCategoryType category = CatalogCategoryType.Textures;
		private IFileTypeCategory subCategory = null;
		private UltraDropDownButton catalogFileSelector;
		private UltraPopupControlContainer popupControlContainer;
		/// <summary>
		/// This stays null until the popup first opens. Until then the setters only store values
		/// and File raises no FileChanged.
		/// </summary>
		private CatalogFileSelectionControl m_CatalogFileSelectionControl = null;
		private System.ComponentModel.IContainer components;
		
		#endregion

		#region Public Events

		[Description("Occurs when the user selected a file.")]
		public event FileChangedEventHandler FileChanged;
		
		#endregion
		
		#region Initialization & Disposal

		public CatalogFileSelector()
			{
 			InitializeComponent();

			catalogFileSelector.PopupItem = popupControlContainer;
			}

		protected override void Dispose( bool disposing )
			{
			if( disposing )
				{
				if( components != null )
					components.Dispose();
				// The popup control is not added to components, so it is disposed here explicitly.
				if( m_CatalogFileSelectionControl != null )
					m_CatalogFileSelectionControl.Dispose();
				}
			base.Dispose( disposing );
			}

		#endregion
				
		#region ISupportInitialize Initialize & End

		public void BeginInit()
			{
			}

		public void EndInit()
			{
			}
		#endregion
		
		#region Public Properties

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string File
			{
			get
				{
				return file;
				}

			set
				{
				// There is no equality check, so assigning the same file updates the text and
				// raises FileChanged again.
				file = value;

				if ( !String.IsNullOrEmpty( file ) )
					{
					// The button text comes from the preview name, read through the current
					// category's register. If there is no preview, it falls back to the file name
					// without extension, e.g. "C:\tex\brick.png" gives "brick"; null or empty
					// shows the resource "none" text.
					IORegister ior = CatalogCategoryListView.GetIORegister( category, subCategory );
					PreviewInfo pi = BrivelinFile.CreatePreviewInfo( file, ior );
					if ( pi != null )
						{
						catalogFileSelector.Text = pi.Name;
						pi.Dispose();
						}
					else
						catalogFileSelector.Text = Path.GetFileNameWithoutExtension( file );
					}
				else
					catalogFileSelector.Text = ResourceHelper.GetString( "Generic.NoneBracketedText" );
				
				// The event carries UseObjectSize, so it is raised only once the popup control
				// exists.
				if ( m_CatalogFileSelectionControl != null )
					FireFileChanged( new FileChangedEventArgs( file, m_CatalogFileSelectionControl.UseObjectSize ) );
				}
			}

		[Description("The current category shown by this control.")]
		[DefaultValue( CatalogCategoryType.Textures )]
		[Browsable(true)]
		public CatalogCategoryType Category
			{
			get
				{
				return category;
				}

			set
				{
				// The value is always stored so it can be passed on when the popup control is
				// created later.
				category = value;
				if (m_CatalogFileSelectionControl != null)
					m_CatalogFileSelectionControl.Category = category;
				}
			}

		[Description("The current file-type-category shown by this file selector.")]
		[DefaultValue( null )]
		[Browsable(false)]
		public IFileTypeCategory FileTypeCategory
			{
			get
				{
				return subCategory;
				}

			set
				{
				subCategory = value;

				// This goes straight to the list view and bypasses the selection control's
				// Category setter, so the object-size flag is not recomputed.
				if ( m_CatalogFileSelectionControl != null )
					m_CatalogFileSelectionControl.CategoryListView.FileTypeCategory = value;
				}
			}
		#endregion
		
		#region Period Event Handlers

		private void popupControlContainer_Opening(System.Object sender, System.ComponentModel.CancelEventArgs e)
			{
			if ( m_CatalogFileSelectionControl == null )
				{
				m_CatalogFileSelectionControl = new CatalogFileSelectionControl();
				// AutoUpdate is off while both values are set, so the list loads once, through
				// InitialUpdate. FileTypeCategory is set before Category so the Category setter
				// sees it when deciding whether the check box applies.
				m_CatalogFileSelectionControl.CategoryListView.AutoUpdate = false;
				m_CatalogFileSelectionControl.CategoryListView.FileTypeCategory = subCategory;
				m_CatalogFileSelectionControl.Category = category;
				m_CatalogFileSelectionControl.CategoryListView.AutoUpdate = true;
				m_CatalogFileSelectionControl.CategoryListView.InitialUpdate();
				
				m_CatalogFileSelectionControl.CategoryListView.KeyDown += new KeyEventHandler(m_CatalogFileSelectionControl_KeyDown);
				m_CatalogFileSelectionControl.CategoryListView.DoubleClick += new System.EventHandler(m_CatalogFileSelectionControl_DoubleClick);
				
				popupControlContainer.PopupControl = m_CatalogFileSelectionControl;
				}
			}

		private void popupControlContainer_Opened(System.Object sender, System.EventArgs e)
			{
			if (m_CatalogFileSelectionControl != null)
				{
				// Selects and focuses the current file so the popup opens on it.
				if (!String.IsNullOrEmpty(file))
					{
					m_CatalogFileSelectionControl.CategoryListView.SelectItem(file);
					m_CatalogFileSelectionControl.CategoryListView.Focus();
					}
				}
			}


		private void m_CatalogFileSelectionControl_DoubleClick(object sender, System.EventArgs e)
			{
			// Only the first selected item is used, and double-clicking a folder neither sets File
			// nor closes the popup.
			if (m_CatalogFileSelectionControl.CategoryListView.SelectedItems.Count > 0)
				{
				CatalogListViewItem item = m_CatalogFileSelectionControl.CategoryListView.SelectedItems[0] as CatalogListViewItem;
				
				if (item != null)
					{
					if (!item.IsDir)
						{
						File = item.FileName;
						popupControlContainer.Close();
						}
					}
				}
			}
		

		private void m_CatalogFileSelectionControl_KeyDown(object sender, KeyEventArgs e)
			{
			if (e.KeyCode == Keys.Escape)
				popupControlContainer.Close();
			}
		#endregion
		
		#region Overrides
		
		#region FireFileChanged

		protected virtual void FireFileChanged( FileChangedEventArgs e )
			{
			// The null check covers the case where no handler is subscribed.
			if ( FileChanged != null )
				{
				FileChanged( this, e );
				}
			}
		#endregion
		#endregion

 		#region Component Designer generated code
		/// <summary>
		/// The Opening and Opened handlers wired here drive the lazy creation and preselection of
		/// the popup control.
		/// </summary>
		private void InitializeComponent()
			{
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(CatalogFileSelector));
			this.catalogFileSelector = new Infragistics.Win.Misc.UltraDropDownButton();
			this.popupControlContainer = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
			this.SuspendLayout();
			// 
			// catalogFileSelector
			// 
			this.catalogFileSelector.AccessibleDescription = resources.GetString("catalogFileSelector.AccessibleDescription");
			this.catalogFileSelector.AccessibleName = resources.GetString("catalogFileSelector.AccessibleName");
			this.catalogFileSelector.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("catalogFileSelector.Anchor")));
			this.catalogFileSelector.AutoSize = ((bool)(resources.GetObject("catalogFileSelector.AutoSize")));
			this.catalogFileSelector.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("catalogFileSelector.BackgroundImage")));
			this.catalogFileSelector.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003Toolbar;
			this.catalogFileSelector.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("catalogFileSelector.Dock")));
			this.catalogFileSelector.Enabled = ((bool)(resources.GetObject("catalogFileSelector.Enabled")));
			this.catalogFileSelector.Font = ((System.Drawing.Font)(resources.GetObject("catalogFileSelector.Font")));
			this.catalogFileSelector.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("catalogFileSelector.ImeMode")));
			this.catalogFileSelector.Location = ((System.Drawing.Point)(resources.GetObject("catalogFileSelector.Location")));
			this.catalogFileSelector.Name = "catalogFileSelector";
			this.catalogFileSelector.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("catalogFileSelector.RightToLeft")));
			this.catalogFileSelector.Size = ((System.Drawing.Size)(resources.GetObject("catalogFileSelector.Size")));
			this.catalogFileSelector.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
			this.catalogFileSelector.TabIndex = ((int)(resources.GetObject("catalogFileSelector.TabIndex")));
			this.catalogFileSelector.Text = resources.GetString("catalogFileSelector.Text");
			this.catalogFileSelector.Visible = ((bool)(resources.GetObject("catalogFileSelector.Visible")));
			this.catalogFileSelector.WrapText = false;
			// 
			// popupControlContainer
			// 
			this.popupControlContainer.Opening += new System.ComponentModel.CancelEventHandler(this.popupControlContainer_Opening);
			this.popupControlContainer.Opened += new System.EventHandler(this.popupControlContainer_Opened);
			// 
			// CatalogFileSelector
			// 
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.Controls.Add(this.catalogFileSelector);
			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.Name = "CatalogFileSelector";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
			this.ResumeLayout(false);

		}
		#endregion
        }
}
