/*
 * Holds the settings for filling a shape and turns them into GDI+ brushes. The settings are the
 * style, the fill and back colours, the hatch, a texture image or its path, a transform, the wrap
 * and gradient modes, and a custom hatch. CreateBrush builds a brush for the current FillStyle,
 * and TransformBrush then scales, rotates and places gradient and texture brushes onto the
 * rectangle being drawn. The same fields travel through several channels that must stay in step.
 * These are binary serialization (GetObjectData and the serialization constructor), configuration
 * defaults (ReadDefaults and WriteDefaults), deep copying (CopyTo, used by the copy constructor,
 * Clone and CopyValuesTo) and a one-page dialog built by AddDialogPages.
 */
using System;
using System.Text;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyMath;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing.CustomHatches;

namespace Brivelin.CyGUI.Drawing
{
	[Serializable]
	public class FillProperties : CyDialogData, ICyDialogPageProvider, ICyDialogPageCustomizer, ICyDialogDefaultsProvider
	{
		/// <summary>
		/// These are shared instances. Since every property has a public setter, changing a field
		/// on one of them changes it for every caller that uses it.
		/// </summary>
		public static readonly FillProperties Empty = new FillProperties();
		public static readonly FillProperties Default = new FillProperties(FillStyle.Solid, Color.White);
		public static readonly FillProperties DefaultHatch = new FillProperties(FillStyle.Hatch, Color.Black);
		
		protected FillStyle fillStyle;
		protected Color fillColor;
		protected Color backColor;
		protected HatchStyle hatchStyle;
		/// <summary>
		/// Chooses how a texture image is persisted. When true, only imagePath is serialized and
		/// the image is reloaded from that path. When false, the image object itself is serialized.
		/// </summary>
		protected bool storeImagePath;
		protected string imagePath;
		/// <summary>
		/// The instance owns this image. Dispose(true) releases it, and CopyTo puts a clone into
		/// the destination rather than sharing it.
		/// </summary>
		protected Image image;
		protected Matrix transform;
		protected WrapMode wrapMode;
		protected LinearGradientMode linearGradientMode;
		/// <summary>
		/// Set through CustomizeText and CustomizeImage and consumed by AddDialogPages; each stays
		/// null until it is customized.
		/// </summary>
		protected string customText;
		protected Image customListImage;
		protected Image customTreeImage;
		protected bool disposed = false;
		
		/// <summary>
		/// Stays null until something assigns it or the CHatch getter creates it on first access.
		/// </summary>
		protected CustomHatch cHatch;
		
		public FillProperties() : this(FillStyle.Empty, Color.Black)
		{
		}

		public FillProperties(FillStyle fillStyle, Color fillColor) : this(fillStyle, fillColor, HatchStyle.BackwardDiagonal)
		{
		}
		
		/// <summary>
		/// Sets DataVersion to 3. The serialization constructor reads the custom hatch entry only
		/// for version 3 or later.
		/// </summary>
		public FillProperties(FillStyle fillStyle, Color fillColor, HatchStyle hatchStyle)
		{
			this.DataVersion = 3;
			this.fillStyle = fillStyle;
			this.fillColor = fillColor;
			this.backColor = Color.White;
			this.hatchStyle = hatchStyle;
			this.storeImagePath = false;
			this.imagePath = null;
			this.image = null;
			this.transform = null;			
			this.wrapMode = WrapMode.Tile;
			this.linearGradientMode = LinearGradientMode.Horizontal;
			this.cHatch = null;
		}
		
		/// <summary>
		/// The base copy runs first, then CopyTo duplicates the image, transform and custom hatch
		/// so the two instances share none of them.
		/// </summary>
		public FillProperties(FillProperties fillProps) : base(fillProps)
		{
			if (fillProps == null)
			{
				throw new CyUtil.BaseArgumentNullException("fillProps");
			}
			fillProps.CopyTo(this);
		}
				
		/// <summary>
		/// Each key read here must match the keys written by GetObjectData.
		/// </summary>
		protected FillProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			fillStyle = (FillStyle)info.GetValue("fillStyle", typeof(FillStyle));
			fillColor = (Color)info.GetValue("fillColor", typeof(Color));
			backColor = (Color)info.GetValue("backColor", typeof(Color));
			hatchStyle = (HatchStyle)info.GetValue("hatchStyle", typeof(HatchStyle));
			storeImagePath = (bool)info.GetValue("storeImagePath", typeof(bool));
			// The stream holds only one of imagePath or image, depending on storeImagePath. Asking
			// for the absent entry would throw, so the flag is read first.
			if (storeImagePath)
			{
				imagePath = (string)info.GetValue("imagePath", typeof(string));
			}
			else
			{
				image = (Image)info.GetValue("image", typeof(Image));		
			}
			// The matrix travels as its six Elements. Any other array length, or null, leaves
			// transform null.
			float[] matrixElements = (float[])info.GetValue("transform", typeof(float[]));
			if (matrixElements != null && matrixElements.Length == 6)
			{
				transform = new Matrix(matrixElements[0], matrixElements[1], matrixElements[2], matrixElements[3], matrixElements[4], matrixElements[5]);
			}
			else
			{
				transform = null;
			}
			wrapMode = (WrapMode)info.GetValue("wrapMode", typeof(WrapMode));
			linearGradientMode = (LinearGradientMode)info.GetValue("linearGradientMode", typeof(LinearGradientMode));
			// The custom hatch entry is read only for version 3 or later. A missing or unreadable
			// entry leaves cHatch null instead of failing the whole deserialization.
			if (DataVersion >= 3)
			{
				try
				{
					cHatch = info.GetValue("cHatch", typeof(CustomHatch)) as CustomHatch;
				}
				catch
				{
					cHatch = null;
				}
			}			
		}

		[AssignableProperty(typeof(ResourceHelper), "strFillStyle", AssignablePropertyType.AssignableDataValue)]
		public FillStyle FillStyle
		{
			get
			{
				return fillStyle;
			}
			set
			{
				fillStyle = value;
			}
		}

		[AssignableProperty(typeof(ResourceHelper), "strFillColor", AssignablePropertyType.AssignableDataValue)]
		public Color FillColor
		{
			get
			{
				return fillColor;
			}
			set
			{
				fillColor = value;
			}
		}

		[AssignableProperty(typeof(ResourceHelper), "strBackColor", AssignablePropertyType.AssignableDataValue)]
		public Color BackColor
		{
			get
			{
				return backColor;
			}
			set
			{
				backColor = value;
			}
		}
		
		public bool StoreImagePath
		{
			get
			{
				return storeImagePath;
			}
			set
			{
				storeImagePath = value;
			}
		}

		public Image Image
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
		
		public string ImagePath
		{
			get
			{
				return imagePath;
			}
			set
			{
				imagePath = value;
			}
		}

		public Matrix Transform
		{
			get
			{
				return transform;
			}
			set
			{
				transform = value;
			}
		}
		
		[AssignableProperty(typeof(ResourceHelper), "strHatchStyle", AssignablePropertyType.AssignableDataValue)]
		public HatchStyle HatchStyle
		{
			get
			{
				return hatchStyle;
			}
			set
			{
				hatchStyle = value;
			}
		}

		public WrapMode WrapMode
		{
			get
			{
				return wrapMode;
			}
			set
			{
				wrapMode = value;
			}
		}

		[AssignableProperty(typeof(ResourceHelper), "strLinearGradientMode", AssignablePropertyType.AssignableDataValue)]
		public LinearGradientMode LinearGradientMode
		{
			get
			{
				return linearGradientMode;
			}
			set
			{
				linearGradientMode = value;
			}
		}
		
		[AssignableProperty(typeof(ResourceHelper), "strCustomHatch", AssignablePropertyType.AssignableDataValue)]
		public CustomHatch CHatch
		{
			// Creates an empty CustomHatch on first read, so callers never see null. After that
			// read, cHatch is non-null for later copies and serialization.
			get
			{
				if (cHatch == null)
				{
					cHatch = new CustomHatch();
				}
				return cHatch;
			}
			set
			{
				cHatch = value;
			}
		}
		
		public Brush CreateBrush()
		{
			return CreateBrush(Rectangle.Empty);
		}
		
		/// <summary>
		/// Picks the brush type by FillStyle. The rect matters only for the linear gradient, which
		/// spans it, and for the custom hatch, which is rendered at its size. The caller owns any
		/// newly created brush.
		/// </summary>
		public Brush CreateBrush(Rectangle rect)
		{
			switch (FillStyle)
			{
				case FillStyle.Empty:
					// An Empty style yields no brush at all, so callers must check for null before
					// filling.
					return null;
					
				case FillStyle.Solid:
					return new SolidBrush(this.FillColor);
					
				case FillStyle.Texture:
					// Gives no brush when there is no image. Otherwise the stored transform is
					// applied to the texture.
					TextureBrush textureBrush = (this.Image == null ? null : new TextureBrush(this.Image, this.WrapMode));
					if (textureBrush != null)
					{
						if (this.Transform != null)
						{
							textureBrush.Transform = this.Transform;
						}
					}
					return textureBrush;
				
				case FillStyle.Hatch:
					return new HatchBrush(this.HatchStyle, this.FillColor, this.BackColor);
					
				case FillStyle.LinearGradient:
					// Without a rectangle, a 100x100 placeholder is used. TransformBrush later
					// rescales from the brush's Rectangle to the real drawing area.
					if (rect == Rectangle.Empty)
					{
						return new LinearGradientBrush(new Rectangle(0, 0, 100, 100), this.FillColor, this.BackColor, this.LinearGradientMode);
					}
					else
					{
						return new LinearGradientBrush(rect, this.FillColor, this.BackColor, this.LinearGradientMode);
					}
					
				case FillStyle.PathGradient:
					return Brushes.Transparent;
					
				case FillStyle.CustomHatch:
					// An empty rectangle cannot size the hatch bitmap, so the custom hatch falls
					// back to a plain solid brush in FillColor.
					if(rect.IsEmpty)
					{
						return new SolidBrush(FillColor);
					}
					// The Image property holds a temporary bitmap the size of rect while the
					// custom hatch is drawn into it. The texture brush covers the whole bitmap,
					// and afterwards the bitmap is disposed and Image is left null.
					this.Image = new Bitmap(rect.Width, rect.Height);
					using (this.Image)
					{
						Bitmap bitmap = this.Image as Bitmap;
						if (bitmap != null)
						{
							this.CHatch.DrawCustomHatch(bitmap, null);
						}
						
						textureBrush = (this.Image == null ? null : new TextureBrush(this.Image, new Rectangle(Point.Empty, rect.Size)));
						
						if (textureBrush != null)
						{
							if (this.Transform != null)
							{
								textureBrush.Transform = this.Transform;
							}
						}
						
						this.Image.Dispose();
						this.Image = null;
						
						return textureBrush;
					}
					
				default: break;
			}
			return Brushes.Transparent;
		}
		
		/// <summary>
		/// Recognizes exactly the two brush kinds that TransformBrush adjusts: linear gradient and
		/// texture.
		/// </summary>
		public bool IsTransformableBrush(Brush brush)
		{
			if (brush as LinearGradientBrush != null)
			{
				return true;
			}
			if (brush as TextureBrush != null)
			{
				return true;
			}
			return false;
		}
		
		/// <summary>
		/// Builds a fresh matrix that maps the brush's own space onto drawingRect and replaces the
		/// brush's transform with it, so calling it again does not compound.
		/// </summary>
		public void TransformBrush(Brush brush, Rectangle drawingRect)
		{
			LinearGradientBrush linearGradientBrush = brush as LinearGradientBrush;
			if (linearGradientBrush != null)
			{
				Matrix matrix = new Matrix();
				float scaleY;
				float scaleX;
				// Diagonal gradients are stretched along the rectangle's diagonal. For a 30x40
				// rectangle, the diagonal is sqrt(900+1600)=50, and with the 100x100 placeholder
				// brush both scales become 0.5.
				if (this.linearGradientMode == LinearGradientMode.ForwardDiagonal || this.linearGradientMode == LinearGradientMode.BackwardDiagonal)
				{
					double diagonal = Util.Sqrt(Util.Round(drawingRect.Width * drawingRect.Width + drawingRect.Height * drawingRect.Height));
					scaleX = Util.Max(1f, (float)diagonal) / linearGradientBrush.Rectangle.Width;
					scaleY = Util.Max(1f, (float)diagonal) / linearGradientBrush.Rectangle.Height;
				}
				else
				{
					// Max(1, ...) keeps a zero-width or zero-height rectangle from producing a
					// zero scale.
					scaleX = Util.Max(1f, (float)drawingRect.Width) / linearGradientBrush.Rectangle.Width;
					scaleY = Util.Max(1f, (float)drawingRect.Height) / linearGradientBrush.Rectangle.Height;
				}
				// Every case appends a scale, rotates for the vertical and diagonal modes, then
				// appends a translation to a corner of the rectangle. Rotate without an order
				// argument prepends, so the rotation acts before the scale.
				switch (this.linearGradientMode)
				{	
					case LinearGradientMode.Horizontal:
						matrix.Scale(scaleX, scaleY, MatrixOrder.Append);
						matrix.Translate(drawingRect.Left, drawingRect.Bottom, MatrixOrder.Append);
						break;
						
					case LinearGradientMode.Vertical:
						matrix.Scale(scaleX, scaleY, MatrixOrder.Append);
						matrix.Rotate(90f);
						matrix.Translate(drawingRect.Left, drawingRect.Bottom, MatrixOrder.Append);
						break;
						
					case LinearGradientMode.ForwardDiagonal:
						matrix.Scale(scaleX, scaleY, MatrixOrder.Append);
						// The angle follows the rectangle's slope. For a 30-wide, 40-high
						// rectangle, atan(40/30) is about 53.13 degrees. A zero width gives an
						// infinite ratio and a 90-degree angle.
						matrix.Rotate((float)Util.RadiansToDegrees(Util.Atan((double)drawingRect.Height / drawingRect.Width)));
						matrix.Translate(drawingRect.Left, drawingRect.Top, MatrixOrder.Append);
						break;
						
					case LinearGradientMode.BackwardDiagonal:
						matrix.Scale(scaleX, scaleY, MatrixOrder.Append);
						// Mirrors the forward angle (180 minus the slope angle) and anchors the
						// gradient at the top-right corner.
						matrix.Rotate(180f - (float)Util.RadiansToDegrees(Util.Atan((double)drawingRect.Height / drawingRect.Width)));
						matrix.Translate(drawingRect.Right, drawingRect.Top, MatrixOrder.Append);
						break;
				}
				linearGradientBrush.Transform = matrix;
			}
			TextureBrush textureBrush = brush as TextureBrush;
			if (textureBrush != null)
			{
				Matrix matrix = new Matrix();
				// Stretches one image copy over the rectangle. A 200x100 rectangle with a 50x50
				// image gives scaleX 4 and scaleY 2.
				float scaleY = (float)Util.Max(1, drawingRect.Height)/(float)textureBrush.Image.Height;
				float scaleX = (float)Util.Max(1, drawingRect.Width)/(float)textureBrush.Image.Width;
				matrix.Scale(scaleX, scaleY, MatrixOrder.Append);
				matrix.Translate(drawingRect.Left, drawingRect.Top, MatrixOrder.Append);
				textureBrush.Transform = matrix;
			}
		}
	
		/// <summary>
		/// Returns width divided by height, so a 200x100 image gives 2.0. Without an image, the
		/// result is 1.
		/// </summary>
		public double GetImageAspectRatio()
		{
			double aspectRatio = 1d;
			if (this.image != null)
			{
				aspectRatio = (double)this.image.Width / (double)this.image.Height;
			}
			return aspectRatio;
		}

		/// <summary>
		/// The reference check handles the same instance and both-null cases. After that, a single
		/// null is unequal, and the rest goes to Equals.
		/// </summary>
		public static bool operator ==(FillProperties fillProps1, FillProperties fillProps2)
        {
        	if ((object)fillProps1 == (object)fillProps2)
        	{
        		return true;
        	}
            if (((object)fillProps1 == null) || ((object)fillProps2 == null))
	        {
	            return false;
	        }
	        return fillProps1.Equals(fillProps2);
        }
        
        public static bool operator !=(FillProperties fillProps1, FillProperties fillProps2) 
        {               
            return !(fillProps1 == fillProps2);
        }
        
        /// <summary>
        /// Compares only the fields that matter for the shared style. For example, two Solid fills
        /// with the same colour are equal even when their hatch styles differ.
        /// </summary>
        public override bool Equals(Object obj)
		{
			if (obj == null)
			{
				return false;
			}
			FillProperties fillProps = obj as FillProperties;
			if (fillProps != null)
			{
				if (this.fillStyle != fillProps.fillStyle)
				{
					return false;
				}
				switch (fillProps.fillStyle)
				{
					case FillStyle.Empty:
						return true;
						
					case FillStyle.Solid:
						return (this.fillColor == fillProps.fillColor);
									
					case FillStyle.Texture:
						bool imagesEqual;
						// Which comparison is used depends on this instance's storeImagePath
						// alone.
						if (this.storeImagePath)
						{
							// Paths are compared case-insensitively, and GetHashCode hashes them
							// case-insensitively as well.
							imagesEqual = (string.Compare(this.imagePath, fillProps.imagePath, true) == 0);
						}
						else
						{
							imagesEqual = (this.Image == fillProps.Image);
						}						
						// Transform and Image are compared with ==, which for these classes
						// compares references. Separately cloned matrices or images therefore do
						// not match.
						return ((this.Transform == fillProps.Transform) && (this.WrapMode == fillProps.WrapMode) && imagesEqual);
						
					case FillStyle.Hatch:
						return (this.FillColor == fillProps.fillColor && this.HatchStyle == fillProps.hatchStyle && this.backColor == fillProps.backColor);
						
					case FillStyle.LinearGradient:
						return (this.FillColor == fillProps.fillColor && this.LinearGradientMode == fillProps.linearGradientMode && this.backColor == fillProps.backColor);
						
					// PathGradient and CustomHatch fills never compare equal through Equals. The
					// == operator still returns true for the very same reference.
					case FillStyle.PathGradient:
						return false;
						
					case FillStyle.CustomHatch:
						return false;
						
					default:
						break;
				}
			}
			return false;
		}
		
		/// <summary>
		/// For Solid, Hatch and Texture, the hash mixes the same fields Equals compares. The other
		/// styles hash the style alone, which stays consistent because equal objects always share a
		/// style.
		/// </summary>
		public override int GetHashCode()
		{
			switch (FillStyle)
			{
				case FillStyle.Empty:
					return FillStyle.GetHashCode();
				
				case FillStyle.Solid:
					return (FillStyle.GetHashCode() ^ this.FillColor.GetHashCode());
					
				case FillStyle.Texture:
					// This hash includes the path in path mode and the image otherwise.
					return (FillStyle.GetHashCode() ^ storeImagePath.GetHashCode() 
					        ^ (this.storeImagePath
					            ? ((this.imagePath != null) ? StringComparer.CurrentCultureIgnoreCase.GetHashCode(this.imagePath) : 0)
					            : ((this.Image == null) ? 0 : this.Image.GetHashCode()))
					        ^ (this.Transform != null ? this.Transform.GetHashCode() : 0)
					        ^ this.WrapMode.GetHashCode());
					
				case FillStyle.Hatch:
					return (FillStyle.GetHashCode() ^ this.FillColor.GetHashCode() ^ this.HatchStyle.GetHashCode() ^ this.BackColor.GetHashCode());
					
				case FillStyle.LinearGradient:
					return FillStyle.GetHashCode();
					
				case FillStyle.PathGradient:
					return FillStyle.GetHashCode();
					
				case FillStyle.CustomHatch:
					return FillStyle.GetHashCode();
					
				default:
					break;
			}
			return FillStyle.GetHashCode();
		}
				
		#region CyDialogData Related Methods
		public override string DialogTitle
		{
			get
			{
				return ResourceHelper.GetString("strFillBuilder");
			}
		}
		
		/// <summary>
		/// Rejects a null destination and any destination that is not a FillProperties. Copying
		/// onto itself does nothing.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}
			
			if(destination == this)
			{
				return;
			}
			
			FillProperties destinationFillProps = destination as FillProperties;
			if (destinationFillProps == null)
			{
				throw new BaseArgumentException(ResourceHelper.GetString("strInvalidCopyTargetData"), "destination");
			}
			
			this.CopyTo(destinationFillProps);
		}
		#endregion
		
		#region Page Provider Related Methods
		/// <summary>
		/// Loads the 32-pixel icon for size 32 and the small bitmap for every other size. If
		/// loading fails, it logs the stack trace and returns a blank 16x16 bitmap.
		/// </summary>
		protected virtual Bitmap GetListImage(int size)
		{
			try
			{
				Bitmap bitmap = null;
				if (size == 32)
				{
					bitmap = ResourceHelper.LoadBitmap("images/tbb_cy_filleditors32.ico");
				}
				else
				{
					bitmap = ResourceHelper.LoadBitmap("images/tbb_cy_filleditors.bmp");
				}
				if (bitmap == null)
				{
					bitmap = new Bitmap(size, size);
				}					
				return bitmap;
			}
			catch(Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
			return (new Bitmap(16, 16));
		}
		
		/// <summary>
		/// Builds the single dialog page bound to this object. Customized text is used only when it
		/// is non-empty, and custom list and tree images take precedence over the loaded ones.
		/// </summary>
		public virtual bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
			{
				return false;
			}
			
			FillPropertiesPage fillPropsPage = new FillPropertiesPage();
			fillPropsPage.SetDataReference(this);
			
			if (this.customText != null)
			{
				if (this.customText.Length > 0)
				{
					fillPropsPage.Text = this.customText;
				}
			}
			
			if (this.customListImage != null)
			{
				fillPropsPage.ListImage = this.customListImage;
			}
			else
			{
				fillPropsPage.ListImage = this.GetListImage(32);
			}
			
			if (this.customTreeImage != null)
			{
				fillPropsPage.TreeImage = this.customTreeImage;
			}
			else
			{
				fillPropsPage.TreeImage = this.GetListImage(16);
			}
			
			args.AddDialogPage(fillPropsPage);
			
			return true;
		}
		
		public int PageCount
		{
			get
			{
				return 1;
			}
		}

		/// <summary>
		/// Only index 0 is honoured, matching PageCount of 1.
		/// </summary>
		public void CustomizeText(int pageIndex, string text)
		{
			if (pageIndex == 0)
			{
				this.customText = text;
			}
		}
		
		/// <summary>
		/// Disposes the previous custom images before taking the new ones. From then on, this
		/// object holds the images passed in.
		/// </summary>
		public void CustomizeImage(int pageIndex, Image listImage, Image treeImage)
		{
			if (pageIndex == 0)
			{
				if (this.customListImage != null)
				{
					this.customListImage.Dispose();
				}
				this.customListImage = listImage;
				if (this.customTreeImage != null)
				{
					this.customTreeImage.Dispose();
				}
				this.customTreeImage = treeImage;
			}
		}
		#endregion
		
		#region Defaults Provider Related Methods		
		/// <summary>
		/// Reads each option from the configuration category, or from an embedded subcategory for
		/// this object. A missing option falls back to a default. Two of these defaults differ from
		/// the constructor's: Cross hatch and Vertical gradient.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category;
			
			category = eventArgs.ConfigCategory;
			if (GlobalConfig.IsEmbeddedCategory(category, this))
			{
				category = GlobalConfig.CreateSubCategory(category, this, eventArgs.PrefixIndex);
			}
			if (category == null)
			{
				return false;
			}
			
			CyConfigOption catOption;
			catOption = category.Options["fillStyle"];
			if (catOption != null && catOption.Value != null)
			{
				fillStyle = (FillStyle)catOption.Value;
			}
			else
			{
				fillStyle = FillStyle.Empty;
			}
			
			catOption = category.Options["fillColor"];
			if (catOption != null && catOption.Value != null)
			{
				fillColor = (Color)catOption.Value;
			}
			else
			{
				fillColor = Color.Black;
			}
			
			catOption = category.Options["backColor"];
			if (catOption != null && catOption.Value != null)
			{
				backColor = (Color)catOption.Value;
			}
			else
			{
				backColor = Color.White;
			}
			
			catOption = category.Options["hatchStyle"];
			if (catOption != null && catOption.Value != null)
			{
				hatchStyle = (HatchStyle)catOption.Value;
			}
			else
			{
				hatchStyle = HatchStyle.Cross;
			}
			
			// Defaults always work in path mode, because only the image path is stored in
			// configuration.
			storeImagePath = true;
			catOption = category.Options["imagePath"];
			// When the option is absent, imagePath keeps its previous value.
			if (catOption != null)
			{
				if (catOption.Value != null)
				{
					imagePath = (string)catOption.Value;
				}
			}
			if (imagePath != null)
			{
				if (imagePath.Length > 0)
				{
					// The path is resolved against the default image paths. A missing file leaves
					// image unchanged, and a load failure sets it to null.
					try
					{
						string absImagePath = IOManager.IORegistry[CyFileType.Image].DefaultPaths.GetAbsolutePath(imagePath);
						if (System.IO.File.Exists(absImagePath))
						{
							image = Image.FromFile(absImagePath);
						}
					}
					catch
					{
						image = null;
					}
				}
			}
			
			catOption = category.Options["transform"];
			if (catOption != null && catOption.Value != null)
			{
				transform = (Matrix)catOption.Value;
			}
			else
			{
				transform = null;
			}
			
			catOption = category.Options["wrapMode"];
			if (catOption != null && catOption.Value != null)
			{
				wrapMode = (WrapMode)catOption.Value;
			}
			else
			{
				wrapMode = WrapMode.Tile;
			}
			
			catOption = category.Options["linearGradientMode"];
			if (catOption != null && catOption.Value != null)
			{
				linearGradientMode = (LinearGradientMode)catOption.Value;
			}
			else
			{
				linearGradientMode = LinearGradientMode.Vertical;
			}
			
			catOption = category.Options["cHatch"];
			if (catOption != null && catOption.Value != null)
			{
				cHatch = (CustomHatch)catOption.Value;
			}
			else
			{
				cHatch = null;
			}
			
			return true;
		}
		
		/// <summary>
		/// Writes every field except the image itself, which is represented only by imagePath.
		/// Returns whether the configuration could persist the changes.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category;
			
			category = eventArgs.ConfigCategory;
			if (GlobalConfig.IsEmbeddedCategory(category, this))
			{
				category = GlobalConfig.CreateSubCategory(category, this, eventArgs.PrefixIndex);
			}
			if (category == null)
			{
				return false;
			}
			
			CyConfigOption catOption;
			// The second indexer argument is true for every option written here.
			catOption = category.Options["fillStyle", true];
			if (catOption != null)
			{
				catOption.Value = fillStyle;
			}
			
			catOption = category.Options["fillColor", true];
			if (catOption != null)
			{
				catOption.Value = fillColor;
			}
			
			catOption = category.Options["backColor", true];
			if (catOption != null)
			{
				catOption.Value = backColor;
			}
			
			catOption = category.Options["hatchStyle", true];
			if (catOption != null)
			{
				catOption.Value = hatchStyle;
			}
			
			catOption = category.Options["imagePath", true];
			if (catOption != null)
			{
				catOption.Value = imagePath;
			}
			
			catOption = category.Options["transform", true];
			if (catOption != null)
			{
				catOption.Value = transform;
			}
			
			catOption = category.Options["wrapMode", true];
			if (catOption != null)
			{
				catOption.Value = wrapMode;
			}
			
			catOption = category.Options["linearGradientMode", true];
			if (catOption != null)
			{
				catOption.Value = linearGradientMode;
			}
			
			catOption = category.Options["cHatch", true];
			if (catOption != null)
			{
				catOption.Value = cHatch;
			}
			
			return category.Configuration.PersistChanges();
		}
		#endregion
		
		#region ICloneable Members
		/// <summary>
		/// Goes through the copy constructor, so the clone owns its own image, transform and custom
		/// hatch.
		/// </summary>
		public override object Clone()
		{
			return (new FillProperties(this));
		}
		#endregion
		
		#region IDisposable Members
		/// <summary>
		/// The image is released only on an explicit dispose. The flag stops a second release, and
		/// the base class is disposed even if releasing throws.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (!this.disposed)
				{
					if (disposing)
					{
						if (this.image != null)
						{
							this.image.Dispose();
							this.image = null;
						}
					}
				}
				this.disposed = true;
			}
			finally
			{
				base.Dispose(disposing);
			}
		}
		#endregion
		
		#region ISerializable Members
		/// <summary>
		/// The keys and the choice between path and image mirror the serialization constructor. The
		/// matrix is stored as its Elements array, or null when there is none.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			
			info.AddValue("fillStyle", fillStyle);
			info.AddValue("fillColor", fillColor);
			info.AddValue("backColor", backColor);
			info.AddValue("hatchStyle", hatchStyle);
			info.AddValue("storeImagePath", this.storeImagePath);
			if (this.storeImagePath)
			{
				info.AddValue("imagePath", this.imagePath);
			}
			else
			{
				info.AddValue("image", image);
			}
			info.AddValue("transform", (transform != null ? transform.Elements : null));
			info.AddValue("wrapMode", wrapMode);
			info.AddValue("linearGradientMode", linearGradientMode);
			info.AddValue("cHatch", this.cHatch);
		}
		
		/// <summary>
		/// After a Texture fill in path mode is deserialized without an image, the bitmap is
		/// reloaded from the resolved path.
		/// </summary>
		public override void OnDeserialization(object sender)
		{
			base.OnDeserialization (sender);
			if (this.fillStyle == FillStyle.Texture)
			{
				if (this.storeImagePath)
				{
					if (this.image == null)
					{
						if (this.imagePath != null)
						{
							if (this.imagePath.Length > 0)
							{
								string absimgPath = IOManager.IORegistry[CyFileType.Image].DefaultPaths.GetAbsolutePath(this.imagePath);
								if (absimgPath != null)
								{		
									this.image = new Bitmap(absimgPath);
								}
							}
						}
					}
				}
			}
		}
		#endregion
		
		/// <summary>
		/// Deep-copies every field into fillProps.
		/// </summary>
		private void CopyTo(FillProperties fillProps)
		{
			fillProps.FillStyle = FillStyle;
			fillProps.FillColor = FillColor;
			fillProps.BackColor = BackColor;
			fillProps.HatchStyle = HatchStyle;
			fillProps.StoreImagePath = StoreImagePath;
			fillProps.ImagePath = ImagePath;
			// The destination's old image is disposed unless it is the same object as this one's.
			if ((this.image == null) || (this.image != null) && (fillProps.image != this.image))
			{
				//dispose the image
				if (fillProps.image != null)
				{
					fillProps.image.Dispose();
					fillProps.image = null;
				}
			}
			if (this.image != null)
			{
				// Assigns a clone rather than the source image, so each instance can dispose its
				// own copy.
				fillProps.image = (this.image.Clone() as Image);
			}
			if (this.Transform == null)
			{
				fillProps.Transform = null;
			}
			else
			{
				fillProps.Transform = this.Transform.Clone();
			}
			fillProps.WrapMode = this.WrapMode;
			fillProps.LinearGradientMode = this.LinearGradientMode;
			if (this.cHatch == null)
			{
				fillProps.cHatch = null;
			}
			else
			{
				// An existing destination hatch is updated in place; otherwise a new copy is
				// created.
				if (fillProps.cHatch == null)
				{
					fillProps.cHatch = new CustomHatch(this.cHatch);
				}
				else
				{
					fillProps.CHatch.CopyValuesFrom(this.cHatch);
				}
			}			
		}
	}
}
