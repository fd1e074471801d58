/*
 * Two plain holders with no behaviour of their own: DetailViewItem pairs a PsiDetail3DElement with
 * an IView, and ImageItem keeps a bitmap together with the IsFont and IsTable flags.
 */
using System.Drawing;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.CyCore;


namespace A {
	internal class DetailViewItem {

	    public PsiDetail3DElement Detail = null;
	    public IView View = null;

	    public DetailViewItem(PsiDetail3DElement psiDetail, IView view)
	    {
		    Detail = psiDetail;
		    View = view;
	    }
	}

	class ImageItem
	{
		// members
		private bool isFont = false;
		private bool isTable = false;
		/// <summary>
		/// Starts as a blank 32 by 32 ARGB bitmap, so Image is not null before a setter runs; the
		/// setter swaps the reference and does not dispose the old bitmap.
		/// </summary>
		private Bitmap image = new Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);

		/// <summary>
		/// Contructor
		/// </summary>
		public ImageItem()
		{
		}

		/// <summary>
		/// IsFont
		/// </summary>
		public bool IsFont
		{
			get
			{
				return isFont;
			}
			set
			{
				isFont = value;
			}
		}

		/// <summary>
		/// IsTable
		/// </summary>
		public bool IsTable
		{
			get
			{
				return isTable;
			}
			set
			{
				isTable = value;
			}
		}

		/// <summary>
		/// Image
		/// </summary>
		public Bitmap Image
		{
			get
			{
				return image;
			}
			set
			{
				image = value;
			}
		}
	}
}
