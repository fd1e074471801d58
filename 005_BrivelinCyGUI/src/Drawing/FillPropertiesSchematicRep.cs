/*
 * Variant of FillProperties that inherits all storage, brush creation, equality and serialization,
 * and changes only its dialog page. The page uses its own list and tree icons and is switched to
 * colour-only mode. Clone and the copy constructors keep this derived type.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyGUI.Drawing
{
	[Serializable]
	public class FillPropertiesSchematicRep : FillProperties, ISerializable, ICloneable
	{
		public FillPropertiesSchematicRep() : base()
		{
		}
		
		public FillPropertiesSchematicRep(FillStyle fillStyle, Color fillColor) : base(fillStyle, fillColor)
		{
		}
		
		public FillPropertiesSchematicRep(FillStyle fillStyle, Color fillColor, HatchStyle hatchStyle) : base(fillStyle, fillColor, hatchStyle)
		{
		}
		
		public FillPropertiesSchematicRep(FillProperties fillProps) : base(fillProps)
		{
		}
		
		public FillPropertiesSchematicRep(FillPropertiesSchematicRep fillProps) : base(fillProps)
		{
		}

		/// <summary>
		/// Passes everything to the base serialization constructor, so instances deserialize as
		/// this type with the same fields.
		/// </summary>
		protected FillPropertiesSchematicRep(SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}
		#region ICloneable Members
		public override object Clone()
		{
			return (new FillPropertiesSchematicRep(this));
		}
		#endregion
		
		#region Page Provider Related Methods
		/// <summary>
		/// Loads the icons as embedded resources next to ResourceHelper, 32-pixel for size 32 and
		/// the small bitmap otherwise. Any failure is logged and yields a blank 16x16 bitmap.
		/// </summary>
		protected override Bitmap GetListImage(int size)
		{
			try
			{
				Bitmap bitmap = null;
				if (size == 32)
				{
					bitmap = new Bitmap(typeof(ResourceHelper), "images/tbb_fillstylecolor_32.ico");
				}
				else
				{
					bitmap = new Bitmap(typeof(ResourceHelper), "images/tbb_fillstylecolor.bmp");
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
		
		public override bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
			{
				return false;
			}
			
			FillPropertiesPage fillPropsPage = new FillPropertiesPage();
			// Limits the page to colour choices. The mode is set before the data reference is
			// attached.
			fillPropsPage.OnlyColor = true;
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
		#endregion
	}
}
