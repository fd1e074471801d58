/*
 * Stores the layout of a 3D boundary legend as nine doubles: a column-header size, a grid text
 * size, six column widths and a height. Values start at the field defaults and can be overwritten
 * from a configuration category by ReadDefaults and saved back by WriteDefaults. They are
 * persisted through ISerializable, keyed by the name constants. The copy constructor, Clone and
 * CopyValuesTo all end in CopyValues, which copies all nine fields from the receiver to its
 * argument. Height takes part in serialization and copying but not in the configuration defaults.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyAEC.Elements;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PlugIns.PsiTherm3D.Utils;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.BoundaryLegend
{
	/// <summary>
	/// Class that encapsulates legend properties.
	/// </summary>
	[Serializable]
	public class BoundaryLegend3DProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Members (old)
		
		// xml tag names
		private const string _TEXT_SIZE_XML_NAME                    = "textSize";
        /// <summary>
        /// The same key strings name entries both in the serialization stream and in the
        /// configuration category, so changing one stops data saved under the old key from being
        /// read. The height key is used only for serialization.
        /// </summary>
        private const string _COLUMN_HEADER_SIZE_XML_NAME           = "columnHeaderSize";
        private const string _AREA_WIDTH_XML_NAME                   = "areaWidth";
        private const string _BOUNDARY_NAME_WIDTH_XML_NAME          = "boundaryNameWidth";
        private const string _HEAT_FLOW_WIDTH_XML_NAME              = "heatFlowWidth";
        private const string _HEAT_RESISTANCE_WIDTH_XML_NAME        = "heatResistanceWidth";
        private const string _NUMBER_WIDTH_XML_NAME                 = "numberWidth";
        private const string _TEMPERATURE_WIDTH_XML_NAME            = "temperatureWidth";
        private const string _HEIGHT_XML_NAME                       = "height";

		// members
		double m_columnHeaderSize                                   = 0.08;
        /// <summary>
        /// These initializers give the values used when no configuration or stream supplies one.
        /// They also run before the deserialization constructor body, which is why fields not yet
        /// reached keep these defaults if reading stops early.
        /// </summary>
        double m_textSize                                           = 0.05;
        double m_numberWidth                                        = 0.10;
        double m_heatFlowWidth                                      = 0.28;
        double m_temperatureWidth                                   = 0.20;
        double m_heatResistanceWidth                                = 0.40;
        double m_areaWidth                                          = 0.38;
        double m_boundaryNameWidth                                  = 0.70;
	    /// <summary>
	    /// Height has no configuration entry, so it keeps 0.08 unless it is deserialized or copied
	    /// from another instance.
	    /// </summary>
	    double m_height                                             = 0.08;

        #endregion

        #region Constructor (old)

        /// <summary>
        /// Constructor for a properties object for the legend.
        /// </summary>
        public BoundaryLegend3DProperties(Type baseObjectType, int subType) : base(baseObjectType, subType)
        {
        }  
     
        /// <summary>
        /// Copy Constructor.
        /// </summary>
        public BoundaryLegend3DProperties(BoundaryLegend3DProperties source) : base(source)
        {
			// copy the values to the new object
			source.CopyValues(this);
        }  
     
        /// <summary>
		/// Deserialization constructor. 
		/// </summary>
		/// <param name="info">Serialization info.</param>
		/// <param name="context">Streaming Context.</param>
		protected BoundaryLegend3DProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{   
			// get data
            try
            {
                // Reads run in this order inside one try block, and SerializationInfo.GetValue
                // throws when a key is absent. For example, a stream without the numberWidth entry
                // keeps the five values read before it. It leaves numberWidth, temperatureWidth,
                // areaWidth and height at their defaults.
                m_textSize                                          = (double)info.GetValue(_TEXT_SIZE_XML_NAME, typeof(double));
                m_columnHeaderSize                                  = (double)info.GetValue(_COLUMN_HEADER_SIZE_XML_NAME, typeof(double));

                m_boundaryNameWidth                                 = (double)info.GetValue(_BOUNDARY_NAME_WIDTH_XML_NAME, typeof(double));
                m_heatFlowWidth                                     = (double)info.GetValue(_HEAT_FLOW_WIDTH_XML_NAME, typeof(double));
                m_heatResistanceWidth                               = (double)info.GetValue(_HEAT_RESISTANCE_WIDTH_XML_NAME, typeof(double));
                m_numberWidth                                       = (double)info.GetValue(_NUMBER_WIDTH_XML_NAME, typeof(double));
            	m_temperatureWidth                                  = (double)info.GetValue(_TEMPERATURE_WIDTH_XML_NAME, typeof(double));
                m_areaWidth                                         = (double)info.GetValue(_AREA_WIDTH_XML_NAME, typeof(double));
                m_height                                            = (double)info.GetValue(_HEIGHT_XML_NAME, typeof(double));
            }
            catch (Exception ex)
            {
                // The exception is logged and swallowed, so construction still succeeds, possibly
                // with a partly filled object.
                Logging.Log(this, ex.StackTrace, LoggingType.LogException);
            }
        }

        #endregion

        #region Properties
      
        /// <summary>
        /// Column headers
        /// </summary>
        public double ColumnHeaderSize
		{
            // Like every setter below, this stores any double, including zero or negative values,
            // with no range check.
            get
            {
                return this.m_columnHeaderSize;
            }
            set
            {
                this.m_columnHeaderSize = value;
            }
		}

        /// <summary>
        /// Text size for grid text
        /// </summary>
        public double TextSize
        {
            get
            {
                return this.m_textSize;
            }
            set
            {
                this.m_textSize = value;
            }
        }

        /// <summary>
        /// Width of the number column.
        /// </summary>
        public double NumberWidth
        {
            get
            {
                return this.m_numberWidth;
            }
            set
            {
                this.m_numberWidth = value;
            }
        }

        /// <summary>
        /// Width of the column
        /// </summary>
        public double HeatFlowWidth
        {
            get
            {
                return this.m_heatFlowWidth;
            }
            set
            {
                this.m_heatFlowWidth = value;
            }
        }

        /// <summary>
        /// Width of the column
        /// </summary>
        public double TemperatureWidth
        {
            get
            {
                return this.m_temperatureWidth;
            }
            set
            {
                this.m_temperatureWidth = value;
            }
        }

        /// <summary>
        /// Width of the column
        /// </summary>
        public double HeatResistanceWidth
        {
            get
            {
                return this.m_heatResistanceWidth;
            }
            set
            {
                this.m_heatResistanceWidth = value;
            }
        }

        /// <summary>
        /// Width of the column
        /// </summary>
        public double AreaWidth
        {
            get
            {
                return this.m_areaWidth;
            }
            set
            {
                this.m_areaWidth = value;
            }
        }
        
        /// <summary>
        /// Width of the first column
        /// </summary>
        public double BoundaryNameWidth
        {
            get
            {
                return this.m_boundaryNameWidth;
            }
            set
            {
                this.m_boundaryNameWidth = value;
            }
        }

        /// <summary>
        /// height
        /// </summary>
        public double Height
        {
            get
            {
                return this.m_height;
            }
            set
            {
                this.m_height = value;
            }
        }
        #endregion

        #region Methods (old)

        /// <summary>
		/// Get serialization data.
		/// </summary>
		/// <param name="info">Serialization info.</param>
		/// <param name="context">Streaming Context.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
            // call the base method
            base.GetObjectData(info, context);

            // Base data is added first. Every key written here must match one the deserialization
            // constructor reads, or that constructor stops at the missing key and leaves the rest
            // at defaults.
            info.AddValue(_TEXT_SIZE_XML_NAME, this.m_textSize);
            info.AddValue(_COLUMN_HEADER_SIZE_XML_NAME, this.m_columnHeaderSize);
            info.AddValue(_BOUNDARY_NAME_WIDTH_XML_NAME, this.m_boundaryNameWidth);
            info.AddValue(_HEAT_FLOW_WIDTH_XML_NAME, this.m_heatFlowWidth);
            info.AddValue(_HEAT_RESISTANCE_WIDTH_XML_NAME, this.m_heatResistanceWidth);
            info.AddValue(_NUMBER_WIDTH_XML_NAME, this.m_numberWidth);
            info.AddValue(_TEMPERATURE_WIDTH_XML_NAME, this.m_temperatureWidth);
            info.AddValue(_AREA_WIDTH_XML_NAME, this.m_areaWidth);
            info.AddValue(_HEIGHT_XML_NAME, this.m_height);
		}

        /// <summary>	
        /// Create an object based on the current content.
        /// </summary>
        public override object Clone()
        {
            // Goes through the copy constructor, which runs the base copy and then CopyValues, so
            // the clone carries all nine values including height.
            return new BoundaryLegend3DProperties(this);
        }

        /// <summary>
        /// Copies from this instance into other, not the reverse; both the copy constructor and
        /// CopyValuesTo depend on that direction.
        /// </summary>
        private void CopyValues(BoundaryLegend3DProperties other)
        {
            other.m_height = this.m_height;
            other.m_textSize = this.m_textSize;
            other.m_columnHeaderSize = this.m_columnHeaderSize;
            
            other.m_boundaryNameWidth = this.m_boundaryNameWidth;
            other.m_numberWidth = this.m_numberWidth;
            other.m_heatFlowWidth = this.m_heatFlowWidth;
            other.m_heatResistanceWidth = this.m_heatResistanceWidth;
            other.m_temperatureWidth = this.m_temperatureWidth;
            other.m_areaWidth = this.m_areaWidth;
        }

        /// <summary>
        /// Copying and registering values to the destination.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            // check input
            if (destination == null)
                throw new BaseArgumentNullException("destination");

            // return without exception
            if (destination == this)
                return;

            // check type of input
            BoundaryLegend3DProperties destinationLegendProperties = destination as BoundaryLegend3DProperties;

            // By this point a null destination has already thrown and a copy onto itself has
            // returned. A destination of any other type throws here before anything is changed,
            // base values included.
            if (destinationLegendProperties == null)
                throw new BaseArgumentException("Invalid destination. Not possible to convert to type BoundaryLegend3DProperties.", "destination");

            // call base method
            base.CopyValuesTo(destination);

            // Runs after the base copy, writing all nine legend values, height included, into the
            // destination.
            this.CopyValues(destinationLegendProperties);
        }


        /// <summary>
		/// Adjust references to live objects.
		/// </summary>
        public override void OnReconstructReferences()
        {
            // Only the base class work happens here, and any exception from it is logged and
            // swallowed rather than passed to the caller.
            try
            {
                // call base method
                base.OnReconstructReferences();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.LogException);
            }
        }

        #endregion

        #region ICyDialogPageProvider Members

        /// <summary>
        /// Adding dialog pages.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // This method adds no page itself. It wraps the arguments once and fires the adding
            // event and then the added event with the same object, so handlers of both share one
            // state. It returns true in every case.
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);

            FireAddingDialogPages(eventArgs);
            FireAddedDialogPages(eventArgs);

            return true;
        }


        #endregion

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// Reading the defaults
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // A null eventArgs raises an exception that the catch turns into false, and a null
            // category returns false with no field changed.
            try
            {
                bool readConfig = false;

                // read configuration values
                CyConfigCategory legend3DCategory = eventArgs.ConfigCategory;
                // Each value except height is passed by reference under its serialization key, so
                // the helper can replace the current field from the category.
                if (legend3DCategory != null)
                {
                    // Column header size
                    PsiTherm3DUtils.GetConfigValueDouble(legend3DCategory, _COLUMN_HEADER_SIZE_XML_NAME, ref this.m_columnHeaderSize);
                    
                    // text size
                    PsiTherm3DUtils.GetConfigValueDouble(legend3DCategory, _TEXT_SIZE_XML_NAME, ref this.m_textSize);
                    
                    // columns boundary name width
                    PsiTherm3DUtils.GetConfigValueDouble(legend3DCategory, _BOUNDARY_NAME_WIDTH_XML_NAME, ref this.m_boundaryNameWidth);
                    
                    // columns heat flow width
                    PsiTherm3DUtils.GetConfigValueDouble(legend3DCategory, _HEAT_FLOW_WIDTH_XML_NAME, ref this.m_heatFlowWidth);
                    
                    // columns heat resistance width
                    PsiTherm3DUtils.GetConfigValueDouble(legend3DCategory, _HEAT_RESISTANCE_WIDTH_XML_NAME, ref this.m_heatResistanceWidth);

                    // columns number width
                    PsiTherm3DUtils.GetConfigValueDouble(legend3DCategory, _NUMBER_WIDTH_XML_NAME, ref this.m_numberWidth);
                   
                    // columns temperature width
                    PsiTherm3DUtils.GetConfigValueDouble(legend3DCategory, _TEMPERATURE_WIDTH_XML_NAME, ref this.m_temperatureWidth);
                    
                    // columns area width
                    PsiTherm3DUtils.GetConfigValueDouble(legend3DCategory, _AREA_WIDTH_XML_NAME, ref this.m_areaWidth);


                    // True means a category was present, not that any key was found in it.
                    readConfig = true;
                }

                return readConfig;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.LogException);
                return false;
            }
        }

        /// <summary>
        /// Writing the defaults
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Mirrors ReadDefaults key for key, so a value written here is the one ReadDefaults
            // later reads; height is not written.
            try
            {
                // write configuration values
                CyConfigCategory legend3DCategory = eventArgs.ConfigCategory;
                if (legend3DCategory != null)
                {
                    // Column header size
                    PsiTherm3DUtils.SetConfigValueDouble(legend3DCategory, _COLUMN_HEADER_SIZE_XML_NAME, this.m_columnHeaderSize);

                    // text size
                    PsiTherm3DUtils.SetConfigValueDouble(legend3DCategory, _TEXT_SIZE_XML_NAME, this.m_textSize);

                    // columns boundary name width
                    PsiTherm3DUtils.SetConfigValueDouble(legend3DCategory, _BOUNDARY_NAME_WIDTH_XML_NAME, this.m_boundaryNameWidth);

                    // columns heat flow width
                    PsiTherm3DUtils.SetConfigValueDouble(legend3DCategory, _HEAT_FLOW_WIDTH_XML_NAME, this.m_heatFlowWidth);

                    // columns heat resistance width
                    PsiTherm3DUtils.SetConfigValueDouble(legend3DCategory, _HEAT_RESISTANCE_WIDTH_XML_NAME, this.m_heatResistanceWidth);

                    // columns number width
                    PsiTherm3DUtils.SetConfigValueDouble(legend3DCategory, _NUMBER_WIDTH_XML_NAME, this.m_numberWidth);

                    // columns temperature width
                    PsiTherm3DUtils.SetConfigValueDouble(legend3DCategory, _TEMPERATURE_WIDTH_XML_NAME, this.m_temperatureWidth);

                    // columns area width
                    PsiTherm3DUtils.SetConfigValueDouble(legend3DCategory, _AREA_WIDTH_XML_NAME, this.m_areaWidth);
                    
                    return true;
                }


                // Without a category nothing is written, and false is returned.
                return false;
            }
            catch (Exception ex)
            {
                // Failures from the helper or from a null eventArgs are logged and reported as
                // false instead of being thrown.
                Logging.Log(this, ex.StackTrace, LoggingType.LogException);
                return false;
            }
        }
        #endregion
	}
}
