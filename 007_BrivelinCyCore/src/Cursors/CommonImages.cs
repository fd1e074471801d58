// stand-in: the image resources shared by the cursors; gives the resource helper's image, a blank placeholder while the resources are missing.
using System.Drawing;

namespace Brivelin.CyCore.Cursors
{
	/// <summary>
	/// stand-in for the missing image class: each image is loaded once through the resource helper.
	/// </summary>
	internal static class CommonImages
	{
		private static Bitmap notAllowedCursor;

		internal static Bitmap NotAllowedCursor
		{
			get
			{
				if (notAllowedCursor == null)
					notAllowedCursor = ResourceHelper.LoadBitmap("NotAllowedCursor");
				return notAllowedCursor;
			}
		}
	}
}
