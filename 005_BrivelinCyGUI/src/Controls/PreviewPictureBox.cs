using System;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using System.Drawing;
using System.ComponentModel;

namespace Brivelin.CyGUI.Controls
{
	/// <summary>
	/// Provides a picture box that contains a preview picture of a figure template.
	/// </summary>
	[ToolboxItem(true)]
	[ToolboxBitmap(typeof(PreviewPictureBox), "Brivelin.CyGUI.Controls.PreviewPictureBox.bmp")]
	public class PreviewPictureBox : UltraPictureBox, ISupportInitialize
	{
		/// <summary>
		/// True between BeginInit and EndInit; while set, image changes are only stored and not
		/// passed to the base Image.
		/// </summary>
		private bool loading;
		private Image previewImage;
		private bool showPreview = true;
		private string previewDescription=string.Empty;
		private string previewName=string.Empty;

		/// <summary>
		/// Initializes a new instance of the <see cref="PreviewPictureBox"/> class.
		/// </summary>
		public PreviewPictureBox()
		{
			this.ContextMenu = new ContextMenu();
			MenuItem item = this.ContextMenu.MenuItems.Add(ResourceHelper.GetString("Strings.ShrinkImageToFit"), new EventHandler(ShrinkImageToFit_OnChecked));
			MenuItem item2 = this.ContextMenu.MenuItems.Add(ResourceHelper.GetString("Figure.MaintainAspectRatio"), new EventHandler(MaintainAspectRatio_OnChecked));

			// Menu checks mirror the base properties at construction; the handlers below keep them
			// in step.
			this.ContextMenu.MenuItems[0].Checked = this.ScaleImage==ScaleImage.OnlyWhenNeeded;
			this.ContextMenu.MenuItems[1].Checked = this.MaintainAspectRatio;
		}

		void ShrinkImageToFit_OnChecked(object sender, System.EventArgs e)
		{
			// Toggles between Always and OnlyWhenNeeded; any other ScaleImage value is switched to
			// Always on the first click.
			if (this.ScaleImage==ScaleImage.Always)
				this.ScaleImage = ScaleImage.OnlyWhenNeeded;
			else
				this.ScaleImage = ScaleImage.Always;

			this.ContextMenu.MenuItems[0].Checked = this.ScaleImage==ScaleImage.OnlyWhenNeeded;
		}

		void MaintainAspectRatio_OnChecked(object sender, System.EventArgs e)
		{
			this.MaintainAspectRatio = !this.MaintainAspectRatio;
			this.ContextMenu.MenuItems[1].Checked = this.MaintainAspectRatio;
		}


		/// <summary>
		/// Gets or sets whether to display the picture or not.
		/// </summary>
		[Browsable(false)]
		public bool ShowPreview
		{
			get
			{
				return this.showPreview;
			}
			set
			{
				// Setting the same value again does not touch the base Image.
				if (this.showPreview==value)
					return;
				
				this.showPreview = value;
				if (!loading)
				{
					if (this.showPreview)
						base.Image=this.previewImage;
					else
						base.Image = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets the preview image to display.
		/// </summary>
		[Browsable(false)]
		public Image PreviewImage
		{
			get
			{
				return this.previewImage;
			}
			set
			{
				// The image is kept even when hidden, so turning ShowPreview back on restores it.
				this.previewImage = value;

				if (this.showPreview && !loading)
					base.Image = this.previewImage;
			}
		}

		/// <summary>
		/// Gets or sets the name of the figure template.
		/// </summary>
		[Browsable(false)]
		public string PreviewName
		{
			get
			{
				return this.previewName;
			}
			set
			{
				this.previewName = value;
			}
		}

		/// <summary>
		/// Gets or sets the description of the figure template.
		/// </summary>
		[Browsable(false)]
		public string PreviewDescription
		{
			get
			{
				return this.previewDescription;
			}
			set
			{
				this.previewDescription = value;
			}
		}

		#region ISupportInitialize
		/// <summary>
		/// Beginns the initialization of the control.
		/// </summary>
		public void BeginInit()
		{
			this.loading = true;
		}

		/// <summary>
		/// Ends the control initialization.
		/// </summary>
		public void EndInit()
		{
			// Sets the fallback image and clears Image, discarding any preview image assigned
			// during loading; the stored previewImage is kept but appears only after PreviewImage
			// or ShowPreview is set again.
			base.DefaultImage = ResourceHelper.LoadBitmap("replacement_logo2");
			base.Image=null;
			base.ImageTransparentColor = Color.Transparent;
			loading=false;
		}
		#endregion
	}
}
