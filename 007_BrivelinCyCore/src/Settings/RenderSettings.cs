using System;
using System.IO;
using System.Collections;
using System.Configuration;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Graphics3D;

namespace Brivelin.CyCore.Settings
{
	/// <summary>
	/// The class defining the render settings
	/// </summary>
	[Serializable]
	public class RenderSettings : BaseProperties, ICyDialogPageProvider,
		ICyDialogDefaultsProvider, ISerializable, ICyDialogPageCustomizer
	{
		// Working variables
		private bool sizeUserDefined = false;

		//Direct attributes
		private int imageHeight = 300;
		private int imageWidth = 400;
		private bool preserveAspectRatio = true;
		private string fileName = String.Empty;
		private bool create = false;
		private Color4 backColor, bottomColor, highColor,
			lowColor, topColor;
		/// <summary>
		/// Filled in the constructor; instances built by the copy or deserialization constructors
		/// do not add these entries.
		/// </summary>
		private ArrayList fileFormats = new ArrayList();
		private ImageFormat currentFileFormat = ImageFormat.Png;
		private bool fileChecked = false;
		private int compression = 75;
		private bool disableAntialiasGroup = false;
		private BackgroundMode backMode;
		private bool raytraceView = false;

		private string customText = String.Empty;

		public RenderSettings() : base(typeof(BViewPoint), 0)
		{
			fileFormats.Add(ImageFormat.Bmp);
			fileFormats.Add(ImageFormat.Gif);
			fileFormats.Add(ImageFormat.Jpeg);
			fileFormats.Add(ImageFormat.Png);
			fileFormats.Add(ImageFormat.Tiff);
			fileFormats.Add(ImageFormat.Wmf);
			// The list dialog is preferred for this page.
			preferedPageDialog = PageDialogType.ListDialog;

			// Initialize the Form values
			CyDialogDefaultsEventArgs args = new CyDialogDefaultsEventArgs();
			// The category is looked up for BViewPoint, index 0 and this type, matching the base
			// constructor arguments, so a new instance starts from stored defaults.
			args.ConfigCategory = GlobalConfig.Categories[GlobalConfig.GetCategoryName(
				CyConfigCategoryType.DefaultDialogData, typeof(BViewPoint), 0, typeof(RenderSettings))];
			ReadDefaults(args);
		}

		/// <summary>
		/// Copies base data and then this type's fields through CopyValuesFrom.
		/// </summary>
		public RenderSettings(RenderSettings source) : base(source)
		{
			this.CopyValuesFrom(source);
		}

		protected RenderSettings(SerializationInfo info,
			StreamingContext context) : base(info, context)
		{
			imageHeight = (int)info.GetValue("imageHeight", typeof(Int32));
			imageWidth = (int)info.GetValue("imageWidth", typeof(Int32));
			// Streams that lack this entry still load; the field then keeps its initializer value
			// of true.
			try
			{
				preserveAspectRatio = (bool)info.GetValue("preserveAspectRatio",
					typeof(bool));
			}
			catch {}
			sizeUserDefined = (bool)info.GetValue("sizeUserDefined",
				typeof(bool));
			fileName = (String)info.GetValue("fileName", typeof(String));
			create = (bool)info.GetValue("create", typeof(Boolean));
			backColor = (Color4)info.GetValue("backColor", typeof(Color4));
			bottomColor = (Color4)info.GetValue("bottomColor", typeof(Color4));
			highColor = (Color4)info.GetValue("highColor", typeof(Color4));
			lowColor = (Color4)info.GetValue("lowColor", typeof(Color4));
			topColor = (Color4)info.GetValue("topColor", typeof(Color4));
			compression = (int)info.GetValue("compression", typeof(Int32));
			backMode = (BackgroundMode)info.GetValue("backMode",
				typeof(BackgroundMode));
			// Streams that lack this entry still load, leaving raytraceView false.
			try
			{
				raytraceView = (bool)info.GetValue("raytraceView",
					typeof(bool));
			}
			catch {}
		}

		#region Public methods
		/// <summary>
		/// A destination that is not a RenderSettings is ignored. fileFormats and customText are
		/// not copied, so a copy keeps its own format list and page text.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			RenderSettings rs = destination as RenderSettings;
			if (rs != null)
			{
				rs.ImageHeight = imageHeight;
				rs.ImageWidth = imageWidth;
				rs.PreserveAspectRatio = preserveAspectRatio;
				rs.SizeUserDefined = sizeUserDefined;
				rs.FileName = fileName;
				rs.CurrentFileFormat = currentFileFormat;
				rs.Create = Create;
				rs.FileChecked = fileChecked;
				rs.backColor = this.BackColor;
				rs.bottomColor = this.BottomColor;
				rs.HighColor = this.highColor;
				rs.LowColor = this.lowColor;
				rs.TopColor = this.topColor;
				rs.backMode = this.backMode;
				rs.compression = this.compression;
				rs.disableAntialiasGroup = this.disableAntialiasGroup;
				rs.raytraceView = this.raytraceView;
			}
		}

		#region ICyDialogPageProvider Members
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null) return false;

			RenderSettingsPage rp = new RenderSettingsPage();
			rp.SetDataReference(this);
			rp.ListImage = (Image)ResourceHelper.LoadBitmap(
				"Pictures.ListPages.Render.bmp");
			// An empty customText keeps the page's own caption.
			if (customText != String.Empty) rp.Text = customText;
			// The page goes under the parent node when one is given, else at the top level of the
			// container.
			if (args.ParentPageNode != null)
			{
				args.ParentPageNode.PageNodes.Add(rp);
			}
			else
			{
				args.PageContainer.PageNodes.Add(rp);
			}
			return true;
		}
		#endregion //ICyDialogPageProvider Members

		#region ICyDialogDefaultsProvider Members
		/// <summary>
		/// Returns true only when the category exists and every option read below exists; a null
		/// category leaves all fields unchanged.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool returnValue = true;

			// Get the running application's render category
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category != null)
			{
				CyConfigOption opt = category.Options["sizeUserDefined"];
				// A missing option makes the method return false but the remaining options are
				// still read.
				if (opt == null) returnValue = false;
				else sizeUserDefined = (opt.Value != null) ?
						 (bool)opt.Value : false;

				// Height, aspect ratio and width come from the configuration only when the user
				// chose a size; otherwise the current field values stay.
				if (sizeUserDefined)
				{
					opt = category.Options["imageHeight"];
					if (opt == null) returnValue = false;
					else if (opt.Value != null)
						imageHeight = (int)opt.Value;
					else
					{
						// A null stored height falls back to the active view's form height, or 300
						// when that view is not a form.
						System.Windows.Forms.Form mainForm = Application.ActiveViewMap.View
							as System.Windows.Forms.Form;

						if (mainForm != null)
						{
							imageHeight = mainForm.Height;
						}
						else
						{
							imageHeight = 300;
						}
					}

					opt = category.Options["preserveAspectRatio"];
					if (opt == null) returnValue = false;
					else preserveAspectRatio = (opt.Value != null) ?
							 (bool)opt.Value : true;

					opt = category.Options["imageWidth"];
					if (opt == null) returnValue = false;
					else if (opt.Value != null)
						imageWidth = (int)opt.Value;
					else
					{
						// Same fallback as for the height: the form width, or 400.
						System.Windows.Forms.Form mainForm = Application.ActiveViewMap.View
							as System.Windows.Forms.Form;

						if (mainForm != null)
						{
							imageWidth = mainForm.Width;
						}
						else
						{
							imageWidth = 400;
						}
					}
				}

				opt = category.Options["create"];
				if (opt == null) returnValue = false;
				else create = (opt.Value != null) ? (bool)opt.Value : true;

				opt = category.Options["compression"];
				if (opt == null) returnValue = false;
				else compression = (opt.Value != null) ? (int)opt.Value : 75;

				opt = category.Options["raytraceView"];
				if (opt == null) returnValue = false;
				else raytraceView = (opt.Value != null) ? (bool)opt.Value : true;
			}
			else
			{
				returnValue = false;
			}

			return returnValue;
		}

		/// <summary>
		/// Returns false for a null category; otherwise the result is that of PersistChanges.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool returnValue = true;

			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category != null)
			{
				// An option whose value is null is left untouched, so the configuration keeps the
				// null that ReadDefaults turns into a fallback.
				CyConfigOption opt = category.Options["imageHeight", true];
				if (opt != null)
				{
					if (opt.Value != null)
					{
						opt.Value = imageHeight;
					}
				}

				opt = category.Options["imageWidth", true];
				if (opt != null)
				{
					if (opt.Value != null)
					{
						opt.Value = imageWidth;
					}
				}

				opt = category.Options["preserveAspectRatio", true];
				if (opt != null && opt.Value != null)
					opt.Value = preserveAspectRatio;

				opt = category.Options["sizeUserDefined", true];
				if (opt != null)
				{
					if (opt.Value != null)
					{
						opt.Value = sizeUserDefined;
					}
				}

				opt = category.Options["create", true];
				if (opt != null && opt.Value != null)
					opt.Value = create;

				opt = category.Options["compression", true];
				if (opt != null)
				{
					if (opt.Value != null)
					{
						opt.Value = compression;
					}
				}

				opt = category.Options["raytraceView", true];
				if (opt != null)
				{
					if (opt.Value != null)
					{
						opt.Value = raytraceView;
					}
				}

				// persist to disk
				returnValue = returnValue ? category.Configuration.PersistChanges() : false;
			}
			else
			{
				returnValue = false;
			}

			return returnValue;
		}
		#endregion //ICyDialogDefaultsProvider Members

		#region ICyDialogPageCustomizer Members

		public int PageCount { get { return 1; } }

		/// <summary>
		/// There is only one page, so pageIndex is not needed.
		/// </summary>
		public void CustomizeText(int pageIndex, string text)
		{
			customText = text;
		}

		public void CustomizeImage(int pageIndex, Image listImage,
			Image treeImage) {}

		#endregion ICyDialogPageCustomizer Members

		/// <summary>
		/// Returns a new instance of this type that has been deep copied
		/// from this instance.
		/// </summary>
		public override object Clone()
		{
			// The copy constructor routes through CopyValuesFrom, so Clone copies the same fields
			// as CopyValuesTo.
			return new RenderSettings(this);
		}

		public override void GetObjectData(SerializationInfo info,
			StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("imageHeight",imageHeight);
			info.AddValue("imageWidth",imageWidth);
			info.AddValue("sizeUserDefined",sizeUserDefined);
			info.AddValue("fileName",fileName);
			info.AddValue("create",create);
			info.AddValue("backColor",backColor);
			info.AddValue("bottomColor",bottomColor);
			info.AddValue("highColor",highColor);
			info.AddValue("lowColor",lowColor);
			info.AddValue("topColor",topColor);
			info.AddValue("backMode",backMode);
			info.AddValue("compression",compression);
			// These two entries are read inside try blocks on load, so their absence from a stream
			// is tolerated; every other name here must be present or deserialization throws.
			info.AddValue("preserveAspectRatio",preserveAspectRatio);
			info.AddValue("raytraceView",raytraceView);
		}
		#endregion Public methods

		#region Local methods
		#region File & format
		/// <summary>
		/// Sets currentFileFormat as a side effect as well as returning it. Matching ignores case,
		/// so ".JPG" gives Jpeg; any other extension, including ".tif" or an empty string, gives
		/// Bmp.
		/// </summary>
		public ImageFormat GetFileFormat(string extension)
		{
			switch (extension.ToLower())
			{
				case ".bmp":
					currentFileFormat = ImageFormat.Bmp;
					break;
				case ".jpg":
					currentFileFormat = ImageFormat.Jpeg;
					break;
				case ".jpeg":
					currentFileFormat = ImageFormat.Jpeg;
					break;
				case ".gif":
					currentFileFormat = ImageFormat.Gif;
					break;
				case ".wmf":
					currentFileFormat = ImageFormat.Wmf;
					break;
				case ".png":
					currentFileFormat = ImageFormat.Png;
					break;
				default:
					currentFileFormat = ImageFormat.Bmp;
					break;
			}
			return currentFileFormat;
		}
		#endregion

		public void StartFireUpdateDialog()
		{
			// Passes null, as the FileName setter does.
			this.FireUpdateDialog(null);
		}
		#endregion

		#region Properties

		public bool Create
		{
			get { return create; }
			set { create = value; }
		}

		public bool SizeUserDefined
		{
			get { return sizeUserDefined; }
			set { sizeUserDefined = value; }
		}

		public bool PreserveAspectRatio
		{
			get { return preserveAspectRatio; }
			set { preserveAspectRatio = value; }
		}

		public int ImageHeight
		{
			get { return imageHeight; }
			set { imageHeight = value; }
		}
		public int ImageWidth
		{
			get { return imageWidth; }
			set { imageWidth = value; }
		}

		public string FileName
		{
			get { return fileName; }
			set 
			{ 
				fileName = value;
				// Setting the file name refreshes the dialog; other setters do not.
				FireUpdateDialog(null);
			}
		}

		public ArrayList FileFormats
		{
			get { return fileFormats; }
			set { fileFormats = value; }
		}

		public ImageFormat CurrentFileFormat
		{
			get { return currentFileFormat; }
			set { currentFileFormat = value; }
		}

		public bool FileChecked
		{
			get { return fileChecked; }
			set { fileChecked = value; }
		}
		public Color4 BackColor
		{
			get { return backColor; }
			set { backColor = value; }
		}

		public Color4 BottomColor
		{
			get { return bottomColor; }
			set { bottomColor = value; }
		}

		public Color4 HighColor
		{
			get { return highColor; }
			set { highColor = value; }
		}

		public Color4 LowColor
		{
			get { return lowColor; }
			set { lowColor = value; }
		}

		public Color4 TopColor
		{
			get { return topColor; }
			set { topColor = value; }
		}

		public int Compression
		{
			get { return compression; }
			set { compression = value; }
		}

		public BackgroundMode BackMode
		{
			get { return backMode; }
			set { backMode = value; }
		}

		public bool DisableAntialiasGroup
		{
			get { return disableAntialiasGroup; }
			set { disableAntialiasGroup = value; }
		}

		public bool RaytraceView
		{
			get { return raytraceView; }
			set { raytraceView = value; }
		}

		#endregion Properties
	}
}
