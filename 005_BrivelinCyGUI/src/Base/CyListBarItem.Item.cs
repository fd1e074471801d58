using System;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// One item of a CyListBar: text, image and the image shown while selected.
	/// </summary>
	public class CyListBarItem
	{
		/// <summary>The images of an item per state.</summary>
		public class ImageCollection
		{
			internal CyListBarItem Owner;
			private Image normalImage;
			private Image selectedImage;
			public Image NormalImage { get { return normalImage; } set { normalImage = value; Owner?.ListBar?.LayoutItems(); } }
			public Image SelectedImage { get { return selectedImage; } set { selectedImage = value; Owner?.ListBar?.Invalidate(); } }
			public Image FocusImage { get { return focusImage; } set { focusImage = value; Owner?.ListBar?.Invalidate(); } }
			private Image focusImage;
			/// <summary>Indexes into the bar's ImageList, used where no image of the state is set; -1 is none.</summary>
			public int Normal { get; set; } = -1;
			public int Focus { get; set; } = -1;
			public int Selected { get; set; } = -1;

			/// <summary>The image list of the bar that shows the item, or null.</summary>
			public ImageList GetImageList()
			{
				return Owner == null || Owner.ListBar == null ? null : Owner.ListBar.ImageList;
			}

			internal Image Resolve(Image image, int index)
			{
				if (image != null) return image;
				ImageList list = GetImageList();
				return list != null && index >= 0 && index < list.Images.Count ? list.Images[index] : null;
			}
		}

		private string text;
		private Color backColor = Color.Empty;
		private Color foreColor = Color.Empty;
		private readonly ImageCollection images = new ImageCollection();

		public CyListBarItem() : this(null, null)
		{
		}

		public CyListBarItem(string text, Image image)
		{
			this.text = text;
			images.Owner = this;
			images.NormalImage = image;
		}

		public CyListBarItem(string text, Image image, Image selectedImage) : this(text, image)
		{
			images.SelectedImage = selectedImage;
		}

		public ImageCollection Images
		{
			get { return images; }
		}

		public string Text
		{
			get { return text; }
			set { text = value; if (ListBar != null) ListBar.LayoutItems(); }
		}

		public Image Image
		{
			get { return images.Resolve(images.NormalImage, images.Normal); }
		}

		public Image SelectedImage
		{
			get { return images.Resolve(images.SelectedImage, images.Selected); }
		}

		/// <summary>The item's own back color; Color.Empty paints with the bar's item colors.</summary>
		public Color BackColor
		{
			get { return backColor; }
			set { backColor = value; if (ListBar != null) ListBar.Invalidate(); }
		}

		/// <summary>The item's own text color; Color.Empty paints with the bar's item colors.</summary>
		public Color ForeColor
		{
			get { return foreColor; }
			set { foreColor = value; if (ListBar != null) ListBar.Invalidate(); }
		}

		/// <summary>The image shown while the mouse is over the item, or null.</summary>
		public Image FocusImage
		{
			get { return images.Resolve(images.FocusImage, images.Focus); }
		}

		public string Name { get; set; }

		/// <summary>Raised when the bar's select button is released over the item.</summary>
		public event EventHandler Click;

		internal void OnClick(EventArgs e)
		{
			if (Click != null) Click(this, e);
		}

		/// <summary>The bar that shows the item, or null.</summary>
		public CyListBar ListBar { get; internal set; }

		internal Rectangle Bounds { get; set; }
	}
}
