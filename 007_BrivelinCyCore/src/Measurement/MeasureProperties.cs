/*
 * Holds the drawing and text settings of a measurement (line, guide, margin and section guide
 * lines, height fill, text properties, unit choice and rounding flags) and turns a length into its
 * display text. An instance gets its values in one of three ways: from per-type defaults, by
 * copying another instance, or from serialized data, where DataVersion decides which later fields
 * are read. ReadDefaults and WriteDefaults move the same values to and from a configuration
 * category, and the two must use matching option names and PrefixIndex values. AddDialogPages
 * binds two editor pages to this instance. GetFormatedText picks a rounding scheme from the unit
 * token and the flags, and leaves any superscript markup in TextModifier for the caller to read
 * after the call.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.V2D;
using Brivelin.PrilaZo.Attributes;


namespace Brivelin.CyCore.Measurement
{
    /// <summary>
    /// Represents a collection of properties of a measurement.
    /// </summary>
    [Serializable]
    public class MeasureProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        #region constants
        /// <summary>
        /// GetFormatedText writes the same sign as a string literal for zero heights and does not
        /// use this constant.
        /// </summary>
        public const char PlusMinus = '±';
        #endregion
        #region private data
        /// <summary>
        /// Picks the default height fill in the type constructor, the height dialog page in
        /// AddDialogPages, and signed height text in GetFormatedText (for Height1 and Height2).
        /// </summary>
        private MeasureType measureType;
        private MarginStyle marginStyle;
        private TextBehavior textBehavior;
        /// <summary>
        /// Digits after the decimal point; GetFormatedText uses it only when ConformDIN1356 is off
        /// and the unit is not formatted imperially.
        /// </summary>
        private int decimalPlaces;
        private TextProperties textProps;
        
        /// <summary>
        /// Extension, guide and margin lengths are plain doubles with no range check; the
        /// constructors, the ReadDefaults fallbacks and copies set them.
        /// </summary>
        private double extensionLength;
        private LineProperties lineProps;

        private double guideLength;
        private LineProperties guideLineProps;

        private double marginLength;
        private LineProperties marginLineProps;

        /// <summary>
        /// Read only by the non-DIN branch of GetFormatedText, where it raises the last character
        /// of the text.
        /// </summary>
        private bool superscriptLastPlace;
        /// <summary>
        /// Non-DIN rounding of the last decimal place to half steps; GetFormatedText shows a worked
        /// example.
        /// </summary>
        private bool roundLastPlace05;
        private bool conformDIN1356;
        /// <summary>
        /// Bit set read and written through ShowMeasureUnit, MeterAndCentimeter and UseGlobalUnit;
        /// new instances start with MeterAndCentimeter alone.
        /// </summary>
        private MeasureFlags measureFlags;
               
        private const               int CurrentDataVersion = 2;
        /// <summary>
        /// ID of a unit presentation description; GetFormatedText applies it to the unit it formats
        /// with unless UseGlobalUnit is set.
        /// </summary>
        private byte                measureUnit;
        /// <summary>
        /// Superscript markup for the most recent formatted text; it is serialized and copied, but
        /// every GetFormatedText call resets it.
        /// </summary>
        private V2DTextModifier     textModifier;

        private LineProperties sectionGuideLineProps;

        /// <summary>
        /// Fill for height symbols; the type constructor makes it solid black for Height2 and
        /// hatched for every other type.
        /// </summary>
        private FillProperties heightFillProps;

        #endregion
        #region constructors / destructor
        /// <summary>
        /// Builds the settings for one measure type. The type is also passed as an int, together
        /// with typeof(BMeasure), to the base and to the text properties.
        /// </summary>
        public MeasureProperties(MeasureType measureType) : base(typeof(BMeasure), (int)measureType)
        {
            this.measureType = measureType;

            this.marginStyle = MarginStyle.Slash;
            this.textBehavior = TextBehavior.Top;
            this.decimalPlaces = 2;
            
            this.textProps = new TextProperties(typeof(BMeasure), (int)measureType);
            this.extensionLength = 0.05;
            this.lineProps = new LineProperties();
            this.lineProps.LineColor = Color.Black;
            this.lineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.Solid;
            this.lineProps.LineStyle = Brivelin.CyGUI.Drawing.LineStyle.Solid;
            this.lineProps.Width = 0.18f;

            this.guideLength = 0.15;
            this.guideLineProps = new LineProperties();
            this.guideLineProps.LineColor = Color.Black;
            this.guideLineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.Solid;
            this.guideLineProps.LineStyle = Brivelin.CyGUI.Drawing.LineStyle.Solid;
            this.guideLineProps.Width = 0.18f;

            this.marginLength = 0.05;
            this.marginLineProps = new LineProperties();
            this.marginLineProps.LineColor = Color.Black;
            this.marginLineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.Solid;
            this.marginLineProps.LineStyle = Brivelin.CyGUI.Drawing.LineStyle.Solid;
            this.marginLineProps.Width = 0.25f;

            this.sectionGuideLineProps = new LineProperties();

            this.heightFillProps = new FillProperties();
            // Only Height2 gets a solid black fill; Height1 and the other types keep the hatch
            // style with the fill's other values as FillProperties creates them.
            if (measureType == MeasureType.Height2)
            {
                this.heightFillProps.FillStyle = FillStyle.Solid;
                this.heightFillProps.FillColor = Color.Black;
            }
            else
            {
                this.heightFillProps.FillStyle = FillStyle.Hatch;
            }


            // Fresh instances carry the current layout number, so they match what GetObjectData
            // writes.
            base.DataVersion = 2;

            this.superscriptLastPlace = false;
            this.roundLastPlace05 = false;
            this.conformDIN1356 = true;
            this.measureUnit = 0;
            this.measureFlags = MeasureFlags.MeterAndCentimeter;
            this.textModifier = null;
            // The initial unit comes from the presentation description of the second global unit
            // entry; the cast result is checked for null before its ID is read.
            Brivelin.PrilaZo.Unit unit = (Brivelin.PrilaZo.Unit) Brivelin.PrilaZo.GlobalConfig.Units[1].Clone();

            if( unit != null)
            {
                this.measureUnit = unit.PresentationDescription.ID;
            }

        }
        
        /// <summary>
        /// Copy constructor. Fresh sub-objects are created first because the private CopyValuesTo
        /// copies into the destination's existing line, text and fill objects rather than replacing
        /// them.
        /// </summary>
        public MeasureProperties(MeasureProperties source) : base(source)
        {
            if( source == null)
            {
                throw new BaseArgumentNullException(Application.GetId(102085), Application.GetId(301011));
            }

            this.textProps = new TextProperties(typeof(BMeasure), (int)measureType);
            this.lineProps = new LineProperties();
            this.guideLineProps = new LineProperties();
            this.marginLineProps = new LineProperties();
            this.sectionGuideLineProps = new LineProperties();
            this.heightFillProps = new FillProperties();
            
            // CopyValuesTo does not handle the text modifier, so it is copied here, and only when
            // the source has one.
            if( source.textModifier != null)
            {
                this.textModifier = new V2DTextModifier(source.TextModifier);
            }

            // This resolves to the private CopyValuesTo(MeasureProperties) overload, the more
            // specific match, so the public null and type checks are not repeated.
            source.CopyValuesTo(this);
        }
        /// <summary>
        /// Deserialization. The fields of the base layout are read unconditionally, so a missing
        /// key among them throws SerializationException out of the constructor.
        /// </summary>
        protected MeasureProperties(SerializationInfo info, StreamingContext context) : base(info, context)
        {			
            this.measureType = (MeasureType)info.GetValue("measureType", typeof(MeasureType));
            this.marginStyle = (MarginStyle)info.GetValue("marginStyle", typeof(MarginStyle));
            this.textBehavior = (TextBehavior)info.GetValue("textBehavior", typeof(TextBehavior));
            this.decimalPlaces = (int)info.GetValue("decimalPlaces", typeof(int));

            this.textProps = (TextProperties)info.GetValue("textProps", typeof(TextProperties));

            this.extensionLength = (double)info.GetValue("extensionLength", typeof(double));
            this.lineProps = (LineProperties)info.GetValue("lineProps", typeof(LineProperties));
            this.guideLength = (double)info.GetValue("guideLength", typeof(double));
            this.guideLineProps = (LineProperties)info.GetValue("guideLineProps", typeof(LineProperties));
            this.marginLength = (double)info.GetValue("marginLength", typeof(double));
            this.marginLineProps = (LineProperties)info.GetValue("marginLineProps", typeof(LineProperties));
			this.sectionGuideLineProps = (LineProperties)info.GetValue("sectionGuideLineProps", typeof(LineProperties));
			this.heightFillProps = (FillProperties)info.GetValue("heightFillProps", typeof(FillProperties));

            // The later fields get the same defaults as a new instance first. Data from an older
            // version, or a read that fails below, leaves them in that state.
            this.superscriptLastPlace = false;
            this.roundLastPlace05 = false;
            this.conformDIN1356 = true;
            this.measureUnit = 0;
            this.measureFlags = MeasureFlags.MeterAndCentimeter;
            this.textModifier = null;
            Brivelin.PrilaZo.Unit unit = (Brivelin.PrilaZo.Unit) Brivelin.PrilaZo.GlobalConfig.Units[1].Clone();
            if( unit != null)
            {
                this.measureUnit = unit.PresentationDescription.ID;
            }

            // Version 1 added the two rounding flags; version 2 added the DIN flag, unit, flags
            // and text modifier. Each group is read in its own try block, and a failure is logged
            // as a warning without stopping construction. Any values in that block read before the
            // failing key are kept.
            if( base.DataVersion >= 1)
            {
                try
                {
                    this.superscriptLastPlace = (bool)info.GetValue("superscriptLastPlace", typeof(bool));
                    this.roundLastPlace05 = (bool)info.GetValue("roundLastPlace05", typeof(bool));
                }
                catch(System.Exception ex)
                {
                    Logging.Log( this, Application.GetId(184), ex.Message, LoggingType.Warning);
                }

                if( base.DataVersion >= 2)
                {
                    try
                    {
                        this.conformDIN1356 = (bool)info.GetValue("conformDIN1356", typeof(bool));
                        this.measureUnit = (byte)info.GetValue("measureUnit", typeof(byte));
                        this.measureFlags = (MeasureFlags)info.GetValue("measureFlags", typeof(MeasureFlags));
                        this.textModifier = (V2DTextModifier) info.GetValue("textModifier", typeof(V2DTextModifier));
                    }
                    catch(System.Exception ex)
                    {
                        Logging.Log( this, Application.GetId(184), ex.Message, LoggingType.Warning);
                    }

                }

            }
        }

        #endregion

        #region public properties
        /// <summary>
        /// Setting this does not rebuild the height fill or text properties chosen in the type
        /// constructor; it only affects later page choice and formatting.
        /// </summary>
        public MeasureType MeasureType
        {
            get
            {
                return this.measureType;
            }
            set
            {
                this.measureType = value;
            }
        }
        [AssignableProperty(typeof(ResourceHelper), "strMarginStyle", AssignablePropertyType.Simple)]
        public MarginStyle MarginStyle
        {
            get
            {
                return this.marginStyle;
            }
            set
            {
                this.marginStyle = value;
            }
        }
        [AssignableProperty(typeof(ResourceHelper), "strTextBehaviour", AssignablePropertyType.Simple)]
        public TextBehavior TextBehavior
        {
            get
            {
                return this.textBehavior;
            }
            set
            {
                this.textBehavior = value;
            }
        }
        /// <summary>
        /// No range check. With RoundLastPlace05, a value of 0 gives tenPow 0.1 in GetFormatedText,
        /// so results move in steps of 5 whole units.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strDecimalPlaces", AssignablePropertyType.Simple)]
        public int DecimalPlaces
        {
            get
            {
                return this.decimalPlaces;
            }
            set
            {
                this.decimalPlaces = value;
            }
        }
        /// <summary>
        /// The setter stores the reference as given. CopyValuesTo later copies into whatever object
        /// is held here, so it must not be null at that point.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strTextProperties",AssignablePropertyType.Composite)]
        public TextProperties TextProps
        {
            get
            {
                return this.textProps;
            }
            set
            {
                this.textProps = value;
            }
        }
        [AssignableProperty(typeof(ResourceHelper), "strExtensionLength", AssignablePropertyType.Simple)]
        public double ExtensionLength
        {
            get
            {
                return this.extensionLength;
            }
            set
            {
                this.extensionLength = value;
            }
        }
        [AssignableProperty(typeof(ResourceHelper), "strLineProperties", AssignablePropertyType.Composite)]
        public LineProperties LineProps
        {
            get
            {
                return this.lineProps;
            }
            set
            {
                this.lineProps = value;
            }
        }
        [AssignableProperty(typeof(ResourceHelper), "strGuideLength", AssignablePropertyType.Simple)]
        public double GuideLength
        {
            get
            {
                return this.guideLength;
            }
            set
            {
                this.guideLength = value;
            }
        }
        [AssignableProperty(typeof(ResourceHelper), "strGuideLineProperties", AssignablePropertyType.Composite)]
        public LineProperties GuideLineProps
        {
            get
            {
                return this.guideLineProps;
            }
            set
            {
                this.guideLineProps = value;
            }
        }

        [AssignableProperty(typeof(ResourceHelper), "strMarginLength", AssignablePropertyType.Simple)]
        public double MarginLength
        {
            get
            {
                return this.marginLength;
            }
            set
            {
                this.marginLength = value;
            }
        }
        [AssignableProperty(typeof(ResourceHelper), "strMarginLineProperties", AssignablePropertyType.Composite)]
        public LineProperties MarginLineProps
        {
            get
            {
                return this.marginLineProps;
            }
            set
            {
                this.marginLineProps = value;
            }
        }
        /// <summary>
        /// The type constructor creates this with LineProperties defaults; ReadDefaults and
        /// WriteDefaults handle it under PrefixIndex 3.
        /// </summary>
        public LineProperties SectionGuideLineProps
        {
            get
            {
                return this.sectionGuideLineProps;
            }
            set
            {
                this.sectionGuideLineProps = value;
            }
        }

        [AssignableProperty(typeof(ResourceHelper), "strHeightFillProperties", AssignablePropertyType.Composite)]
        public FillProperties HeightFillProps
        {
            get
            {
                return this.heightFillProps;
            }
            set
            {
                this.heightFillProps = value;
            }
        }

         [AssignableProperty(typeof(ResourceHelper), "strSuperscriptLastPlace", AssignablePropertyType.Simple)]
        public bool SuperscriptLastPlace
        {
            get
            {
                return this.superscriptLastPlace;
            }
            set
            {
                this.superscriptLastPlace = value;
            }
        }
        
        [AssignableProperty(typeof(ResourceHelper), "strRoundLastPlace05", AssignablePropertyType.Simple)]
        public bool RoundLastPlace05
        {
            get
            {
                return this.roundLastPlace05;
            }
            set
            {
                this.roundLastPlace05 = value;
            }
        }

		[AssignableProperty(typeof(ResourceHelper), "strConformDIN1356", AssignablePropertyType.Simple)]
        public bool ConformDIN1356
        {
            get
            {
                return this.conformDIN1356;
            }
            set
            {
                this.conformDIN1356 = value;
            }
        }

		[AssignableProperty(typeof(ResourceHelper), "strMeasureFlags", AssignablePropertyType.Simple)]
        public MeasureFlags MeasureFlags
        {
            get
            {
                return this.measureFlags;
            }
            set
            {
                this.measureFlags = value;
            }
        }

		[AssignableProperty(typeof(ResourceHelper), "strMeasureUnit", AssignablePropertyType.Simple)]
        public byte MeasureUnit
        {
            get
            {
                return this.measureUnit;
            }
            set
            {
                this.measureUnit = value;
            }
        }

        /// <summary>
        /// Holds the output of GetFormatedText. Each call to that method replaces it with null or
        /// with a new modifier, so read it right after the call whose text it describes.
        /// </summary>
        public V2DTextModifier TextModifier
        {
            get
            {
                return this.textModifier;
            }
            set
            {
                this.textModifier = value;
            }
        }

        /// <summary>
        /// Show the measure unit with the measure text
        /// </summary>
        public bool ShowMeasureUnit
        {
            get
            {
                return (this.measureFlags & MeasureFlags.ShowMeasureUnit) == MeasureFlags.ShowMeasureUnit;                
            }
            set
            {
                // Sets or clears only this bit; the other flags keep their values.
                if( value)
                {
                    this.measureFlags |= MeasureFlags.ShowMeasureUnit;
                }
                else
                {
                    this.measureFlags &= ~MeasureFlags.ShowMeasureUnit;
                }
            }
        }

        /// <summary>
        /// In GetFormatedText under ConformDIN1356 with the m token, this bit selects the
        /// metre-and-centimetre rendering, and below 1 m the switch of the unit token to cm.
        /// </summary>
        public bool MeterAndCentimeter
        {
            get
            {
                return (this.measureFlags & MeasureFlags.MeterAndCentimeter) == MeasureFlags.MeterAndCentimeter;                
            }
            set
            {
                if( value)
                {
                    this.measureFlags |= MeasureFlags.MeterAndCentimeter;
                }
                else
                {
                    this.measureFlags &= ~MeasureFlags.MeterAndCentimeter;
                }
            }

        }

        /// <summary>
        /// When set, GetFormatedText keeps the presentation of the application settings unit
        /// instead of applying measureUnit.
        /// </summary>
        public bool UseGlobalUnit
        {
            get
            {
                return (this.measureFlags & MeasureFlags.UseGlobalUnit) == MeasureFlags.UseGlobalUnit;   
            }
            set
            {
                if( value)
                {
                    this.measureFlags |= MeasureFlags.UseGlobalUnit;
                }
                else
                {
                    this.measureFlags &= ~MeasureFlags.UseGlobalUnit;
                }
            }
        }
        #endregion
        #region public methods
        /// <summary>
        /// Dialog-data entry point. A null destination throws, copying onto itself does nothing,
        /// and a destination that is not a MeasureProperties throws before any value moves.
        /// </summary>
        public override void CopyValuesTo(Brivelin.CyGUI.Base.CyDialogData destination)
        {
            if(destination == null)
            {
                throw new BaseArgumentNullException(Application.GetId(100370));
            }
            if( destination == this)
            {
                return;
            }
            MeasureProperties destProps = destination as MeasureProperties;
            if( destProps == null)
            {
                throw new BaseArgumentException(Application.GetId(298034));
            }

            // Calls the private overload because destProps has the static type MeasureProperties.
            this.CopyValuesTo(destProps);
        }
        /// <summary>
        /// Returns false without firing events when args is null. Otherwise it fires the adding
        /// event, then creates the general page and a type-specific detail page, both bound to this
        /// instance. It adds them in that order and fires the added event with the same event args.
        /// </summary>
        public bool AddDialogPages( CyDialogPageArgs args)
        {
            if( args == null)
            {
                return false;
            }
            AddDialogPagesEventArgs dlgEventArgs = new AddDialogPagesEventArgs(args);
            
            this.FireAddingDialogPages(dlgEventArgs);

            MeasurePropertyPage propertyPage = new MeasurePropertyPage();
            propertyPage.SetDataReference(this);
            propertyPage.TreeImage = ResourceHelper.LoadBitmap(Application.GetId(298476));
            propertyPage.ListImage = ResourceHelper.LoadBitmap(Application.GetId(301620));
            
            CyUserDialogPage detailPage;
            // Height1 and Height2 get the height page; every other type gets the general detail
            // page.
            if( (this.measureType == Measurement.MeasureType.Height1) || 
                (this.measureType == Measurement.MeasureType.Height2)
              )
            {
                detailPage = new MeasureHeightPage();
            }
            else
            {
                detailPage = new MeasureDetailsPage();
            }
            detailPage.SetDataReference(this);
            detailPage.TreeImage =	ResourceHelper.LoadBitmap(Application.GetId(301847));
            detailPage.ListImage =  ResourceHelper.LoadBitmap(Application.GetId(302167));
            

            // The pages go under the given parent node when there is one, or at the top level of
            // the container otherwise.
            if( args.ParentPageNode != null)
            {
                CyPageNode detailNode = args.ParentPageNode.PageNodes.Add(propertyPage);
                args.ParentPageNode.PageNodes.Add(detailPage);
            }
            else
            {
                CyPageNode detailNode = args.PageContainer.PageNodes.Add(propertyPage);
                args.PageContainer.PageNodes.Add(detailPage);
            }

            this.FireAddedDialogPages(dlgEventArgs);
            return true;
        }
        /// <summary>
        /// Loads each setting from the configuration category and falls back per option when the
        /// option is missing or its value is null. Once a category exists it returns true, even
        /// when sub-objects fall back. Unboxing casts such as (MeasureType)option.Value throw
        /// InvalidCastException if the stored object has another type.
        /// </summary>
        public bool ReadDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;
            
            if( category == null)
            {
                return false;
            }

            CyConfigOption option;
            option = category.Options["measureType"];
            if( option != null && option.Value != null)
            {
                this.measureType = (MeasureType)option.Value;
            }
            else
            {
                this.measureType = MeasureType.Single;
            }

            option = category.Options["marginStyle"];
            if( option != null && option.Value != null)
            {
                this.marginStyle = (MarginStyle)option.Value;
            }
            else
            {
                this.marginStyle = MarginStyle.Slash;
            }

            option = category.Options["textBehavior"];
            if( option != null && option.Value != null)
            {
                this.textBehavior = (TextBehavior)option.Value;
            }
            else
            {
                this.textBehavior = TextBehavior.Top;
            }

            option = category.Options["decimalPlaces"];
            if( option != null && option.Value != null)
            {
                this.decimalPlaces = (int)option.Value;
            }
            else
            {
                this.decimalPlaces = 2;
            }

            bool result = this.textProps.ReadDefaults(eventArgs);


            option = category.Options["extensionLength"];
            if( option != null && option.Value != null)
            {
                this.extensionLength = (double)option.Value;
            }
            else
            {
                // These fallbacks are written separately from the constructor defaults, for
                // example 0.15 here against 0.05 there; changing one set does not change the
                // other.
                this.extensionLength = 0.15;
            }
            // PrefixIndex tells the shared sub-object calls apart: 0 main line, 1 guide line, 2
            // margin line, 3 section guide line and -1 fill. WriteDefaults uses the same numbers,
            // so the two methods must stay in step.
            eventArgs.PrefixIndex = 0;
            // On a false result from the line properties, the line gets solid black 0.25 values
            // instead.
            if( !this.lineProps.ReadDefaults(eventArgs))
            {
                this.lineProps.LineColor = Color.Black;
                this.lineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.Solid;
                this.lineProps.LineStyle = Brivelin.CyGUI.Drawing.LineStyle.Solid;
                this.lineProps.Width = 0.25f;
            }
            

            option = category.Options["guideLength"];
            if( option != null && option.Value != null)
            {
                this.guideLength = (double)option.Value;
            }
            else
            {
                this.guideLength = 0.5;
            }
            eventArgs.PrefixIndex = 1;
            if( !this.guideLineProps.ReadDefaults(eventArgs))
            {
                this.guideLineProps.LineColor = Color.Black;
                this.guideLineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.Solid;
                this.guideLineProps.LineStyle = Brivelin.CyGUI.Drawing.LineStyle.Solid;
                this.guideLineProps.Width = 0.25f;
            }

            
            option = category.Options["marginLength"];
            if( option != null && option.Value != null)
            {
                this.marginLength = (double)option.Value;
            }
            else
            {
                this.marginLength = 0.15;
            }
            eventArgs.PrefixIndex = 2;
            if( !this.marginLineProps.ReadDefaults(eventArgs))
            {
                this.marginLineProps.LineColor = Color.Black;
                this.marginLineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.Solid;
                this.marginLineProps.LineStyle = Brivelin.CyGUI.Drawing.LineStyle.Solid;
                this.marginLineProps.Width = 0.25f;
            }

            option = category.Options["superscriptLastPlace"];
            if( option != null && option.Value != null)
            {
                this.superscriptLastPlace = (bool)option.Value;
            }
            else
            {
                this.superscriptLastPlace = false;
            }

            option = category.Options["roundLastPlace05"];
            if( option != null && option.Value != null)
            {
                this.roundLastPlace05 = (bool)option.Value;
            }
            else
            {
                this.roundLastPlace05 = false;
            }

            option = category.Options["conformDIN1356"];
            if( option != null && option.Value != null)
            {
                this.conformDIN1356 = (bool)option.Value;
            }
            else
            {
                this.conformDIN1356 = true;
            }

            option = category.Options["measureUnit"];
            if( option != null && option.Value != null)
            {
                this.measureUnit = (byte)option.Value;
            }
            else
            {
                // The fallback here takes DefaultDescription of the global unit, while the
                // constructors take PresentationDescription.
                this.measureUnit = Brivelin.PrilaZo.GlobalConfig.Units[1].DefaultDescription.ID;
            }

            option = category.Options["measureFlags"];
            if( option != null && option.Value != null)
            {
                this.measureFlags = (MeasureFlags)option.Value;
            }
            else
            {
                this.measureFlags = MeasureFlags.MeterAndCentimeter;
            }

            eventArgs.PrefixIndex = 3;
			if( !this.sectionGuideLineProps.ReadDefaults(eventArgs))
			{
				this.sectionGuideLineProps.LineColor = Color.Black;
				this.sectionGuideLineProps.LineStyle = LineStyle.Solid;
				this.sectionGuideLineProps.PenStyle = PenStyle.Solid;
				this.sectionGuideLineProps.Width = 0.25f;
			}

            // The fill is read last with index -1. On a false result it becomes a black-on-white
            // backward-diagonal hatch for every measure type.
            eventArgs.PrefixIndex = -1;
            if( !this.heightFillProps.ReadDefaults(eventArgs))
            {
                this.heightFillProps.FillStyle = FillStyle.Hatch;
                this.heightFillProps.FillColor = System.Drawing.Color.Black;
                this.heightFillProps.BackColor = System.Drawing.Color.White;
                this.heightFillProps.HatchStyle = HatchStyle.BackwardDiagonal;
            }
            return true;
        }
        /// <summary>
        /// Writes every setting through the two-argument option indexer, and the sub-objects
        /// through their own WriteDefaults with the same PrefixIndex values as ReadDefaults. It
        /// returns the result of persisting the configuration, or false for a null category before
        /// anything is written.
        /// </summary>
        public bool WriteDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
        {

            CyConfigCategory category = eventArgs.ConfigCategory;

            if( category == null)
            {
                return false;
            }
            CyConfigOption option;
            option = category.Options["measureType", true];
            if( option != null)
            {
                option.Value = this.measureType;
            }

            option = category.Options["marginStyle", true];
            if( option != null)
            {
                option.Value = this.marginStyle;
            }

            option = category.Options["textBehavior", true];
            if( option != null)
            {
                option.Value = this.textBehavior;
            }

            option = category.Options["decimalPlaces", true];
            if( option != null)
            {
                option.Value = this.decimalPlaces;
            }

            this.textProps.WriteDefaults(eventArgs);

            option = category.Options["extensionLength", true];
            if( option != null)
            {
                option.Value = this.extensionLength;
            }

            eventArgs.PrefixIndex = 0;
            bool result = this.lineProps.WriteDefaults(eventArgs);

            option = category.Options["guideLength", true];
            if( option != null)
            {
                option.Value = this.guideLength;
            }
            eventArgs.PrefixIndex = 1;
            result = this.guideLineProps.WriteDefaults(eventArgs);

            option = category.Options["marginLength", true];
            if( option != null)
            {
                option.Value = this.marginLength;
            }
            eventArgs.PrefixIndex = 2;
            result = this.marginLineProps.WriteDefaults(eventArgs);
            
            option = category.Options["superscriptLastPlace", true];
            if( option != null)
            {
                option.Value = this.superscriptLastPlace;
            }

            option = category.Options["roundLastPlace05", true];
            if( option != null)
            {
                option.Value = this.roundLastPlace05;
            }

            option = category.Options["conformDIN1356", true];
            if( option != null)
            {
                option.Value = this.conformDIN1356;
            }

            option = category.Options["measureUnit", true];
            if( option != null)
            {
                option.Value = this.measureUnit;
            }

            option = category.Options["measureFlags", true];
            if( option != null)
            {
                option.Value = this.measureFlags;
            }

            eventArgs.PrefixIndex = 3;
            result = this.sectionGuideLineProps.WriteDefaults(eventArgs);

            eventArgs.PrefixIndex = -1;
            this.heightFillProps.WriteDefaults(eventArgs);

            // The sub-object results collected above do not affect the return value; only
            // PersistChanges decides it.
            return category.Configuration.PersistChanges();
        }

        #endregion
        #region overrides BaseProperties
        /// <summary>
        /// Goes through the copy constructor, so the result holds newly created line, text and fill
        /// objects and its own text modifier instance.
        /// </summary>
        public override object Clone()
        {
            return new MeasureProperties(this);
        }

        /// <summary>
        /// Writes the version-2 layout, whose keys must match those read in the serialization
        /// constructor. DataVersion is set before the base call, so the base sees 2 whatever
        /// version the instance was loaded with.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.DataVersion = 2;
            base.GetObjectData(info, context);

            info.AddValue("measureType", this.measureType);
            info.AddValue("marginStyle", this.marginStyle);
            info.AddValue("textBehavior", this.textBehavior);
            info.AddValue("decimalPlaces", this.decimalPlaces);

            info.AddValue("textProps", this.textProps);

            info.AddValue("extensionLength", this.extensionLength);
            info.AddValue("lineProps", this.lineProps);
            info.AddValue("guideLength", this.guideLength);
            info.AddValue("guideLineProps", this.guideLineProps);
            info.AddValue("marginLength", this.marginLength);
            info.AddValue("marginLineProps", this.marginLineProps);
            info.AddValue("isMultiSelect", true);
			info.AddValue("sectionGuideLineProps", this.sectionGuideLineProps);
			info.AddValue("heightFillProps", this.heightFillProps);

            info.AddValue("superscriptLastPlace", this.superscriptLastPlace);
            info.AddValue("roundLastPlace05", this.roundLastPlace05);
            info.AddValue("conformDIN1356", this.conformDIN1356);
            info.AddValue("measureUnit", this.measureUnit);
            info.AddValue("measureFlags", this.measureFlags);

            // May be null, in which case GetValue in the reading constructor returns null.
            info.AddValue("textModifier", this.textModifier);
        }


        #endregion

        /// <summary>
        ///  Gets the formatted measure text, e.g. 1.60m
        /// </summary>
        /// <param name="defaultValue">The value in the default unit.</param>
        /// <returns>The text to show with the measurement.</returns>
        public string GetFormatedText( double defaultValue)
        {
            // The unit comes from the second entry of the application settings list. Unless
            // UseGlobalUnit is set, the stored measureUnit replaces its presentation description
            // before the value is converted.
            Brivelin.PrilaZo.Unit unit = (Brivelin.PrilaZo.Unit)Application.Settings.Unit.Units[1].Clone();
            
            if( !this.UseGlobalUnit)
            {
                unit.SetPresentationDescription(this.measureUnit);
            }
            // All rounding below works on this presentation value. The imperial path and the DIN
            // fallback for other tokens instead format the original defaultValue through the unit.
            double presentationValue = unit.GetPresentationValue(defaultValue);

            //Presentation Unit Token
            string presentationUnitToken = unit.PresentationDescription.Token;

            //check if we have a height
            bool isHeightMeasurement = this.measureType == Measurement.MeasureType.Height1 || this.measureType == Measurement.MeasureType.Height2;

            // Cleared at the start so that no modifier from an earlier call remains. It becomes
            // non-null only where this call adds a superscript, which also drops the space before
            // the unit token at the end.
            textModifier = null;

            string render = "";
            // DIN path: rounding and layout depend on the presentation unit token, and tokens
            // other than mm, cm and m use the unit's own formatting.
            if( ConformDIN1356)
            {
                if( unit.PresentationDescription != null)
                {
                    double showValue;
                    // Millimetres print as whole numbers. For example, 12.4 gives Floor(12.9) = 12
                    // and 12.5 gives 13. Heights get + when positive and ± at zero; negative
                    // values keep the minus sign from the format.
                    if( presentationUnitToken == "mm")
                    {
                        showValue = Brivelin.CyMath.Util.Round(presentationValue, 1);
                        showValue = System.Math.Floor(showValue + 0.5);
                        if(isHeightMeasurement)
                        {
                            if( (int)showValue == 0)
                            {
                                render += "±";
                            }
                            else if( (int)showValue > 0)
                            {
                                render += "+";
                            }
                        }
                        render += string.Format( "{0:d0}", (int)showValue);

                    }
                    else if( presentationUnitToken == "cm")
                    {

                        // Centimetres: whole values print without decimals, for example 42.0 as 42
                        // (+42 or ±0 for heights). Other values print one decimal, for example
                        // 42.3, with + for positive heights.
                        showValue = Brivelin.CyMath.Util.Round( presentationValue, 1);

                        if( Brivelin.CyMath.Util.NearZero( showValue - System.Math.Truncate(showValue)))
                        {
                            if(isHeightMeasurement)
                            {
                                render += (int)showValue == 0 ? "±" : ((int)showValue > 0 ? "+" : "");
                            }
                            render += string.Format("{0:d0}", (int)showValue);
                        }
                        else
                        {
                            if(isHeightMeasurement && 0.0 < showValue)
                            {
                                render += "+";
                            }
                            render += string.Format("{0:f1}", showValue);
                        }

                    }
                    else if(presentationUnitToken == "m")
                    {
                        // Metres with MeterAndCentimeter set: non-height values under 1 m print as
                        // whole centimetres, and everything else as metres with two decimals. In
                        // both cases, a remainder from a quarter to three quarters of the last
                        // unit adds a raised 5.
                        if( (this.MeasureFlags & MeasureFlags.MeterAndCentimeter) 
                            == MeasureFlags.MeterAndCentimeter)
                        {
                            bool superscript = false;
                            int intPart;
                             
                            if( Brivelin.CyMath.Util.Abs(presentationValue) < 1.0 && !isHeightMeasurement)
                            {
                                // For example, 0.734 m gives showValue 73.4, intPart 73 and
                                // dcmPart 0.4, so superscript is set and the text reads 73 with a
                                // raised 5. A remainder of 0.8 would give 74, and Sign moves a
                                // negative value away from zero.
                                showValue = Brivelin.CyMath.Util.Round( presentationValue,3) * 100.0;
                                intPart = (int)System.Math.Truncate(showValue);
                                
                                
                                double dcmPart = Brivelin.CyMath.Util.Round(System.Math.Abs(presentationValue*100.0 - System.Math.Truncate(showValue)), 2);

                                //handle 25 .. 75mm rounding
                                if( dcmPart >= 0.25 && dcmPart < 0.75)
                                {
                                    superscript = true;
                                }
                                else if( dcmPart >= 0.75)
                                {
                                    intPart += System.Math.Sign(presentationValue);
                                }
                                render += string.Format( "{0:d0}", intPart);
                                
                            }
                            else
                            {
                                // For example, 1.238 m truncates to 1.23 with remainder 0.8, so
                                // 0.01 is added and the text reads 1.24. With 1.234 the remainder
                                // 0.4 keeps 1.23, and the raised 5 makes it read 1.235.
                                double tenPow = System.Math.Pow( 10.0, 2.0);
                                showValue = System.Math.Truncate(presentationValue * tenPow) / tenPow;
                                double decDcmPart = presentationValue - showValue;
                                decDcmPart *= tenPow;
                                decDcmPart = Brivelin.CyMath.Util.Round( System.Math.Abs(decDcmPart), 2);
                                //handle 25 .. 75mm rounding
                                if( decDcmPart >= 0.25 && decDcmPart < 0.75)
                                {
                                    superscript = true;
                                }
                                else if( decDcmPart >= 0.75)
                                {
                                    showValue += System.Math.Sign(presentationValue) * 0.01;
                                }

                                if(isHeightMeasurement)
                                {
                                    if( Brivelin.CyMath.Util.NearZero(showValue))
                                    {
                                        render += "±";
                                    }
                                    else if( 0.0 < showValue)
                                    {
                                        render += "+";
                                    }
                                }
                                render += string.Format("{0:f2}", showValue);

                            }
                            // Appends the half-centimetre digit "5" and marks the last character
                            // of the text as superscript.
                            if( superscript)
                            {
                                render += "5";
                                int index = render.Length -1;
                                // The index is taken after the 5 is appended, so it points at that
                                // digit.
                                this.TextModifier = new V2DTextModifier();
                                this.TextModifier.AddModification( index, V2DTextModificationType.Superscript);
                            }
                        }
                    }
                    else
                    {
                        // Other tokens under DIN use the unit's own formatter on the unconverted
                        // value.
                        render = unit.FormatValue( defaultValue, false);
                    }
                }

            }
            else
            {
                // Non-DIN path: imperial units use the unit's formatter; all others are rounded to
                // DecimalPlaces.
                if(unit.ShouldBeFormattedImperial)
                {
                    render = unit.FormatValue(defaultValue, false);
                }
                else
                {
                    double value = Brivelin.CyMath.Util.Round( presentationValue, this.DecimalPlaces);
                    
                    if( this.RoundLastPlace05)
                    {
                        // tenPow is one place short of DecimalPlaces, so the last digit moves in
                        // steps of five. With 2 places, 1.234 truncates to 1.2 and its remainder
                        // 0.34 adds 0.05, giving 1.25. 1.28 has remainder 0.8 and becomes 1.3,
                        // printed 1.30. 1.21 has remainder 0.1 and stays 1.2, printed 1.20.
                        double tenPow = System.Math.Pow( 10.0, (double)(this.DecimalPlaces-1));
                        value = System.Math.Truncate(presentationValue * tenPow) / tenPow;
                        double decDcmPart = presentationValue - value;
                        decDcmPart *= tenPow;
                        decDcmPart = Brivelin.CyMath.Util.Round( System.Math.Abs(decDcmPart), 2);
                       
                        if( decDcmPart >= 0.25 && decDcmPart < 0.75)
                        {
                            value += (0.5/tenPow);
                        }
                        else if( decDcmPart >= 0.75)
                        {
                            value += (1.0/tenPow);
                        }
                        
                    
                    }
                    // The inner Format builds a pattern such as {0:f2}, so the text has exactly
                    // DecimalPlaces digits after the separator, with the separator taken from the
                    // current culture.
                    render = string.Format( string.Format("{{0:f{0}}}", this.DecimalPlaces), value);
                    // Raises only the final character of the text, which is the last digit when
                    // DecimalPlaces is 1 or more.
                    if(this.SuperscriptLastPlace)
                    {
                        int index = render.Length -1 ;
                        this.TextModifier = new V2DTextModifier();
                        this.TextModifier.AddModification( index, V2DTextModificationType.Superscript);
                    }
                }

            }


            // Below 1 m under the DIN metre-and-centimetre rules the number above is in
            // centimetres, so the token switches to cm. This condition matches the one that chose
            // the centimetre rendering.
            if( this.ShowMeasureUnit)
            {
                if( presentationUnitToken == "m")
                {
                    if( this.ConformDIN1356 && this.MeterAndCentimeter && !isHeightMeasurement && Brivelin.CyMath.Util.Abs(presentationValue) < 1.0)
                    {
                        presentationUnitToken = "cm";
                    }
                }
                
                // No space is added when this call created a superscript, so the unit follows the
                // raised digit directly, for example 1.235m with the 5 raised.
                if( this.TextModifier != null)
                {
                    render += presentationUnitToken;
                }
                else
                {
                    render += " " + presentationUnitToken;
                }
                
            }
            
            return render;
        }

        #region private methods
        /// <summary>
        /// Plain fields are assigned, and sub-objects are copied through their own CopyValuesTo
        /// into the destination's existing instances, so the destination must already hold non-null
        /// sub-objects. There is no null check; the callers are the guarded public overload and the
        /// copy constructor. textModifier is not part of this copy.
        /// </summary>
        private void CopyValuesTo( MeasureProperties destination)
        {
            destination.measureType = this.measureType;
            destination.marginStyle = this.marginStyle;
            destination.textBehavior = this.textBehavior;
            destination.decimalPlaces = this.decimalPlaces;

            this.textProps.CopyValuesTo(destination.textProps);

            destination.extensionLength = this.extensionLength;
            this.lineProps.CopyValuesTo(destination.lineProps);

            destination.guideLength = this.guideLength;
            this.guideLineProps.CopyValuesTo(destination.guideLineProps);

            destination.marginLength = this.marginLength;
            this.marginLineProps.CopyValuesTo(destination.marginLineProps);

            destination.roundLastPlace05 = this.roundLastPlace05;
            destination.superscriptLastPlace = this.superscriptLastPlace;
            destination.conformDIN1356 = this.conformDIN1356;
            destination.measureUnit = this.measureUnit;
            destination.measureFlags = this.measureFlags;


			this.sectionGuideLineProps.CopyValuesTo(destination.sectionGuideLineProps);
			this.heightFillProps.CopyValuesTo(destination.heightFillProps);
        }
        #endregion
    }
}
