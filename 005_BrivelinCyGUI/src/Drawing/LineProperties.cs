using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyMath;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// LineProperties
	/// </summary>
	[Serializable()]
	public class LineProperties : CyDialogData, ICyDialogDefaultsProvider , ICloneable
	{		
		#region Constructors
		/// <summary>
		/// Constructor		
		/// </summary>
		public LineProperties() : this( Brivelin.CyGUI.Drawing.LineStyle.Solid, 0.25f, System.Drawing.Color.Black )
		{
		}
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="lineStyle"></param>
		public LineProperties( Brivelin.CyGUI.Drawing.LineStyle lineStyle ) : this( lineStyle, 0.25f, System.Drawing.Color.Black )
		{
		}
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="lineWidth"></param>
		/// <param name="lineColor"></param>
		public LineProperties( float lineWidth, Color lineColor ) : this( Brivelin.CyGUI.Drawing.LineStyle.Solid, lineWidth, lineColor )
		{			
		}
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="lineStyle"></param>
		/// <param name="lineWidth"></param>
		/// <param name="lineColor"></param>
		public LineProperties( Brivelin.CyGUI.Drawing.LineStyle lineStyle, float lineWidth, Color lineColor )
		{
			// PenStyle always starts as Solid; only the other constructors, properties or defaults
			// set a dash pattern.
			this.lineStyle = lineStyle;
			this.penStyle = Brivelin.CyGUI.Drawing.PenStyle.Solid;
			this.lineColor = lineColor;
			this.width = lineWidth;
			// No fill is created here, even for LineStyle.Filled; the LineStyle setter and
			// ReadDefaults create one when it is needed.
			this.fillProperties = null;
		}
		/// <summary>
		/// Copy-Constructor
		/// </summary>
		/// <param name="lineProps">The LineProperties to copy</param>
		public LineProperties( LineProperties lineProps ) : base( lineProps )
		{
			if( lineProps == null )
			{
				throw new BaseArgumentNullException( "lineProps" );
			}
			// Goes through the property setters, so Width is clamped to MinPenWidth and a Filled
			// style gets a FillProperties.
			lineProps.OnCopyValuesTo( this );
		}

		/// <summary>
		/// Serialization Constructor
		/// </summary>
		protected LineProperties( SerializationInfo info, StreamingContext context )
		{						
			this.lineStyle = (Brivelin.CyGUI.Drawing.LineStyle)info.GetValue( "LineStyle", typeof(Brivelin.CyGUI.Drawing.LineStyle) );
			this.penStyle = (Brivelin.CyGUI.Drawing.PenStyle)info.GetValue("PenStyle", typeof(Brivelin.CyGUI.Drawing.PenStyle) );
			this.lineColor = (Color)info.GetValue("LineColor" , typeof(Color) );
			this.width = (float)info.GetValue("Width", typeof(float) );
			// Fields are set directly, so a stored width below MinPenWidth is kept as it is.
			this.fillProperties = (FillProperties)info.GetValue("FillProperties", typeof(FillProperties) );						
		}
							
		#endregion
		
		#region Fields
		/// <summary>
		/// Empty LineProperties
		/// </summary>		
		public static readonly LineProperties Empty = new LineProperties( Brivelin.CyGUI.Drawing.LineStyle.Empty );
		/// <summary>
		/// default LineProperties
		/// </summary>
		public static readonly LineProperties Default = new LineProperties();
		/// <summary>
		/// min pen width
		/// </summary>
		public const float MinPenWidth = 0.01f;		
		#endregion
				
		#region Public 
		/// <summary>
		/// TableIndex
		/// </summary>
		public int TableIndex
		{
			get
			{
				// Maps PenStyle values starting at 100 onto zero-based table rows, for example a
				// value of 103 gives index 3. Pen styles below 100 give a negative index.
				return (int)(this.penStyle - 100);
			}
		}
		/// <summary>
		/// LineStyle
		/// </summary>
		[AssignableProperty( typeof(ResourceHelper), "strLineStyle", AssignablePropertyType.AssignableDataValue)]
		public Brivelin.CyGUI.Drawing.LineStyle LineStyle
		{
			get
			{
				return this.lineStyle;
			}
			set
			{										
				this.lineStyle = value;
				// Switching to Filled creates a default fill when there is none; switching away
				// keeps the existing fill.
				if( this.lineStyle == Brivelin.CyGUI.Drawing.LineStyle.Filled )
				{
					if( this.fillProperties == null )
				{
					this.fillProperties = new FillProperties();
				}
			}
		}
		}
		/// <summary>
		/// PenStyle
		/// </summary>
		[AssignableProperty( typeof(ResourceHelper), "strPenStyle", AssignablePropertyType.AssignableDataValue)]
		public Brivelin.CyGUI.Drawing.PenStyle PenStyle
		{
			get
			{
				return this.penStyle;
			}
			set
			{
				this.penStyle = value;
			}
		}
		/// <summary>
		/// LineColor
		/// </summary>
		[AssignableProperty( typeof(ResourceHelper), "strColor", AssignablePropertyType.AssignableDataValue)]
		public Color LineColor
		{
			get
			{
				return this.lineColor;
			}
			set
			{
				this.lineColor = value;
			}
		}
		/// <summary>
		/// LineWidth
		/// </summary>
		[AssignableProperty( typeof(ResourceHelper), "strLineWidth", AssignablePropertyType.AssignableDataValue)]
		public float Width
		{
			get
			{
				return this.width;
			}
			set
			{
				this.width = value;
				// Clamps to 0.01 so a zero or negative width cannot reach the pen; 0 becomes 0.01.
				if( this.width < LineProperties.MinPenWidth )
				{
					this.width = LineProperties.MinPenWidth; 
				}
			}
		}
		/// <summary>
		/// FillProperties
		/// </summary>
		[AssignableProperty( typeof(ResourceHelper), "strFillProperties", AssignablePropertyType.AssignableDataObject)]
		public FillProperties FillProperties
		{
			get
			{
				return this.fillProperties;
			}
			set
			{
				this.fillProperties = value;
			}
		}
		/// <summary>
		/// Creates a physical Pen with specified line styles and colors. 
		/// </summary>
		/// <param name="graphics">The graphics  to retrieve information from</param>		
		/// <returns>A newly created GDI+ Pen.</returns>
		public Pen CreatePen( System.Drawing.Graphics graphics )
		{
			if(graphics==null)
			{
				throw new BaseArgumentNullException("graphics");
			}
			
			// set unit width depending on current GraphicsUnit of the graphics device
			float unitWidth = this.SetGraphicsUnitWidth(graphics);

			return CreatePen( unitWidth );
		}
		/// <summary>
		/// Sets GraphicsUnit width depending on current gDIGraphics.PageUnit
		/// </summary>
		/// <param name="graphics"></param>
		public float SetGraphicsUnitWidth(System.Drawing.Graphics graphics)
		{						
			try
			{
				float unitWidth;
				switch( graphics.PageUnit )
				{
					case GraphicsUnit.Display: 
					case GraphicsUnit.Pixel: 
					{					
						// Millimetres to device pixels: width / 25.4 gives inches, times DPI. For
						// example 0.25 mm at 96 DPI is about 0.94 px.
						unitWidth = (float)(this.Width/25.3998 * graphics.DpiX);	// (1.0 mmm/1.0f) * ( Dpi / 1000")
						break;
					}
					case GraphicsUnit.Document: 
					{
						// Document units are 1/300 inch, so 0.25 mm becomes about 2.95 units.
						unitWidth = (this.Width/25.3998f)*300f;						//                 * ( 300 dpi/docunit)
						break;
					}
					case GraphicsUnit.Point: 
					{
						// Points are 1/72 inch, so 0.25 mm becomes about 0.71 pt.
						unitWidth = (this.Width/25.3998f)*72f;						//                 * ( 72 dpi/point)                        
						break;
					}
					case GraphicsUnit.Inch: 
					{
						unitWidth = (this.Width/25.3998f);							// (1.0mm/1.0f) / (1" / 25.3998 mm )                       
						break;
					}
					case GraphicsUnit.Millimeter:										// no conversion neccessary
					default: 
					{
						unitWidth = this.Width;						
						break;
					}
				}

				return unitWidth;
			}
			catch( Exception ex)
			{
                // If the unit conversion fails, the raw millimetre width is used instead of
                // throwing.
                Logging.Log( this, ex.StackTrace, LoggingType.Error );
				return this.Width;
			}
		}
		public Pen CreateHairlinePen()
		{
			// A width of 0 makes GDI+ draw a line one device pixel wide, whatever the page
			// transform.
			return CreatePen( 0f );
		}
		/// <summary>
		/// Sets the PenStyle of the pen
		/// </summary>
		/// <param name="pen">Pen to set</param>
		public void SetPenStyle( Pen pen )
		{
			if( pen == null )
			{
				return;
			}

			switch( this.PenStyle )
			{
				case Drawing.PenStyle.Solid:
				{
					pen.DashStyle = DashStyle.Solid;
					break;
				}
				case Drawing.PenStyle.Dash:
				{
					pen.DashStyle = DashStyle.Dash;
					break;
				}
				case Drawing.PenStyle.Dot:
				{
					pen.DashStyle = DashStyle.Dot;
					break;
				}
				case Drawing.PenStyle.DashDot:
				{
					pen.DashStyle = DashStyle.DashDot;
					break;
				}
				case Drawing.PenStyle.DashDotDot:
				{
					pen.DashStyle = DashStyle.DashDotDot;
					break;
				}
				// These styles get DashStyle.Custom without a DashPattern here; the caller has to
				// supply the pattern.
				case Drawing.PenStyle.ISO128_02:
				case Drawing.PenStyle.ISO128_04:
				case Drawing.PenStyle.ISO128_05:
				case Drawing.PenStyle.ISO128_07:
				case Drawing.PenStyle.ISO128_08:
				case Drawing.PenStyle.ISO128_09:
				{
					pen.DashStyle = DashStyle.Custom;
					break;
				}
				default:
				{
					pen.DashStyle = DashStyle.Solid;
					break;
				}
			}
		}
		/// <summary>
		/// Equality Operator
		/// </summary>
		/// <param name="lineProps1"></param>
		/// <param name="lineProps2"></param>
		/// <returns></returns>
		public static bool operator == ( LineProperties lineProps1, LineProperties lineProps2 )
		{
			// Casts to object so these checks do not call this operator again.
			if( (object)lineProps1 == (object)lineProps2 )
			{
				return true;
			}
			if( (object)lineProps1 == null || (object)lineProps2 == null )
			{
				return false;
			}
			return lineProps1.Equals( lineProps2 );
		}
        /// <summary>
        /// Inequality Operator
        /// </summary>
        /// <param name="lineProps1"></param>
        /// <param name="lineProps2"></param>
        /// <returns></returns>
        public static bool operator != ( LineProperties lineProps1, LineProperties lineProps2 )
		{
            return !( lineProps1 == lineProps2 );
		}
		/// <summary>
		/// Equals
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public override bool Equals(object obj)
		{
			if( obj == null )
			{
				return false;
			}
            LineProperties lineProps = obj as LineProperties;
            if (lineProps != null)
			{
				// Only Empty, Solid and Filled can compare equal; any other style is never equal
				// even to an identical object.
				if( lineStyle != lineProps.lineStyle )
				{
					return false;
				}
				switch( lineProps.lineStyle )
				{
					case Drawing.LineStyle.Empty:
					{
						return true;
					}
					case Drawing.LineStyle.Solid:
					{
						return CyMath.Util.NearEqual( this.width, lineProps.width )
							&& lineColor == lineProps.lineColor
							&& penStyle == lineProps.penStyle;
					}
					case Drawing.LineStyle.Filled:
					{
						// Colour is ignored for Filled lines, because the fill decides how they
						// look.
						return CyMath.Util.NearEqual( this.width, lineProps.width )
							&& penStyle == lineProps.penStyle
							&& fillProperties == lineProps.fillProperties;
					}				
				}				
			}
			return false;
		}
		/// <summary>
		/// GetHashCode
		/// </summary>
		/// <returns></returns>
		public override int GetHashCode()
		{					
			switch( LineStyle )
			{
				case Drawing.LineStyle.Empty:
				{					
					return LineStyle.GetHashCode();									
				}
				case Drawing.LineStyle.Solid:
				{					
					// Width is left out for Solid because Equals only near-compares it, and equal
					// objects must give equal hashes.
					return LineStyle.GetHashCode() ^ LineColor.GetHashCode() ^ PenStyle.GetHashCode();
				}
				case Drawing.LineStyle.Filled:
				{					
					// Width is left out because Equals only near-compares it; a null FillProperties
					// adds nothing to the hash.
					return LineStyle.GetHashCode() ^ PenStyle.GetHashCode() ^ ( FillProperties != null ? FillProperties.GetHashCode() : 0 );
				}				
			}
			return LineStyle.GetHashCode();
		}		
		#endregion	

		#region ICyData Overridings
		/// <summary>
		/// DialogTitle
		/// </summary>
		public override string DialogTitle
		{
			get
			{
				return ResourceHelper.GetString( "strLineProperties" );
			}
		}
		/// <summary>
		/// Assigns the values of this CyDialogData to specified destination CyDialogData
		/// </summary>
		/// <param name="destination">The CyDialogData to assign the values to.</param>
		/// <exception cref="System.ArgumentNullException"><i>destination</i> is <b>null</b> .</exception>		
		public override void CopyValuesTo( CyDialogData destination )
		{			
			if( destination == null )
			{
				throw new BaseArgumentNullException( "destination" );
			}

			// Copying onto itself would dispose or overwrite the fill it is reading from.
			if( destination == this )
			{
				return;
			}
			LineProperties dest = destination as LineProperties;
			if(dest == null)
			{
				throw new BaseArgumentException( "sAssignSameTypes", "destination");
			}		

			// assign
			this.OnCopyValuesTo( dest );
		}
		#endregion

		#region ICyDialogDefaultsProvider
		/// <summary>
		/// Reads all options this DialogData supports.
		/// </summary>
		/// <param name="eventArgs"></param>
		/// <returns></returns>
		public bool ReadDefaults( CyDialogDefaultsEventArgs eventArgs )
		{
			CyConfigCategory category = eventArgs.ConfigCategory;		
			// An embedded category gets its own sub-category, so several line settings can be
			// stored side by side under PrefixIndex.
			if( GlobalConfig.IsEmbeddedCategory(category,this) )
			{									
				category = GlobalConfig.CreateSubCategory( category, this, eventArgs.PrefixIndex );
			}

			if( category == null )
			{				
				return false;
			}
			// read
			CyConfigOption option = category.Options["LineStyle"];
			// Each option that is missing or null falls back to the constructor default, so a
			// partial store still gives a full set of values.
			if( option != null && option.Value!=null )
			{                
				this.lineStyle = (Brivelin.CyGUI.Drawing.LineStyle) option.Value;
			}
			else
			{
				lineStyle = Brivelin.CyGUI.Drawing.LineStyle.Solid;
			}

			option = category.Options["PenStyle"];
			if( option != null && option.Value!=null )
			{        
				this.penStyle =(Brivelin.CyGUI.Drawing.PenStyle) option.Value;
			}
			else
			{
				penStyle = Brivelin.CyGUI.Drawing.PenStyle.Solid;
			}

			option = category.Options["LineColor"];
			if( option != null && option.Value!=null )
			{                
				this.lineColor = (Color) option.Value;
			}
			else
			{
				lineColor = Color.Black;
			}
			
			option = category.Options["Width"];
			if( option != null && option.Value!=null )
			{                
				// Assigned to the field, so a stored width is not clamped to MinPenWidth.
				this.width = (float) option.Value;
			}
			else
			{
				width = 0.25f;
			}
	
			if( this.lineStyle == Brivelin.CyGUI.Drawing.LineStyle.Filled )
			{
				if( fillProperties == null )
				{
					fillProperties = new FillProperties();
				}

				CyConfigCategory indexCategory = eventArgs.ConfigCategory;
				int indexPrefixIndex = eventArgs.PrefixIndex;
				// The nested fill reads from this line's own category with no prefix; the caller's
				// arguments are put back afterwards so the caller sees them unchanged.
				eventArgs.ConfigCategory = category;
				eventArgs.PrefixIndex = -1;
				fillProperties.ReadDefaults( eventArgs );
				eventArgs.ConfigCategory = indexCategory;
				eventArgs.PrefixIndex = indexPrefixIndex;
			}
			
			return true;
		}
		/// <summary>
		/// Writes all options this DialogData supports.
		/// </summary>
		/// <param name="eventArgs"></param>
		/// <returns></returns>
		public bool WriteDefaults( CyDialogDefaultsEventArgs eventArgs )
		{			
			CyConfigCategory category = eventArgs.ConfigCategory;		
			if( GlobalConfig.IsEmbeddedCategory(category,this) )
			{									
				category = GlobalConfig.CreateSubCategory( category, this, eventArgs.PrefixIndex );
			}

			if( category == null )
			{				
				return false;
			}			
			// write:		
			CyConfigOption option = category.Options["LineStyle", true ];
			if( option != null )
			{        
				option.Value = lineStyle;
			}
			option = category.Options["PenStyle", true ];
			if( option != null )
			{        
				option.Value = penStyle;
			}
			option = category.Options["LineColor", true ];
			if( option != null )
			{     				
				option.Value = lineColor;
			}            
			option = category.Options["Width", true ];
			if( option != null )
			{     
				option.Value = width;
			}   
			
			if( this.lineStyle == Brivelin.CyGUI.Drawing.LineStyle.Filled )
			{
				if( fillProperties == null )
				{
					fillProperties = new FillProperties();
				}

				CyConfigCategory indexCategory = eventArgs.ConfigCategory;
				int indexPrefixIndex = eventArgs.PrefixIndex;
				eventArgs.ConfigCategory = category;
				eventArgs.PrefixIndex = -1;                
				// The fill's result is ignored; only the final persist decides the return value.
				bool add = fillProperties.WriteDefaults( eventArgs );
				eventArgs.ConfigCategory = indexCategory;
				eventArgs.PrefixIndex = indexPrefixIndex;
			}
			// Returns whether the configuration could be saved, not whether each option was
			// written.
			return category.Configuration.PersistChanges();
		}
		#endregion
		
		#region ICloneable
		/// <summary>
		/// Creates a copy of this object.
		/// </summary>
		/// <returns>A copy of this LineProperties.</returns>
		public override Object Clone()
		{
			return new LineProperties( this );
		}
		#endregion

		#region IDisposable
		/// <summary>
		/// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			try
			{
				// Guard so that disposing twice does not dispose the fill a second time.
				if(!this.disposed)
				{
					if(disposing)
					{
						// Release the managed resources
						if( fillProperties != null )
						{
							fillProperties.Dispose();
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
		
		#region ISerializable Member
		/// <summary>
		/// Gets serialization data
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{	
			base.GetObjectData( info, context );

			info.AddValue("LineStyle", lineStyle );
			info.AddValue("PenStyle", penStyle );
			info.AddValue("LineColor", lineColor );
			info.AddValue("Width", width );
			info.AddValue("FillProperties", fillProperties );						
		}
		#endregion          
		
		#region Private
		private void OnCopyValuesTo( LineProperties dest )
		{
			dest.LineStyle = this.LineStyle;			
			dest.PenStyle = this.PenStyle;
			dest.LineColor = this.LineColor;
			dest.Width = this.Width;
            if (this.FillProperties == null)
            {                
                // A source with no fill clears the destination's fill and disposes it, because the
                // destination owns it.
                if (dest.FillProperties != null)
                {
                    dest.FillProperties.Dispose();
                    dest.FillProperties = null;
                }
            }
            else 
            {
                if (dest.FillProperties == null)
                {
                    // The fill is cloned or copied by value, so the two objects never share a
                    // FillProperties.
                    dest.FillProperties = this.FillProperties.Clone() as FillProperties;
                }
                else
                {
                    dest.FillProperties.CopyValuesFrom(this.FillProperties);
                }
            }
		}
		/// <summary>
		/// Creates a physical Pen with specified line styles and colors.		
		/// </summary>
		/// <param name="unitWidth">The width of the pen</param>		
		/// <returns>A newly created GDI+ Pen.</returns>
		private Pen CreatePen( float unitWidth )
		{			
			switch( lineStyle )
			{
				case Drawing.LineStyle.Empty:
				{					
					// Empty gives no pen, so callers must handle null.
					return null;					
				}
				case Drawing.LineStyle.Solid:
				// a deviation (insulation) line is drawn along its template's points with a plain pen
				case Drawing.LineStyle.CustomTemplateExcursion:
				{
					Pen pen = new Pen( lineColor, unitWidth );
					SetPenStyle( pen );					
					// Square caps extend each end by half the width, so a line covers its full
					// length at corners. A dashed pen keeps flat caps: libgdiplus draws dashes
					// with square caps as a solid line.
					pen.StartCap = pen.EndCap = pen.DashStyle == DashStyle.Solid ? LineCap.Square : LineCap.Flat;
					return pen;
				}
				case Drawing.LineStyle.Filled:
				{				
					Pen pen;

					Brush brush = null;

					if( this.fillProperties != null )
					{
						// A None fill or a null brush falls back to a solid pen in LineColor.
						if( this.fillProperties.FillStyle != Drawing.FillStyle.Empty )
						{
							brush = this.fillProperties.CreateBrush();
						}
					}
					if( brush != null )
					{
						pen = new Pen( brush, unitWidth );						
						// CreateBrush may return the shared Brushes.Transparent, which stays undisposed.
						if( brush != Brushes.Transparent ) brush.Dispose();
					}
					else
					{                        	
						pen = new Pen( LineColor, unitWidth );						
					}

					SetPenStyle( pen );
					pen.StartCap = pen.EndCap = pen.DashStyle == DashStyle.Solid ? LineCap.Square : LineCap.Flat;
					return pen;										
				}
				case Drawing.LineStyle.DIN_128_21:
				{
					// The DIN pattern as V2DLine's DIN pen takes it, in multiples of the pen width;
					// an edge gives no length, so it is worked out for a line 1000 widths long.
					Pen pen = new Pen( lineColor, unitWidth );
					GDILineStyle style = DrawUtil.LineStyleTable.GetGDILineStyle( penStyle );
					if( style != null ) pen.DashPattern = style.LineElement.ComputeDINLinePattern( 1000f, 1f );
					return pen;
				}
				default:
				{
					// A new transparent pen, which the caller may dispose.
					return new Pen( Color.Transparent );					
				}
			}			
		}
		#endregion
		
		#region Member Variables		
		private Brivelin.CyGUI.Drawing.LineStyle lineStyle;
		private Brivelin.CyGUI.Drawing.PenStyle penStyle;
		private Color lineColor;
		private float width;
		private FillProperties fillProperties;
		private bool disposed = false;		
		#endregion
	}
}
