/*
 * Holds the editable state of a text object: the string, its line count, a TextData with font,
 * color, size and alignment, a rotation angle, and a Font built from the TextData. It can be
 * filled from defaults, from an existing V2DText, by copying or by deserialization. Each of these
 * paths rebuilds the font afterward so it matches the TextData. The class also supplies its dialog
 * page, stores defaults in a configuration category that may be a per-object subcategory, and
 * measures the text's world size in a view.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Controls;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.V2D;


namespace Brivelin.CyCore.Text
{
	[Serializable]
	public class TextProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region  Private data members (structs to be copied cannot contain properties)

		private string text;
		private int lineCount;

		private Font font;

		/// <summary>
		/// Created once per instance. Copying and default loading write into it rather than
		/// replacing it.
		/// </summary>
		private readonly TextData textData;

		private double angle;
		
		private bool disposed;
		#endregion

		#region  Constructors / Destructor

		public TextProperties(Type baseObjectType, Int32 subType)
			: base(baseObjectType, subType)
		{
			// New instances are stamped version 1, the layout that serializes TextData as one
			// object.
			DataVersion = 1;

			text = string.Empty;
			lineCount = 1;

			textData = new TextData();

			angle = 0.0;

			// Child text labels default to bottom vertical alignment.
			if (baseObjectType == typeof(BChildTextLabel))
				textData.VAlign = VAlignment.Bottom;

			CreateFontObject();
		}
		public TextProperties(Type baseObjectType, Int32 subType, V2DText v2dText)
			: base(baseObjectType, subType)
		{
			if (v2dText == null)
				throw new BaseArgumentNullException("v2dText", "TextProperties.TextProperties");

			text = v2dText.Text;
			lineCount = v2dText.LineCount;
			angle = v2dText.Angle;

			textData = new TextData(v2dText.TheFont, v2dText.FontColor, v2dText.Scaled, v2dText.WorldHeight, v2dText.HAlign, v2dText.VAlign);

			if (v2dText.Scaled)
				textData.WorldHeight = v2dText.WorldHeight;

			CreateFontObject();
		}
		public TextProperties(TextProperties source)
			: base(source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source", "TextProperties.TextProperties");

			// The readonly textData must exist before the private copy fills it.
			textData = new TextData();
			source.CopyValuesTo(this);

			CreateFontObject();
		}
		protected TextProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			text = (string)info.GetValue("text", typeof(string));
			lineCount = (int)info.GetValue("lineCount", typeof(int));

			// Version 1 or later stores the whole TextData. Older data stored family name, style,
			// color and height separately, and these are rebuilt into a fresh TextData.
			if (base.DataVersion >= 1)
				textData = (TextData)info.GetValue("textData", typeof(TextData));
			else
			{
				textData = new TextData();

				textData.FamilyName = (string)info.GetValue("textDataFamilyName", typeof(string));
				textData.Style = (FontStyle)info.GetValue("textDataStyle", typeof(FontStyle));
				textData.Color = (Color)info.GetValue("textDataColor", typeof(Color));
				textData.Height = (float)info.GetValue("textDataHeight", typeof(float));
			}

			angle = (double)info.GetValue("angle", typeof(double));

			CreateFontObject();
		}
		/// <summary>
		/// The disposed flag keeps the font from being disposed twice. The base Dispose runs in
		/// finally, so it runs even if releasing the font throws.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (!disposed)
				{
					if (disposing)
					{
						if (font != null)
						{
							font.Dispose();
							font = null;
						}
					}
				}

				disposed = true;
			}
			finally
			{
				base.Dispose(disposing);
			}
		}
		#endregion
		#region  Public properties

		[AssignableProperty(typeof(ResourceHelper), "strText", AssignablePropertyType.ConvertibleObject)]
		public string Text
		{
			// Each assignment recounts lines by splitting on Environment.NewLine. For example, "a"
			// gives 1, "a" + NewLine + "b" gives 2, and an empty string still gives 1.
			set
			{
				text = value;
				OnTextPropsChanged();
			}
			get { return text; }
		}
		public Int32 LineCount
		{
			// Stored as given, without being checked against Text; a later Text assignment
			// overwrites it.
			set { lineCount = value; }
			get { return lineCount; }
		}
		[AssignableProperty(typeof(ResourceHelper), "strTextData", AssignablePropertyType.DirectCast)]
		public TextData TextData
		{
			get
			{
				return textData;
			}
		}
		public Font Font
		{
			get	{ return font;	}
		}
		public Color Color
		{
			get { return textData.Color; }
		}
		[AssignableProperty(typeof(ResourceHelper), "strTextAngle", AssignablePropertyType.ConvertibleObject)]
		public double Angle
		{
			set { angle = value; }
			get { return angle; }
		}
		#endregion
		#region  Public methods

		/// <summary>
		/// Create a font object for the dialog editing and for 2DText creation from TextProperties.
		/// </summary>
		public void CreateFontObject()
		{
			// The previous font is disposed, so a Font obtained earlier from the Font property
			// must not be used after this call.
			if (font != null)
				font.Dispose();

			font = textData.CreateFont();
		}

		/// <summary>
		/// Measures the text after V2DText.GetOutputText has resolved it for the view's document.
		/// If the view is null, or is not a Form, the ref values come back unchanged.
		/// </summary>
		public void UpdateWorldDimensions(IView view, ref double worldHeight, ref double worldWidth)
		{
			if (view == null)
				return;

			UpdateWorldDimensions(view, ref worldHeight, ref worldWidth, V2DText.GetOutputText(text, view.Document, view));
		}
		public void UpdateWorldDimensions(IView view, ref double worldHeight, ref double worldWidth, string customText)
		{
			if (view == null)
				return;

			var form = view as Form;
			if (form != null)
			{
				Graphics g = form.CreateGraphics();
				double normFactor = 1.0;

				V2DText.GetTextBoxDIN(g, font, customText, ref worldHeight, ref worldWidth, ref normFactor);
				g.Dispose();

				// Scaled text keeps the measured aspect ratio but takes its height from
				// TextData.WorldHeight, then widens by 20 percent. For example, measured height 2
				// and width 10 give a ratio of 0.2. With normFactor 1 and WorldHeight 5, the
				// result is height 5 and width 5 / 0.2 * 1.2 = 30.
				if (textData.Scaled)
				{
					double wh_Per_ww = worldHeight / worldWidth;

					worldHeight = normFactor * textData.WorldHeight;
					worldWidth = worldHeight / wh_Per_ww;
					worldWidth *= 1.2;
				}
			}
		}
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");

			if (destination == (CyDialogData)this)
				return;

			TextProperties destinationT = destination as TextProperties;
			if (destinationT == null)
				throw new BaseArgumentException("Destination is not of type TextProperties");

			CopyValuesTo(destinationT);
			// The destination rebuilds its font from the TextData it just received.
			destinationT.CreateFontObject();
		}
		#endregion
		#region  ICyDialogPageProvider members

		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
				return false;

			TextPropertiesPage page = new TextPropertiesPage();
			page.ListImage = ResourceHelper.LoadBitmap("TextPropertiesPagePic");
			page.TreeImage = ResourceHelper.LoadBitmap("TextPropertiesPageTreePic");
			page.SetDataReference(this);

			if (args.ParentPageNode != null)
			{
				CyPageNode n = args.ParentPageNode.PageNodes.Add(page);
			}
			else
			{
				CyPageNode n = args.PageContainer.PageNodes.Add(page);
			}

			return true;
		}
		#endregion
		#region  ICyDialogDefaultsProvider members

		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			Brivelin.PrilaZo.Configuration.CyConfigCategory category = eventArgs.ConfigCategory;

			// For an embedded category, a subcategory for this object and prefix index is used
			// instead. The event args point at it with PrefixIndex -1 while TextData reads, then
			// are restored for the caller.
			if (GlobalConfig.IsEmbeddedCategory(category, this))
				category = GlobalConfig.CreateSubCategory(category, this, eventArgs.PrefixIndex);

			if (category == null)
				return false;

			CyConfigCategory oldCat = eventArgs.ConfigCategory;
			int oldPrefixIndex = eventArgs.PrefixIndex;
			eventArgs.ConfigCategory = category;
			eventArgs.PrefixIndex = -1;

			textData.ReadDefaults(eventArgs);

			eventArgs.ConfigCategory = oldCat;
			eventArgs.PrefixIndex = oldPrefixIndex;

			Brivelin.PrilaZo.Configuration.CyConfigOption option;

			// The angle comes from the same, possibly sub, category. The font is rebuilt once all
			// values are in.
			option = category.Options["angle"];
			if ((option != null) && (option.Value != null))
				angle = (double)option.Value;

			CreateFontObject();

			return true;
		}
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			Brivelin.PrilaZo.Configuration.CyConfigCategory category = eventArgs.ConfigCategory;

			// Mirrors ReadDefaults: same subcategory choice and temporary swap of the event args,
			// then the angle is written and the configuration persisted.
			if (GlobalConfig.IsEmbeddedCategory(category, this))
				category = GlobalConfig.CreateSubCategory(category, this, eventArgs.PrefixIndex);

			if (category == null)
				return false;

			CyConfigCategory oldCat = eventArgs.ConfigCategory;
			int oldPrefixIndex = eventArgs.PrefixIndex;
			eventArgs.ConfigCategory = category;
			eventArgs.PrefixIndex = -1;

			textData.WriteDefaults(eventArgs);

			eventArgs.ConfigCategory = oldCat;
			eventArgs.PrefixIndex = oldPrefixIndex;

			Brivelin.PrilaZo.Configuration.CyConfigOption option;

			option = category.Options["angle", true];
			if (option != null)
				option.Value = angle;

			return category.Configuration.PersistChanges();
		}
		#endregion
		#region  Inherited members

		public override object Clone()
		{
			return new TextProperties(this);
		}
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Forced to 1 before the base writes, because the deserializing constructor branches
			// on base.DataVersion to pick the layout below.
			DataVersion = 1;

			base.GetObjectData(info, context);

			info.AddValue("text", text);
			info.AddValue("lineCount", lineCount);
			info.AddValue("textData", textData);
			info.AddValue("angle", angle);
		}
		#endregion

		#region  Copy helper methods

		/// <summary>
		/// Copies values and TextData contents but not the font, which callers rebuild afterward.
		/// </summary>
		private void CopyValuesTo(TextProperties destination)
		{
			destination.text = text;
			destination.lineCount = lineCount;
			destination.angle = angle;

			textData.CopyValuesTo(destination.textData);
		}
		#endregion
		#region  Other methods

		private void OnTextPropsChanged()
		{
			String[] lines = text.Split(new string[] { Environment.NewLine }, StringSplitOptions.None);
			lineCount = lines.Length;
		}
		#endregion
	}
}
