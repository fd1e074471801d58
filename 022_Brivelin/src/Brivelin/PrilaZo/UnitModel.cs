/*
 * Models a measurement unit as a set of descriptions, each with an ID, a token, a factor from the
 * default description and decimal-place limits. Unit uses them to convert, format and parse
 * values. ReadDescriptions fills a Unit from a configuration category, makes the description with
 * factor 1.0 the default and presents it. Values are held in default terms; GetPresentationValue
 * and GetDefaultValue move between those and the chosen presentation description. FormatValue and
 * ParseImperialString turn values into text and back, with feet and inch paths governed by the
 * static Flags and Precision that all units share.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using Brivelin.PrilaZo.Configuration;

namespace Brivelin.PrilaZo
{
    public class Unit : ICloneable
    {
        /// <summary>
        /// These are shared by every Unit, so changing Flags or Precision changes how all units
        /// format values.
        /// </summary>
        public static UnitFlags     Flags       = UnitFlags.None;
        public static FractionalPrecision Precision = FractionalPrecision.SixtyFourth;

        /// <summary>
        /// Characters that split an imperial string into parts in ParseImperialString.
        /// </summary>
        private static readonly char[]   seperatorStrings = 
            new char[] {'-', ' '};

        /// <summary>
        /// Holds the ten digits; ParseImperialString keeps only the parts that contain at least one
        /// of them.
        /// </summary>
        private static readonly char[] slashString = new char[] 
            {'0', '1', '2', '3', '4', '5', '6', '7', '8', '9'};


        private static readonly char slashChar = '/';


        /// <summary>
        /// Copy ctor.
        /// </summary>
        /// <param name="source"></param>
        public Unit( Unit source )
        {
            this.type               = source.type;
            this.localizedName      = source.localizedName;

            this.defaultDescID      = source.defaultDescID;
            this.presentationDescID = source.presentationDescID;

            // The description collection is cloned through its Clone method rather than shared
            // with the source.
            this.descriptions = 
                (UnitDescriptionCollection) source.descriptions.Clone();
        }


        /// <summary>
        /// Starts with an empty collection and both description IDs at 0; ReadDescriptions or
        /// CopyValuesFrom fills it in.
        /// </summary>
        public Unit( UnitType type )
        {
            this.type               = type;
            this.descriptions       = new UnitDescriptionCollection();
        }

        public object Clone()
        {
            return( new Unit( this ) );
        }

        public UnitType Type { get { return( this.type ); } }
        public string LocalizedName { get { return( this.localizedName ); } }

        public UnitDescriptionCollection Descriptions
        {
            get { return( this.descriptions ); }
        }

        public UnitDescription DefaultDescription
        {
            get { return( this.descriptions[this.defaultDescID] ); }
        }

        public UnitDescription PresentationDescription
        {
            get { return( this.descriptions[this.presentationDescID] ); }
        }

        public bool PresentingDefaultDescription
        {
            get { return( this.defaultDescID == this.presentationDescID ); }
        }

		/// <summary>
		/// True only when the presentation factor equals one of the powers of ten from 1000000 down
		/// to 0.0000001. The test is exact double equality, so a computed factor that differs in
		/// the last bit from the literal does not match.
		/// </summary>
		public bool PresentingFactorIsSafelyDivisible
		{
			get 
			{
				double factor = PresentationDescription.Factor;

				if ( factor == 1000000
				      || factor == 100000
				      || factor == 10000
				      || factor == 1000
				      || factor == 100
				      || factor == 10
				      || factor == 1
				      || factor == 0.1
				      || factor == 0.01
				      || factor == 0.001
				      || factor == 0.0001
				      || factor == 0.00001
				      || factor == 0.000001
				      || factor == 0.0000001 )
				{
					return( true );
				}

				return( false );
			}
		}

        /// <summary>
        /// Requires a Length unit presented in feet or inches. UseImperialFormat then turns it on
        /// for both, while CombineFeetInch turns it on only for feet, which mirrors the branches
        /// FormatValue takes.
        /// </summary>
        public bool ShouldBeFormattedImperial
        {
            get
            {
                if ( type != UnitType.Length )
                    return( false );

                if ( presentationDescID != FeetDescriptionID && 
                    presentationDescID != InchDescriptionID )
                {
                    return( false );
                }

                if ( ( Flags & UnitFlags.UseImperialFormat ) == UnitFlags.UseImperialFormat )
                    return( true );

                if ( ( Flags & UnitFlags.CombineFeetInch ) == UnitFlags.CombineFeetInch && 
                    presentationDescID == FeetDescriptionID )
                {
                    return( true );
                }

                return( false );
            }
        }

        /// <summary>
        /// Divides by the presentation factor, which multiplies default values into presentation
        /// values. With a factor of 1000, a presentation value of 2500 gives 2.5. When the default
        /// description is the one presented, the value passes through unchanged.
        /// </summary>
        public double GetDefaultValue( double presentationValue )
        {
            if ( this.defaultDescID == this.presentationDescID )
                return( presentationValue );

            return( presentationValue/this.PresentationDescription.Factor );
        }

        /// <summary>
        /// Inverse of GetDefaultValue: 2.5 with a factor of 1000 gives 2500.
        /// </summary>
        public double GetPresentationValue( double defaultValue )
        {
            if ( this.defaultDescID == this.presentationDescID )
                return( defaultValue );

            return( defaultValue * this.PresentationDescription.Factor );
        }

        /// <summary>
        /// Changes nothing when the collection returns null for descriptionID, so the presented
        /// description stays as it was.
        /// </summary>
        public void SetPresentationDescription( byte descriptionID )
        {
            if ( this.descriptions[descriptionID] != null )
                this.presentationDescID = descriptionID;
        }

        /// <summary>
        /// Selects by position in the collection rather than by ID; an index at or past Count is
        /// ignored.
        /// </summary>
        public void SetPresentationDescription( int index )
        {
            if ( index < this.descriptions.Count )
            {
                if ( this.descriptions[index] != null )
                    this.presentationDescID = this.descriptions[index].ID;
            }
        }

        /// <summary>
        /// Looks up the category named after the unit type; if it is absent, the name, descriptions
        /// and IDs stay unchanged. New descriptions are appended to whatever the collection already
        /// holds.
        /// </summary>
        public void ReadDescriptions( CyConfig unitConfig )
        {
            CyConfigCategory unitTypeCategory =
                unitConfig.Categories[this.type.ToString()];

            if ( unitTypeCategory != null )
            {
                CyConfigOption option = unitTypeCategory.Options[Strings.Model.L(4551)];

                // The unit's localized name falls back to the type name.
                if( option != null && option.Value != null )
                    this.localizedName = (string)option.Value;
                else
                    this.localizedName = this.type.ToString();

                foreach ( CyConfigCategory catDescription 
                    in unitTypeCategory.Categories )
                {
                    // A description is kept only if its ID, token, factor and minimum decimal
                    // places are all present. Its localized name defaults to the category item
                    // name.
                    bool isValid = true;

                    string name = catDescription.ItemName;

                    byte id = 0;

                    string token = Strings.Model.L(2472);

                    string localizedName = name;

                    double factor = 1.0;

                    int minDecimalPlaces = 0;
                    
                    // Option values are unboxed, so each must be stored with exactly the type cast
                    // to here (byte, string, double or int); otherwise an InvalidCastException is
                    // thrown.
                    option = catDescription.Options[Strings.Model.L(4578)];

                    if ( option != null && option.Value != null )
                        id = (byte) option.Value;
                    else
                        isValid = false;

                    option = catDescription.Options[Strings.Model.L(4583)];

                    if ( option != null && option.Value != null )
                        token = (string) option.Value;
                    else
                        isValid = false;

                    option = catDescription.Options[Strings.Model.L(4551)];

                    if ( option != null && option.Value != null )
                        localizedName = (string) option.Value;
                    
                    option = catDescription.Options[Strings.Model.L(4594)];

                    if ( option != null && option.Value != null )
                        factor = (double)option.Value;
                    else
                        isValid = false;

                    option = catDescription.Options[Strings.Model.L(4607)];

                    if ( option != null && option.Value != null )
                        minDecimalPlaces = (int)option.Value;
                    else
                        isValid = false;

                    option = catDescription.Options[Strings.Model.L(4634)];

                    // Missing decimal places and a missing maximum both default to the minimum: a
                    // minimum of 2 with neither given yields 2, 2, 2.
                    int decimalPlaces;

                    if ( option != null && option.Value != null )
                        decimalPlaces = (int)option.Value;
                    else
                        decimalPlaces = minDecimalPlaces;

                    option = catDescription.Options[Strings.Model.L(4667)];

                    int maxDecimalPlaces;

                    if ( option != null && option.Value != null )
                        maxDecimalPlaces = (int)option.Value;
                    else
                        maxDecimalPlaces = minDecimalPlaces;

                    if ( isValid )
                    {
                        this.descriptions.Add( new UnitDescription( id,
                            name, 
                            token, 
                            localizedName, 
                            factor, 
                            decimalPlaces,
                            minDecimalPlaces, 
                            maxDecimalPlaces ) );

                        // Each kept description with a factor of exactly 1.0 becomes the default,
                        // so if several have it, the last one wins. If none has it, the default ID
                        // keeps its previous value.
                        if ( factor == 1.0 )
                            this.defaultDescID = id;
                    }
                }

                // Presentation is reset to the default after every read, which undoes any earlier
                // SetPresentationDescription call.
                this.presentationDescID = this.defaultDescID;
            }
        }

        /// <summary>
        /// When both collections have the same count, each destination description is overwritten
        /// in place, so description objects already held elsewhere see the new values. Otherwise
        /// the destination collection is rebuilt from fresh copies. A null destination is ignored.
        /// </summary>
        public void CopyValuesTo( Unit destUnit )
        {
            if ( destUnit == null )
                return;

            destUnit.type               = this.type;
            destUnit.localizedName      = this.localizedName;

            destUnit.defaultDescID      = this.defaultDescID;
            destUnit.presentationDescID = this.presentationDescID;

            if ( destUnit.descriptions.Count != 
                this.descriptions.Count )
            {
                destUnit.descriptions.Clear();

                foreach ( UnitDescription desc in this.descriptions )
                    destUnit.descriptions.Add( 
                        new UnitDescription( desc ) );
            }
            else
            {
                for ( int i = 0 ; i < this.descriptions.Count ; i++ )
                {
                    this.descriptions[i].CopyValuesTo( destUnit.descriptions[i] );
                }
            }
        }

        /// <summary>
        /// Mirror of CopyValuesTo, with this unit as the destination; a null source is ignored.
        /// </summary>
        public void CopyValuesFrom( Unit sourceUnit )
        {
            if ( sourceUnit == null )
                return;

            this.type               = sourceUnit.type;
            this.localizedName      = sourceUnit.localizedName;

            this.defaultDescID      = sourceUnit.defaultDescID;
            this.presentationDescID = sourceUnit.presentationDescID;

            if ( this.descriptions.Count != 
                sourceUnit.descriptions.Count )
            {
                this.descriptions.Clear();

                foreach ( UnitDescription desc in sourceUnit.descriptions )
                    this.descriptions.Add( new UnitDescription( desc ) );
            }
            else
            {
                for ( int i = 0 ; i < sourceUnit.descriptions.Count ; i++ )
                {
                    this.descriptions[i].CopyValuesFrom( sourceUnit.descriptions[i] );
                }
            }
        }

        /// <summary>
        /// Converts to presentation terms first, then picks a text form. For a Length unit shown in
        /// feet or inches, UseImperialFormat gives whole numbers with slash fractions. Otherwise
        /// CombineFeetInch with feet shown gives feet plus decimal inches, and every other case
        /// falls back to FormatNumericValue. The unit token is appended last unless suppressed.
        /// </summary>
        public string FormatValue( double defaultValue, bool addUnitToken )
        {
            double presValue = GetPresentationValue( defaultValue );

            string valueString = null;

            if ( type == UnitType.Length )
            {
                // Combined feet-inch output carries its own parts, so the unit token is not
                // appended.
                if ( ( Flags & UnitFlags.CombineFeetInch ) == UnitFlags.CombineFeetInch &&
                    presentationDescID == FeetDescriptionID )
                {
                    addUnitToken = false;
                }

                if ( presentationDescID == FeetDescriptionID || 
                     presentationDescID == InchDescriptionID )
                {
                    // Don't do anything in here if not formatting imperial.
                    if ( ( Flags & UnitFlags.UseImperialFormat ) == UnitFlags.UseImperialFormat )
                    {
                        // addUnitToken goes in as excludeSuffix. A value that will get the token
                        // appended gets no imperial suffix, and one without the token gets the
                        // feet or inch suffix instead.
                        valueString = FormatImperialValue( presValue, addUnitToken );
                    }
                    else if ( presentationDescID == FeetDescriptionID && 
                        ( Flags & UnitFlags.CombineFeetInch ) == UnitFlags.CombineFeetInch )
                    {
                        // For example, 5.75 feet gives 5 feet and 9.0 inches, and the inches are
                        // formatted within the presentation decimal limits.
                        double feet = Math.Floor( presValue );
                        double dInches = ( presValue - feet ) * 12.0;

                        valueString = 
                            String.Format( Strings.Model.L(4700), feet, 
                                FormatNumericValue( dInches ) );
                    }
                }

                if ( String.IsNullOrEmpty( valueString ) )
                    valueString = FormatNumericValue( presValue );
            }
            else
            {
                valueString = FormatNumericValue( presValue );
            }

            if ( addUnitToken )
                return( valueString + Strings.Model.L(4721) + this.PresentationDescription.Token );

            return( valueString );
        }

        /// <summary>
        /// Replaces one string resource with another, then parses with XmlConvert, which uses a
        /// fixed, culture-independent number format. A parse failure is logged and returns 0.0.
        /// </summary>
        public double ParseDecimalString( string valueString )
        {
            valueString = valueString.Replace( Strings.Model.L(4724), Strings.Model.L(4727) );

            double value = 0.0;

            try
            {
                value = XmlConvert.ToDouble( valueString );
            }
            catch ( Exception exc )
            {
                Logging.Log( this, Strings.Model.L(4730), exc, LoggingType.ExceptionCaught );
            }
            return ( value );
        }

        /// <summary>
        /// The flag named isNegative is set whenever a '-' appears anywhere in the text, and it
        /// changes how the parts combine. For example, "1 1/2" gives 1 + 0.5 = 1.5, while "5-6"
        /// gives 5 + 6/12 = 5.5 and "5-6 1/2" gives 5 + (6 + 0.5)/12 ≈ 5.5417.
        /// </summary>
        public double ParseImperialString( string valueString )
        {
            if ( String.IsNullOrEmpty( valueString ) )
                return( 0.0 );

            bool isNegative = valueString.IndexOf( '-' ) >= 0;

            valueString = valueString.Trim();

            // Removes the text that GetImperialSuffix returns for feet before splitting.
            valueString = valueString.Replace( Strings.Model.L(4767), "" );

            string[] strings = valueString.Split( seperatorStrings );

            List<double> values = new List<double>();

            // Parts without a digit, such as the empty strings between adjacent separators, are
            // skipped.
            foreach ( string s in strings )
            {
                if ( !String.IsNullOrEmpty( s ) &&
                     s.IndexOfAny( slashString ) >= 0 )
                {
                    double val;

                    if ( IsSlashFraction( s ) )
                        val = ConvertSlashFraction( s );
                    else
                        val = ParseDecimalString( s );

                    values.Add( val );
                }
            }

            double dValue = 0;

            try
            {
                // Any other count, including three parts without a '-' or no parts at all, leaves
                // the result at 0.
                if ( values.Count == 1 )
                {
                    dValue = values[0];
                }
                else if ( values.Count == 2 )
                {
                    if ( isNegative )
                        dValue = values[0] + ( values[1] / 12.0 );
                    else
                        dValue = values[0] + values[1];
                }
                else if ( values.Count == 3 && isNegative )
                {
                    dValue = values[0] + ( ( values[1] + values[2] ) / 12.0 );
                }
            }
            catch ( Exception exc )
            {
                Logging.Log( null, Strings.Model.L(4770), exc, LoggingType.ExceptionCaught );
            }
            return ( dValue );
        }

        /// <summary>
        /// Formats with MaxDecimalPlaces places, then trims from the end while the text ends with a
        /// given string resource. Each pass drops one decimal place and never goes below
        /// MinDecimalPlaces. When the text ends with either of two other strings, two characters
        /// are removed instead of one.
        /// </summary>
        string FormatNumericValue( double val )
        {
            int decimalPlaces = PresentationDescription.MaxDecimalPlaces;

            string decFormatString = 
                String.Format( Strings.Model.L(4809), decimalPlaces );

            string valueString = val.ToString( decFormatString );

            while ( decimalPlaces > PresentationDescription.MinDecimalPlaces )
            {
                if ( !valueString.EndsWith( 
                    Strings.Model.L(4818)))
                { 
                	break;
                }

                if ( valueString.EndsWith( Strings.Model.L(4821) ) ||
                     valueString.EndsWith( Strings.Model.L(4826) ) )
                {
                    valueString = valueString.Remove( valueString.Length - 2 );
                }
                else
                {
                    valueString = valueString.Remove( valueString.Length - 1 );
                }

                decimalPlaces--;
            }

            return( valueString );
        }


        /// <summary>
        /// In combined feet-inch mode, 5.6875 feet gives 5 feet and 8.25 inches, that is, 8 whole
        /// inches and a remaining 0.25 passed to GetSlashFraction. Otherwise the value splits into
        /// its whole part and its fraction. A remainder under Epsilon counts as zero, and no slash
        /// fraction is written.
        /// </summary>
        string FormatImperialValue( double val, bool excludeSuffix )
        {
            string imperialValue;

            if ( presentationDescID == FeetDescriptionID && 
                 ( Flags & UnitFlags.CombineFeetInch ) == UnitFlags.CombineFeetInch )
            {
                double feet = Math.Floor( val );
                double dInches = ( val - feet ) * 12.0;
                double inches = Math.Floor( dInches );
                double remainingInchFraction = ( dInches - inches );

                if ( remainingInchFraction < Epsilon )
                {
                    imperialValue = String.Format( Strings.Model.L(4700), 
                        feet, 
                        inches );
                }
                else
                {
                    imperialValue = String.Format( Strings.Model.L(4831), 
                        feet,
                        inches,
                        GetSlashFraction( remainingInchFraction ) );
                }
            }
            else
            {
                double wholeNumber = Math.Floor( val );
                double remainingFraction = ( val - wholeNumber );

                if ( remainingFraction < Epsilon )
                {
                    imperialValue =
                        String.Format( Strings.Model.L(4860), 
                            wholeNumber, 
                            GetImperialSuffix( excludeSuffix ) );
                }
                else
                {
                    imperialValue = 
                        String.Format( Strings.Model.L(4873), 
                            wholeNumber, 
                            GetSlashFraction( remainingFraction ),
                            GetImperialSuffix( excludeSuffix ) );
                }
            }

            return ( imperialValue );
        }


        string GetImperialSuffix( bool excludeSuffix )
        {
            if ( excludeSuffix )
                return( "" );

            if ( presentationDescID == FeetDescriptionID )
                return( Strings.Model.L(4767) );
            else if ( presentationDescID == InchDescriptionID )
                return( Strings.Model.L(4894) );

            return( "" );
        }

        /// <summary>
        /// Uses the shared Precision as the denominator, truncates the scaled fraction, then halves
        /// numerator and denominator while the numerator is even. With a denominator of 16, 0.375
        /// gives 6/16 and then 3/8. A fraction smaller than one step truncates to 0 and yields an
        /// empty string.
        /// </summary>
        static string GetSlashFraction( double val )
        {
            int denominator = (int)Precision;

            int numerator = (int)( val * denominator );

            if ( numerator <= 0 )
                return( "" );

            while ( numerator % 2 == 0 )
            {
                numerator = numerator >> 1;
                denominator = denominator >> 1;
            }

            return String.Format(
                Strings.Model.L(4899), 
                numerator, 
                denominator);
        }


        /// <summary>
        /// True only when the first '/' has at least one character on each side.
        /// </summary>
        static bool IsSlashFraction( string str )
        {
            if ( String.IsNullOrEmpty( str ) )
                return( false );

            int slashIndex = str.IndexOf( slashChar );

            if ( slashIndex > 0 )
                return( slashIndex < str.Length - 1 );

            return( false );
        }


        /// <summary>
        /// Splits at the first '/' and parses both sides as integers; a parse failure is logged and
        /// gives 0.0. A zero denominator does not throw, since the division is done in double and
        /// yields infinity or NaN.
        /// </summary>
        static double ConvertSlashFraction( string strFraction )
        {
            int slashIndex = strFraction.IndexOf( slashChar );

            if ( slashIndex <= 0 || 
                 slashIndex >= strFraction.Length - 1 )
            {
                return( 0.0 );
            }

            try
            {
                string num      = strFraction.Substring( 0, slashIndex );

                ++slashIndex;

                string den      = strFraction.Substring( slashIndex,
                    strFraction.Length - slashIndex );

                int numerator   = Int32.Parse( num );
                int denominator = Int32.Parse( den );

                double fraction = Math.Round( (double)numerator, 0 ) /
                     Math.Round( (double)denominator, 0 );


                return( fraction );
            }
            catch ( Exception exc )
            {
                Logging.Log( null, Strings.Model.L(4914), exc, LoggingType.ExceptionCaught );
            }
            return( 0.0 );
        }

        /// <summary>
        /// The object casts compare references, so the null checks do not call this operator again.
        /// Two nulls are equal; one null is not.
        /// </summary>
        public static bool operator ==( Unit unit1, Unit unit2 )
        {
            if ( (Object)unit1 == (Object)unit2 )
                return( true );

            if ( (Object)unit1 == null || (Object)unit2 == null )
                return( false );

            return( unit1.Equals( unit2 ) );
        }


        public static bool operator !=( Unit unit1, Unit unit2 )
        {
            return( !(unit1==unit2) );
        }

        /// <summary>
        /// Two units are equal when they share the type and the presented description ID, even if
        /// their names, descriptions or default IDs differ. GetHashCode uses the same two fields.
        /// </summary>
        public override bool Equals( object obj )
        {
            if ( obj == null )
                return( false );

            Unit unit = obj as Unit;

            if ( unit != null )
            {
                // Only the unit type and the presentation description ID are compared.
                if ( unit.type == this.type &&
                     unit.presentationDescID == this.presentationDescID )
                    return( true );

                return( false );
            }

            return( false );
        }

        public override int GetHashCode()
        {
            return( this.type.GetHashCode() ^
                this.presentationDescID.GetHashCode() );
        }


        private UnitType type;
        private string localizedName = String.Empty;
        private byte defaultDescID;
        private byte presentationDescID;
        private readonly UnitDescriptionCollection descriptions;

        /// <summary>
        /// Tolerance below which a fractional remainder counts as zero in FormatImperialValue.
        /// </summary>
        private const double Epsilon = 0.0001;

        /// <summary>
        /// Formatting takes the feet or inch paths only when the presented description has one of
        /// these IDs.
        /// </summary>
        private const byte FeetDescriptionID = 4;
        private const byte InchDescriptionID = 5;
    }



    public class UnitDescription : ICloneable
    {
        /// <summary>
        /// Uses the name as the localized name, and the given decimal places as the default,
        /// minimum and maximum.
        /// </summary>
        public UnitDescription( byte id, string name, string token, double factor,
            int decimalPlaces )
            : this( id, name, token, name, factor, decimalPlaces, decimalPlaces, decimalPlaces )
        {
        }


        public UnitDescription( byte id, string name, string token, string localizedName,
            double factor, int decimalPlaces, int minDecimalPlaces,
            int maxDecimalPlaces )
        {
            this.id                 = id;
            this.name               = name;
            this.token              = token;
            this.localizedName      = localizedName;
            this.factor             = factor;
            this.decimalPlaces      = decimalPlaces;
            this.minDecimalPlaces   = minDecimalPlaces;
            this.maxDecimalPlaces   = maxDecimalPlaces;
        }

        /// <summary>
        /// Copy ctor.
        /// </summary>
        /// <param name="source"></param>
        public UnitDescription( UnitDescription source )
        {
            this.id                 = source.id;
            this.name               = source.name;
            this.token              = source.token;
            this.localizedName      = source.localizedName;
            this.factor             = source.factor;
            this.decimalPlaces      = source.decimalPlaces;
            this.minDecimalPlaces   = source.minDecimalPlaces;
            this.maxDecimalPlaces   = source.maxDecimalPlaces;
        }

        public object Clone()
        {
            return( new UnitDescription( this ) );
        }


        public byte ID                  { get { return( this.id ); } }
        public string Name              { get { return( this.name ); } }
        public string Token             { get { return( this.token ); } }
        public string LocalizedName     { get { return( this.localizedName ); } }
        public double Factor            { get { return( this.factor ); } }
        public int DecimalPlaces        { get { return( this.decimalPlaces ); } }
        public int MinDecimalPlaces     { get { return( this.minDecimalPlaces ); } }
        public int MaxDecimalPlaces     { get { return( this.maxDecimalPlaces ); } }

        public const string EmptyToken  = "-";

        /// <summary>
        /// Overwrites every field of destDesc, including its ID; a null destination is ignored.
        /// </summary>
        public void CopyValuesTo( UnitDescription destDesc )
        {
            if ( destDesc == null )
                return;

            destDesc.id                 = this.id;
            destDesc.name               = this.name;
            destDesc.token              = this.token;
            destDesc.localizedName      = this.localizedName;
            destDesc.factor             = this.factor;
            destDesc.decimalPlaces      = this.decimalPlaces;
            destDesc.minDecimalPlaces   = this.minDecimalPlaces;
            destDesc.maxDecimalPlaces   = this.maxDecimalPlaces;
        }


        /// <summary>
        /// Delegates to the source's CopyValuesTo, so both directions copy the same fields.
        /// </summary>
        public void CopyValuesFrom( UnitDescription sourceDesc )
        {
            if ( sourceDesc == null )
                return;

            sourceDesc.CopyValuesTo( this );
        }

        private byte id;
        private string name;
        private string token;
        private string localizedName;
        private double factor;
        private int decimalPlaces;
        private int minDecimalPlaces;
        private int maxDecimalPlaces;
    }
}
