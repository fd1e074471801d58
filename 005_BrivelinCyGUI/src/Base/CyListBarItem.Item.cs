using System.Drawing;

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
		}

		private string text;
		private Color backColor = Color.Empty;
		private Color foreColor = Color.Empty;
		private readonly ImageCollection images = new ImageCollection();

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
			get { return images.NormalImage; }
		}

		public Image SelectedImage
		{
			get { return images.SelectedImage; }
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

		/// <summary>The bar that shows the item, or null.</summary>
		public CyListBar ListBar { get; internal set; }

		internal Rectangle Bounds { get; set; }
	}
}
