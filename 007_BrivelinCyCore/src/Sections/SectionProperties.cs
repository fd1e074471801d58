/*
 * Holds section display settings: symbol color, text style, 2D line properties and display format.
 * It moves them between instances, serialization streams, a configuration category and a dialog
 * page. CopyFieldsTo is the shared copy step behind the copy constructor, Clone and CopyValuesTo.
 * Serialization writes DataVersion 1. Reading older data takes only the color and fills the rest
 * with the type constructor's defaults. ReadDefaults and WriteDefaults handle color and format
 * options directly and pass the text and line settings on to the nested objects.
 */
namespace Brivelin.CyCore.Sections
{
	using System;
	using System.Drawing;
	using System.Runtime.Serialization;
	using A;
	using Brivelin.CyCore;
	using Brivelin.CyCore.Graphics2D;
	using Brivelin.CyCore.Text;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Drawing;
	using Brivelin.CyMath;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Configuration;
	using ResourceHelper = Brivelin.CyCore.ResourceHelper;


	[Serializable]
	public class SectionProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		private Color symbolColor;
		private TextData textStyle;
		private Line2DProperties line2DProps;
		private SectionDisplayFormat displayFormat;


		public SectionProperties(System.Type baseObjectType, int subType) : base(baseObjectType, subType)
		{
			// DataVersion 1 marks instances that carry all four fields, matching what
			// GetObjectData writes.
			DataVersion = 1;
			this.symbolColor = Color.Black;
			this.textStyle = new TextData();
			this.displayFormat = SectionDisplayFormat.Letter;
			this.line2DProps = new Line2DProperties(typeof(BSection), 0);
		}


		public SectionProperties(SectionProperties source) : base(source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException(UA.L(9099), UA.L(15615));
			}
			
			// The fields here have no initializers, so textStyle and line2DProps are still null.
			// CopyFieldsTo therefore builds new copies instead of sharing the source's nested
			// objects.
			source.CopyFieldsTo(this);
		}

		
		protected SectionProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			this.symbolColor = (Color) info.GetValue(UA.L(15550), typeof(Color));
			// DataVersion has already been restored by the base constructor, so this branch
			// follows the stored version.
			if (this.DataVersion >= 1)
			{
				this.line2DProps = (Line2DProperties) info.GetValue(UA.L(15573), typeof(Line2DProperties));
				this.textStyle = (TextData) info.GetValue(UA.L(15596), typeof(TextData));
				this.displayFormat = (SectionDisplayFormat) info.GetValue(UA.L(15523), typeof(SectionDisplayFormat));
			}
			else
			{
				this.textStyle = new TextData();
				this.line2DProps = new Line2DProperties(typeof(BSection), 0);
				this.displayFormat = SectionDisplayFormat.Letter;
			}
		}
		

		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException(UA.L(7558));
			}
			// Copying onto itself is a no-op.
			if (destination == this)
			{
				return;
			}

			// A destination of any other CyDialogData type raises an argument exception.
			SectionProperties properties = destination as SectionProperties;
			if (properties == null)
			{
				throw new BaseArgumentException(UA.L(15331));
			}
			
			this.CopyFieldsTo(properties);
		}


		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
			{
				// Null args returns false before any page events are fired.
				return false;
			}

			// The same event args instance goes to both the adding and added events.
			AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);
			this.FireAddingDialogPages(e);

			SectionPropertiesPage page = new SectionPropertiesPage();
			page.SetDataReference(this);
			page.TreeImage = (Image) ResourceHelper.LoadBitmap(UA.L(15450));
			page.ListImage = (Image) ResourceHelper.LoadBitmap(UA.L(15475));
			// The page is nested under the given parent node, or otherwise added at the top level
			// of the container.
			if (args.ParentPageNode != null) 
			{
				CyPageNode node = args.ParentPageNode.PageNodes.Add(page);
			} 
			else 
			{
				CyPageNode node2 = args.PageContainer.PageNodes.Add(page);
			}
			
			this.FireAddedDialogPages(e);
			return true;
		}

		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory configCategory = eventArgs.ConfigCategory;
			if (configCategory == null)
			{
				return false;
			}

			// A missing option or a null value falls back to black. The format below likewise
			// falls back to Letter.
			CyConfigOption option = configCategory.Options[UA.L(15500)];
			if ((option != null) && (option.Value != null))
			{
				this.symbolColor = (Color) option.Value;
			}
			else
			{
				this.symbolColor = Color.Black;
			}

			option = configCategory.Options[UA.L(15523)];
			if ((option != null) && (option.Value != null))
			{
				this.displayFormat = (SectionDisplayFormat) option.Value;
			}
			else
			{
				this.displayFormat = SectionDisplayFormat.Letter;
			}
						
			// The nested results are not used, so the method returns true whenever a category
			// exists.
			bool result = this.textStyle.ReadDefaults(eventArgs);
			this.line2DProps.ReadDefaults(eventArgs);
			
			return true;
		}

		
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory configCategory = eventArgs.ConfigCategory;
			if (configCategory == null)
			{
				return false;
			}
			
			// A null option skips that value without failing the whole write.
			CyConfigOption option2 = configCategory.Options[UA.L(15550), true];
			if (option2 != null)
			{
				option2.Value = this.symbolColor;
			}
			
			option2 = configCategory.Options[UA.L(15523), true];
			if (option2 != null)
			{
				option2.Value = this.displayFormat;
			}

			bool result = this.textStyle.WriteDefaults(eventArgs);
			this.line2DProps.WriteDefaults(eventArgs);
			
			// The final result comes from PersistChanges, so success depends on the configuration
			// actually saving.
			return configCategory.Configuration.PersistChanges();
		}


		public override object Clone()
		{
			return new SectionProperties(this);
		}
		
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The version is set before the base writes it, so the stored number matches the four
			// values added below.
			DataVersion = 1;
			base.GetObjectData(info, context);
			info.AddValue(UA.L(15550), this.symbolColor);
			info.AddValue(UA.L(15573), this.line2DProps);
			info.AddValue(UA.L(15596), this.textStyle);
			info.AddValue(UA.L(15523), this.displayFormat);
		}


		public Color SymbolColor
		{
			get
			{
				return this.symbolColor;
			}
			set
			{
				this.symbolColor = value;
			}
		}


		/// <summary>
		/// There is no setter, so callers change the returned line and text objects in place.
		/// </summary>
		public Line2DProperties Line2DProps
		{
			get
			{
				return this.line2DProps;
			}
		}
		
		public TextData TextStyle
		{
			get
			{
				return this.textStyle;
			}
		}
		
		public SectionDisplayFormat DisplayFormat
		{
			get
			{
				return this.displayFormat;
			}
			set
			{
				this.displayFormat = value;
			}
		}


		/// <summary>
		/// Existing nested objects are updated in place, so any reference already held to them sees
		/// the new values. New ones are created only when they are missing. objectName, a base
		/// field, is copied as well.
		/// </summary>
		private void CopyFieldsTo(SectionProperties destination)
		{
			destination.symbolColor = this.symbolColor;
			if (destination.textStyle == null)
			{
				destination.textStyle = new TextData(this.textStyle);
			}
			else
			{
				destination.textStyle.CopyValuesFrom(this.textStyle);
			}
			if (destination.line2DProps == null)
			{
				destination.line2DProps = new Line2DProperties(this.line2DProps);
			}
			else
			{
				destination.line2DProps.CopyValuesFrom(this.line2DProps);
			}
			
			destination.objectName = this.objectName;
			destination.displayFormat = this.displayFormat;
		}


	}
}
