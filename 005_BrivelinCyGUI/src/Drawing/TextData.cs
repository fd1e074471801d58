using System;
using System.Runtime.Serialization;
using System.Drawing;

using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// Encapsulates parameters that define how text is to be displayed.
	/// </summary>
	[Serializable()]
	public class TextData: CyDialogData, ICyDialogDefaultsProvider {
		//----------------------------------
		//  Constructors
		//----------------------------------
		/// <summary>
		/// Constructor creating default member values.
		/// </summary>
		public TextData()
			: base() {
			// Set version to current
			this.DataVersion = VERSION_CURRENT;

			// Initialize default values
			this.familyName = "Arial";
			// Defaults are 2.5 mm for Height and 0.1 m for WorldHeight; the charset and pitch are
			// 0.
			this.color = Color.Black;
			this.style = FontStyle.Regular;
			this.scaled = false;
			this.height = defaultHeight;
			this.worldHeight = defaultWorldHeight;
			this.hAlign = HAlignment.Left;
			this.vAlign = VAlignment.Top;
			this.gdiCharSet = 0;
			this.gdiPitchAndFamily = 0;
		}

		/// <summary>
		/// Constructor creating data based on source information.
		/// </summary>
		/// <param name="theFont">Specifies the font information.</param>
		/// <param name="fontColor">The font color to use.</param>
		/// <param name="scaled">True if the font is to be displayed in scaled units.</param>
		/// <param name="worldHeight">World units (currently meters) to display the textual height.</param>
		public TextData( Font theFont, Color fontColor, bool scaled, double worldHeight, HAlignment hAlign, VAlignment vAlign )
			: base() {
			// Set version to current
			this.DataVersion = VERSION_CURRENT;

			// Initialize default values
			this.familyName = theFont.Name;
			this.color = fontColor;
			this.style = theFont.Style;
			this.scaled = scaled;
			// Font.Size is in the font's own unit, so convert via points to the millimetres CreateFont expects.
			this.height = theFont.SizeInPoints * 25.4f / 72f;
			this.worldHeight = worldHeight;
			this.hAlign = hAlign;
			this.vAlign = vAlign;
			this.gdiCharSet = theFont.GdiCharSet;
			// Pitch and family are not read from the font, so this is always 0 on this path.
			this.gdiPitchAndFamily = 0;
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="textData">Source to clone.</param>
		/// <exception cref="Brivelin.CyUtil.BaseArgumentNullException">Thrown if <paramref name="textData">textData</paramref> is null.</exception>
		public TextData( TextData textData )
			: base( textData ) {
			// The base copy constructor has already received textData before this null check runs.
			if( textData == null ) {
				throw new BaseArgumentNullException( "textData" );
			}

			// Use helper method to copy values
			textData.CopyValuesTo( this );
		}

		/// <summary>
		/// Overridden deserialization constructor.
		/// </summary>
		/// <param name="info">Serialization information.</param>
		/// <param name="context">Serialization steaming context.</param>
		protected TextData( SerializationInfo info, StreamingContext context )
			: base( info, context ) {
			this.familyName = (string)info.GetValue( "FamilyName", typeof( string ) );
			this.color = (Color)info.GetValue( "Color", typeof( Color ) );
			this.style = (FontStyle)info.GetValue( "FontStyle", typeof( FontStyle ) );
			this.scaled = (bool)info.GetValue( "Scaled", typeof( bool ) );
			this.height = (float)info.GetValue( "Height", typeof( float ) );
			this.worldHeight = (double)info.GetValue( "WorldHeight", typeof( double ) );

			// Version 1 and later properties
			this.hAlign = HAlignment.Left;
			this.vAlign = VAlignment.Top;
			if( this.DataVersion >= 1 ) {
				try {
					this.hAlign = (HAlignment)info.GetValue( "HAlign", typeof( HAlignment ) );
					this.vAlign = (VAlignment)info.GetValue( "VAlign", typeof( VAlignment ) );
				} catch( SerializationException e ) {
					// A missing key is logged as a warning rather than thrown, so the rest of the
					// object still loads.
					Logging.Log( this, "Exception", e.Message, LoggingType.Warning );
				}
			}

			// Version 3 and later properties
			this.gdiCharSet = 0;
			this.gdiPitchAndFamily = 0;
			if( this.DataVersion >= 3 ) {
				try {
					// GdiCharSet
					this.gdiCharSet = info.GetByte( "GdiCharSet" );
					this.gdiPitchAndFamily = info.GetByte( "GdiPitchAndFamily" );
				} catch( SerializationException e ) {
					Logging.Log( this, "Exception", e.Message, LoggingType.Warning );
				}
			}
		}

		//----------------------------------
		//  Properties
		//----------------------------------
		/// <summary>
		/// Gets or sets the family name of the font.
		/// </summary>
		public string FamilyName {
			get {
				return this.familyName;
			}
			set {
				this.familyName = value;
			}
		}

		/// <summary>
		/// Gets or sets the text color.
		/// </summary>
		public Color Color {
			get {
				return this.color;
			}
			set {
				this.color = value;
			}
		}

		/// <summary>
		/// Gets or sets a flag indicating whether or not the font is bold.
		/// </summary>
		public bool Bold {
			get {
				return FlagSet.AnyFlagsSet( this.style, FontStyle.Bold );
			}
			set {
				int fontStyleInt = (int)this.style;

				if( value )
					FlagSet.SetFlag( ref fontStyleInt, (int)FontStyle.Bold );
				else
					FlagSet.RemoveFlag( ref fontStyleInt, (int)FontStyle.Bold );

				this.style = (FontStyle)fontStyleInt;
			}
		}

		/// <summary>
		/// Gets or sets a flag indicating whether or not the font is italic.
		/// </summary>
		public bool Italic {
			get {
				return FlagSet.AnyFlagsSet( this.style, FontStyle.Italic );
			}
			set {
				int fontStyleInt = (int)this.style;

				if( value )
					FlagSet.SetFlag( ref fontStyleInt, (int)FontStyle.Italic );
				else
					FlagSet.RemoveFlag( ref fontStyleInt, (int)FontStyle.Italic );

				this.style = (FontStyle)fontStyleInt;
			}
		}

		/// <summary>
		/// Gets or sets a flag indicating whether or not the font has underline.
		/// </summary>
		public bool Underline {
			get {
				return FlagSet.AnyFlagsSet( this.style, FontStyle.Underline );
			}
			set {
				int fontStyleInt = (int)this.style;

				if( value )
					FlagSet.SetFlag( ref fontStyleInt, (int)FontStyle.Underline );
				else
					FlagSet.RemoveFlag( ref fontStyleInt, (int)FontStyle.Underline );

				this.style = (FontStyle)fontStyleInt;
			}
		}

		/// <summary>
		/// Gets or sets a value that indicates whether or not the font has a scaled size.
		/// </summary>
		public bool Scaled {
			get {
				return this.scaled;
			}
			set {
				this.scaled = value;
			}
		}

		/// <summary>
		/// Gets or sets the height as specified in the specified display units.
		/// </summary>
		/// <seealso cref="GraphicsUnit"/>
		public float Height {
			get {
				return this.height;
			}
			set {
				// The height setter never stores less than 0.5 mm.
				this.height = Util.Max( value, 0.5f );
			}
		}

		/// <summary>
		/// Gets or sets the world height as specified in world/graph units (currently meters).
		/// </summary>
		public double WorldHeight {
			get {
				return this.worldHeight;
			}
			set {
				// The world height setter never stores less than 0.001 m.
				this.worldHeight = Util.Max( value, 0.001 );
			}
		}

		/// <summary>
		/// Gets or sets the style of the font.
		/// </summary>
		public FontStyle Style {
			get {
				return this.style;
			}
			set {
				this.style = value;
			}
		}

		/// <summary>
		/// Gets or sets the horizontal alignment mode of the text.
		/// </summary>
		public HAlignment HAlign {
			get {
				return this.hAlign;
			}
			set {
				this.hAlign = value;
			}
		}

		/// <summary>
		/// Gets or sets the vertical alignment mode of the text.
		/// </summary>
		public VAlignment VAlign {
			get {
				return this.vAlign;
			}
			set {
				this.vAlign = value;
			}
		}

		/// <summary>
		/// Gets or sets the GDI character set code.
		/// </summary>
		public byte GdiCharSet {
			get {
				return this.gdiCharSet;
			}
			set {
				this.gdiCharSet = value;
			}
		}

		/// <summary>
		/// Gets or sets the GDI pitch and family value.
		/// </summary>
		public byte GdiPitchAndFamily {
			get {
				return this.gdiPitchAndFamily;
			}
			set {
				this.gdiPitchAndFamily = value;
			}
		}

		//----------------------------------
		//  Methods
		//----------------------------------
		/// <summary>
		/// Creates a font based on this data's attributes.
		/// </summary>
		/// <returns>Generated font.</returns>
		public Font CreateFont() {
			// Scaled fonts are sized from WorldHeight at 20 mm per world unit; the default 0.1
			// gives 2 mm.
			if( this.scaled ) {
				// Create a font relative to 20 pixel height at 100% AP scale (20/25.3998 = 0.7874015747)
				return new Font( this.familyName, (float)(20.0 * Util.Max( this.worldHeight, 0.001 )), this.style, GraphicsUnit.Millimeter, this.gdiCharSet );
			}
			else {
				// Use the stored height (using the minimum size enforced via validation)
				return new Font( this.familyName, Util.Max( this.height, 0.5f ), this.style, GraphicsUnit.Millimeter, this.gdiCharSet );
			}
		}

		/// <summary>
		/// Creates a string representing the text values for this object.
		/// </summary>
		/// <returns>Generated sample text.</returns>
		public string CreateSampleText() {
			// Create sample text based on whether this is scaled or not
			string sampleSize;
			// The sample shows metres for scaled text and millimetres otherwise, both with two
			// decimals.
			if( this.scaled )
				sampleSize = string.Format( "{0:f2}m", this.worldHeight );
			else
				sampleSize = string.Format( "{0:f2}mm", this.height );

			// Add size key
			return "Schrift: " + sampleSize;
		}

		/// <summary>
		/// Determines whether two values are equal.
		/// </summary>
		/// <param name="lineProps1">First value to compare.</param>
		/// <param name="lineProps2">Second value to compare.</param>
		/// <returns>True if values are equal, false otherwise.</returns>
		public static bool operator ==( TextData lineProps1, TextData lineProps2 ) {
			// The casts to object avoid calling this operator recursively; a reference match,
			// including two nulls, is equal.
			if( (object)lineProps1 == (object)lineProps2 ) {
				return true;
			}
			if( (object)lineProps1 == null || (object)lineProps2 == null ) {
				return false;
			}
			return lineProps1.Equals( lineProps2 );
		}

		/// <summary>
		/// Determines whether two values are not equal.
		/// </summary>
		/// <param name="lineProps1">First value to compare.</param>
		/// <param name="lineProps2">Second value to compare.</param>
		/// <returns>False if values are equal, true otherwise.</returns>
		public static bool operator !=( TextData lineProps1, TextData lineProps2 ) {
			return !(lineProps1 == lineProps2);
		}

		/// <summary>
		/// Determines if the specified System.Object is equal this instance of this object.
		/// </summary>
		/// <param name="obj">The System.Object to compare with the current System.Object.</param>
		/// <returns>True if the System.Object passed was considered equal, false otherwise.</returns>
		public override bool Equals( object obj ) {
			if( obj == null )
				return false;

			// Additional checks to ensure matching type
			TextData theOtherSource = obj as TextData;
			if( theOtherSource != null ) {
				// Match requirements of a non-scaled text
				if( String.Compare( this.familyName, theOtherSource.familyName, true ) == 0 &&
					this.color == theOtherSource.color && this.style == theOtherSource.style &&
					this.scaled == theOtherSource.scaled ) {
					// Only the height that applies to the current mode is compared; the unused
					// height, the charset and the pitch are ignored.
					if( this.scaled ? (Util.NearEqual( this.worldHeight, theOtherSource.worldHeight ))
						: (Util.NearEqual( this.height, theOtherSource.height )) ) {
						return (this.hAlign == theOtherSource.hAlign && this.vAlign == theOtherSource.vAlign);
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Gets a hash code representing this object based on scaling and other parameters.
		/// </summary>
		/// <returns>A 32-bit signed integer that is the hash code for this instance of this object.</returns>
		public override int GetHashCode() {
			// Like Equals, familyName's hash ignores case, so names that differ only in case
			// hash alike; a null familyName throws here.
			int result =
				StringComparer.CurrentCultureIgnoreCase.GetHashCode( this.familyName ) ^
				this.color.GetHashCode() ^
				this.style.GetHashCode() ^
				(this.scaled ? this.worldHeight.GetHashCode() : this.height.GetHashCode()) ^
				this.hAlign.GetHashCode() ^ this.vAlign.GetHashCode();

			return result;
		}

		/// <summary>
		/// Copies the values of this instance to the specified destination for this object and
		/// any derived types.
		/// </summary>
		/// <param name="destination">The destination object to which to copy the values of this
		/// instance.</param>
		/// <exception cref="Brivelin.CyUtil.BaseArgumentNullException">
		/// Thrown if <paramref name="destination">destination</paramref> is null.
		/// </exception>
		/// <exception cref="Brivelin.CyUtil.BaseArgumentException">
		/// Thrown if <paramref name="destination">destination</paramref> is not a <see cref="TextData">TextData</see>.
		/// </exception>
		public override void CopyValuesTo( CyDialogData destination ) {
			// Validate parameters
			if( destination == null ) {
				throw new BaseArgumentNullException( "destination" );
			}
			// Copying onto itself is a no-op.
			if( destination == this ) {
				return;
			}

			// Check type
			TextData destData = destination as TextData;
			if( destData == null ) {
				throw new BaseArgumentException( "Expecting destination of type LineProperties", "destination" );
			}

			// Copy properties
			this.CopyValuesTo( destData );
		}

		/// <summary>
		/// Reads the configuration default values from the global configuration.
		/// </summary>
		/// <param name="eventArgs">Additional information needed when reading defaults.</param>
		/// <returns>True if the global configuration defaults were read, false otherwise.
		/// </returns>
		public bool ReadDefaults( CyDialogDefaultsEventArgs eventArgs) {
			// Get the global configuration category
			CyConfigCategory category = eventArgs.ConfigCategory;
			// An embedded category is given a sub-category keyed by PrefixIndex, so several
			// TextData instances can keep separate defaults.
			if( GlobalConfig.IsEmbeddedCategory( category, this ) ) {
				category = GlobalConfig.CreateSubCategory( category, this, eventArgs.PrefixIndex );
			}
			if( category == null ) {
				return false;
			}

			// Initialize all properties
			CyConfigOption option;

			// FamilyName
			option = category.Options["FamilyName"];
			// Absent or null options keep the current value; stored values are not clamped to the
			// minimums.
			if( option != null && option.Value != null ) {
				this.familyName = (string)option.Value;
			}

			// Color
			option = category.Options["Color"];
			if( option != null && option.Value != null ) {
				this.color = (Color)option.Value;
			}

			// FontStyle
			option = category.Options["FontStyle"];
			if( option != null && option.Value != null ) {
				this.style = (FontStyle)option.Value;
			}

			// Scaled
			option = category.Options["Scaled"];
			if( option != null && option.Value != null ) {
				this.scaled = (bool)option.Value;
			}

			// Height
			option = category.Options["Height"];
			if( option != null && option.Value != null ) {
				this.height = (float)option.Value;
			}

			// WorldHeight
			option = category.Options["WorldHeight"];
			if( option != null && option.Value != null ) {
				this.worldHeight = (double)option.Value;
			}

			// HAlign
			option = category.Options["HAlign"];
			if( option != null && option.Value != null ) {
				this.hAlign = (HAlignment)option.Value;
			}

			// VAlign
			option = category.Options["VAlign"];
			if( option != null && option.Value != null ) {
				this.vAlign = (VAlignment)option.Value;
			}

			// GdiCharSet and GdiPitchAndFamily are neither read nor written as defaults.
			return true;
		}

		/// <summary>
		/// Writes the configuration default values to the global configuration.
		/// </summary>
		/// <param name="eventArgs">Additional information needed when reading defaults.</param>
		/// <returns>True if the global configuration defaults were written, false otherwise.
		/// </returns>
		public bool WriteDefaults( CyDialogDefaultsEventArgs eventArgs ) {
			// Get the global configuration category
			CyConfigCategory category = eventArgs.ConfigCategory;
			if( GlobalConfig.IsEmbeddedCategory( category, this ) ) {
				category = GlobalConfig.CreateSubCategory( category, this, eventArgs.PrefixIndex );
			}
			if( category == null ) {
				return false;
			}

			// Initialize all properties
			CyConfigOption option;

			// FamilyName
			option = category.Options["FamilyName", true];
			if( option != null ) {
				option.Value = this.familyName;
			}

			// Color
			option = category.Options["Color", true];
			if( option != null ) {
				option.Value = this.color;
			}

			// FontStyle
			option = category.Options["FontStyle", true];
			if( option != null ) {
				option.Value = this.style;
			}

			// Scaled
			option = category.Options["Scaled", true];
			if( option != null ) {
				option.Value = this.scaled;
			}

			// Height
			option = category.Options["Height", true];
			if( option != null ) {
				option.Value = this.height;
			}

			// WorldHeight
			option = category.Options["WorldHeight", true];
			if( option != null ) {
				option.Value = this.worldHeight;
			}

			// HAlign
			option = category.Options["HAlign", true];
			if( option != null ) {
				option.Value = this.hAlign;
			}

			// VAlign
			option = category.Options["VAlign", true];
			if( option != null ) {
				option.Value = this.vAlign;
			}

			// Persist changes
			return category.Configuration.PersistChanges();
		}

		/// <summary>
		/// Creates a clone of this graphic using the copy constructor.
		/// </summary>
		/// <returns>Cloned graphic.</returns>
		public override object Clone() {
			return new TextData( this );
		}

		#region ISerializable Members
		/// <summary>
		/// Sets additional information into the serialization information class.
		/// </summary>
		public override void GetObjectData( SerializationInfo info, StreamingContext context ) {
			// Update Version
			this.DataVersion = VERSION_CURRENT;

			// Call base
			base.GetObjectData( info, context );

			// Store additional member values
			info.AddValue( "FamilyName", this.familyName );
			info.AddValue( "Color", this.color );
			info.AddValue( "FontStyle", this.style );
			info.AddValue( "Scaled", this.scaled );
			info.AddValue( "Height", this.height );
			info.AddValue( "WorldHeight", this.worldHeight );

			// Version-1 and later
			info.AddValue( "HAlign", this.hAlign );
			info.AddValue( "VAlign", this.vAlign );

			// Version 3 and later
			info.AddValue( "GdiCharSet", this.gdiCharSet );
			info.AddValue( "GdiPitchAndFamily", this.gdiPitchAndFamily );
		}
		#endregion

		//----------------------------------
		//  Utilities
		//----------------------------------
		private void CopyValuesTo( TextData destData ) {
			// Carry over all values
			destData.familyName = this.familyName;
			destData.color = this.color;
			destData.style = this.style;
			destData.scaled = this.scaled;
			destData.height = this.height;
			destData.worldHeight = this.worldHeight;
			destData.hAlign = this.hAlign;
			destData.vAlign = this.vAlign;
			destData.gdiCharSet = this.gdiCharSet;
			destData.gdiPitchAndFamily = this.gdiPitchAndFamily;
		}

		//----------------------------------
		//  Member Fields
		//----------------------------------
		private string familyName;
		private Color color;
		private FontStyle style;
		private bool scaled;
		private float height;
		private double worldHeight;
		private HAlignment hAlign;
		private VAlignment vAlign;
		private byte gdiCharSet;
		private byte gdiPitchAndFamily;

		//----------------------------------
		//  Constants
		//----------------------------------
		//     VERSION  DESCRIPTION
		// v0           Initial version
		// v1           Generalized for all cyGUI searches, now keeps an instance of LinePropertyData
		// v2           Removed Line properties, added scaled height property and query
		// v3           Changed computation method for scaled text, added font charset

		private const float minHeight = 0.5f;	// stored in mm
		public const float defaultHeight = 2.5f;   // stored in mm
		private const double minWorldHeight = 0.001;	// for graph (currently meters!)
		public const double defaultWorldHeight = 0.1;	// for graph (currently meters!)
		/// <summary>
		/// Raise this when adding serialized fields, and read the new keys only under a matching
		/// version check in the deserialization constructor.
		/// </summary>
		private const int VERSION_CURRENT = 3;

	}
}
