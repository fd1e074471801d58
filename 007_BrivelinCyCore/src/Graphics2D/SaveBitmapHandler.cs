using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Imaging;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Settings;

namespace Brivelin.CyCore.Graphics2D
{
	/// <summary>
	/// The helper class that cares about all things regarding the
	/// saving of the current view as bitmap from the 
	/// <see cref="Brivelin.Visu.CyRender"/> module.
	/// </summary>
	public class SaveBitmapHandler : CyDialogObject
	{
		#region Constructor

		public SaveBitmapHandler(IView view) : base()
		{
			if (view == null)
			{
				throw new BaseArgumentNullException("view");
			}

			// Export works only on 2D views; a view without a ViewMap2D is rejected at
			// construction.
			this.viewMap = view.ViewMap as ViewMap2D;
			if (this.viewMap == null)
			{
				throw new BaseInvalidOperationException("The view does not provide a 2D view map.");
			}

			RenderSettings props = new RenderSettings();

			props.Parent = this;
			// We don't want to allow the user to modify this from here
			props.DisableAntialiasGroup = true;

			// The image size defaults to the view window's client area; without a form the
			// settings keep their own size.
			Form activeForm = this.viewMap.ViewForm;
			if (activeForm != null)
			{
				props.ImageHeight = activeForm.ClientRectangle.Height;
				props.ImageWidth = activeForm.ClientRectangle.Width;
			}
			props.Create = true;

			// The view name prefix is removed so the title and default file name show only the
			// name.
			string viewName = view.ViewName.Replace("<View> ", "");
			props.CustomizeText(0, viewName);

			string userPath = 
				IOManager.IORegistry[CyFileType.Image].DefaultPaths.GetUserPath();
			// The default file goes to the user's image folder as viewName.png.
			props.FileName = System.IO.Path.Combine(userPath, viewName + ".png");

			int index = dataObjects.Add(props);
		}

		#endregion Constructor

		#region Overloaded from CyDialogObject

		public override System.Collections.IList PreparePageDialog(
			CyDialogPageArgs args)
		{
			args.PageDialog.Text = ResourceHelper.GetString("strSaveViewAs");

			// Since we no longer support the helpfile access for Brivelin build it we
			// don't want to kill any windows if the user presses F1 accidentally. 
			args.PageDialog.DataEventHandling = PageEventHandlingType.None;
			args.PageDialog.DefaultsEventHandling = PageEventHandlingType.None;
			args.PageDialog.PreviewEventHandling = PageEventHandlingType.None;

			return base.PreparePageDialog (args);
		}

		public override bool ApplyDataToObject(System.Collections.IList modifiedDataObjects, CyDialogChangeEventArgs eventArgs)
		{
			// The base apply gets the handler's own data list, while the settings are read from
			// the modified list.
			if (!base.ApplyDataToObject(dataObjects, eventArgs))
			{
				return false;
			}

			if (modifiedDataObjects.Count < 1)
			{
				return false;
			}

			RenderSettings props = modifiedDataObjects[0] as RenderSettings;
			if (props == null)
			{
				return false;
			}

			Image renderImage;

			// Metafile formats are not written here; the method returns false without saving.
			if (props.CurrentFileFormat == ImageFormat.Wmf || 
				props.CurrentFileFormat == ImageFormat.Emf)
			{
				return false;
			}
			else
			{
				// All other image formats
				renderImage = new Bitmap(props.ImageWidth, props.ImageHeight, 
					PixelFormat.Format32bppArgb);
			}

			// Let's draw into this bitmap
			if (!viewMap.DrawAllToImage(renderImage))
			{
				renderImage.Dispose();
				return false;
			}

			if (props.CurrentFileFormat == ImageFormat.Jpeg)
			{
				// Create an EncoderParameters object.
				// This EncoderParameters object has one parameter: the quality level. 
				EncoderParameters ep = new EncoderParameters(1);
				ImageCodecInfo info = null;
				// The JPEG encoder is looked up by MIME type so the quality parameter can be
				// passed to Save.
				foreach (ImageCodecInfo p in ImageCodecInfo.GetImageEncoders())
				{
					if (p.MimeType == "image/jpeg")
					{
						info = p;
						break;
					}
				}
				// Compression becomes the JPEG quality level for the encoder.
				ep.Param[0] = new EncoderParameter(Encoder.Quality, (long) props.Compression);

				renderImage.Save(props.FileName, info, ep);
			}
			else
			{
				renderImage.Save(props.FileName, props.CurrentFileFormat);
			}
			renderImage.Dispose();
			
			return true;
		}

		#endregion Overloaded from CyDialogObject

		#region Data Members
		private readonly ViewMap2D viewMap;
		#endregion Data Members
	}
}
