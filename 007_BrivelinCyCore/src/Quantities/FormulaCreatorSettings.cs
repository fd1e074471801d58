namespace Brivelin.CyCore.Quantities
{
    using System;
    using System.Runtime.Serialization;

    using Brivelin.PrilaZo;
    using Brivelin.CyGUI.Base;
    using Brivelin.PrilaZo.Configuration;

    /// <summary>
    /// The settings.
    /// </summary>
    [Serializable]
    public class FormulaCreatorSettings : CyDialogData,
        ICyDialogDefaultsProvider
    {
        #region Fields

        /// <summary>
        /// The "hälfte" replacement string.
        /// </summary>
        private string half;
        
        /// <summary>
        /// The "drittel" replacement string.
        /// </summary>
        private string third;

        /// <summary>
        /// The "2/3 drittel" replacement string.
        /// </summary>
        private string twoThird;

        /// <summary>
        /// The "plus" replacement string.
        /// </summary>
        private string add;

        /// <summary>
        /// The "mal" replacement string.
        /// </summary>
        private string multiply;

        /// <summary>
        /// The "sinus" replacement string.
        /// </summary>
        private string sin;

        /// <summary>
        /// Threshold value for suppression area volumes.
        /// </summary>
        private double volumeThreshold;

        /// <summary>
        /// Default for the volume threshold, also used when the configuration holds no value.
        /// </summary>
        private const double DefaultVolumeThreshold = 0.000001;
        #endregion

        #region ctor/dtor

        /// <summary>
        /// Initializes a new instance of the <see cref="FormulaCreatorSettings"/> class.
        /// </summary>
        public FormulaCreatorSettings()
        {
            // Defaults are the literal strings shown here until ReadDefaults or a setter replaces
            // them. Only "Sin" is a usable symbol as it stands.
            this.half = "HalfFormulaSymbolPattern";
            this.third = "ThirdFormulaSymbolPattern";
            this.twoThird = "TwoThirdFormulaSymbolPattern";
            this.add = "AddFormulaSymbolPattern";
            this.multiply = "MultiplyFormulaSymbolPattern";
            this.sin = "Sin";

            this.volumeThreshold = DefaultVolumeThreshold;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FormulaCreatorSettings"/> class.
        /// </summary>
        /// <param name="source">Source <see cref="FormulaCreatorSettings"/> object.</param>
        public FormulaCreatorSettings(FormulaCreatorSettings source)
            : base(source)
        {
            // CopyValuesTo copies every field of this class. The base copies its own state.
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FormulaCreatorSettings"/> class
        /// as part of a serialization stream.
        /// </summary>
        /// <param name="info">Serialization information.</param>
        /// <param name="context">Serialization context.</param>
        protected FormulaCreatorSettings(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            // get property values:
            this.half = info.GetString("Half");
            // Every key must exist in the stream, or GetString and GetDouble throw. A new field
            // needs a matching entry in GetObjectData.
            this.third = info.GetString("Third");
            this.twoThird = info.GetString("TwoThird");
            this.add = info.GetString("Add");
            this.multiply = info.GetString("Multiply");
            this.sin = info.GetString("Sin");
            this.volumeThreshold = info.GetDouble("VolumeThreshold");

        }

        #endregion

        #region Properties

        /// <summary>
        /// The "halbe" replacement string.
        /// </summary>
        public string Half
        {
            get
            {
                return this.half;
            }

            set
            {
                this.half = value;
            }
        }
        
        /// <summary>
        /// The "drittele" replacement string.
        /// </summary>
        public string Third
        {
            get
            {
                return this.third;
            }

            set
            {
                this.third = value;
            }
        }

        /// <summary>
        /// The "2/3 drittel" replacement string.
        /// </summary>
        public string TwoThird
        {
            get
            {
                return this.twoThird;
            }

            set
            {
                this.twoThird = value;
            }
        }

        /// <summary>
        /// The "plus" replacement string.
        /// </summary>
        public string Add
        {
            get
            {
                return this.add;
            }

            set
            {
                this.add = value;
            }
        }

        /// <summary>
        /// The "mal" replacement string.
        /// </summary>
        public string Multiply
        {
            get
            {
                return this.multiply;
            }

            set
            {
                this.multiply = value;
            }
        }

        /// <summary>
        /// The "sinus" replacement string.
        /// </summary>
        public string Sin
        {
            get
            {
                return this.sin;
            }

            set
            {
                this.sin = value;
            }
        }
		
		/// <summary>
        /// Gets or sets the volume threshold value.
        /// </summary>
        public double VolumeThreshold
        {
            get
            {
                return this.volumeThreshold;
            }

            set
            {
                // No range check. A negative or zero value is stored as given.
                this.volumeThreshold = value;
            }
        }

        #endregion

        #region ICyDialogData Members

        /// <summary>
        /// Copies the values of this object to another <see cref="FormulaCreatorSettings"/> object.
        /// </summary>
        /// <param name="destination">Object to copy the values to.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            if (destination == this)
            {
                return;
            }

            // Any other CyDialogData type is ignored without an error.
            FormulaCreatorSettings dest = destination as FormulaCreatorSettings;

            if (dest == null)
            {
                return;
            }

            // Resolves to the private typed overload, not to this override, so there is no
            // recursion.
            this.CopyValuesTo(dest);
        }

        /// <summary>
        /// Called to retrieve the default values for dialog.
        /// </summary>
        /// <param name="eventArgs">ICyDialogDefaultsProvider Read defaults event arguments
        /// object containing information.</param>
        /// <returns>Read result.</returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;

            // A missing category leaves all values unchanged and reports false.
            if (category == null)
            {
                return false;
            }

            CyConfigOption option = category.Options["Half"];

            // A missing option or a null value keeps the current symbol. Any value that is not a
            // string throws InvalidCastException.
            if (option != null)
            {
                if (option.Value != null)
                {
                    this.half = (string)option.Value;
                }
            }

            option = category.Options["Third"];

            if (option != null)
            {
                if (option.Value != null)
                {
                    this.third = (string)option.Value;
                }
            }

            option = category.Options["TwoThird"];

            if (option != null)
            {
                if (option.Value != null)
                {
                    this.twoThird = (string)option.Value;
                }
            }

            option = category.Options["Add"];

            if (option != null)
            {
                if (option.Value != null)
                {
                    this.add = (string)option.Value;
                }
            }

            option = category.Options["Multiply"];

            if (option != null)
            {
                if (option.Value != null)
                {
                    this.multiply = (string)option.Value;
                }
            }

            option = category.Options["Sin"];

            if (option != null)
            {
                if (option.Value != null)
                {
                    this.sin = (string)option.Value;
                }
            }

            // Unlike the strings, the threshold falls back to the default when the option is
            // absent. Earlier values are not kept.
            this.volumeThreshold = category.GetValue<double>("VolumeThreshold", DefaultVolumeThreshold);

            // nothing more to do

            return true;
        }

        /// <summary>
        /// Called to write the specified default values for dialog.
        /// </summary>
        /// <param name="eventArgs">ICyDialogDefaultsProvider Write defaults event arguments
        /// object containing information.</param>
        /// <returns>Write result.</returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;

            if (category == null)
            {
                return false;
            }

            // The true argument presumably makes sure the option exists, so each value gets
            // written.
            CyConfigOption option = category.Options["Half", true];

            if (option != null)
            {
                option.Value = this.half;
            }

            option = category.Options["Third", true];

            if (option != null)
            {
                option.Value = this.third;
            }

            option = category.Options["TwoThird", true];

            if (option != null)
            {
                option.Value = this.twoThird;
            }

            option = category.Options["Add", true];

            if (option != null)
            {
                option.Value = this.add;
            }

            option = category.Options["Multiply", true];

            if (option != null)
            {
                option.Value = this.multiply;
            }

            option = category.Options["Sin", true];

            if (option != null)
            {
                option.Value = this.sin;
            }

            // The threshold is written through SetValue, to match GetValue in ReadDefaults.
            category.SetValue("VolumeThreshold", this.volumeThreshold);

            // The result reflects only whether the configuration was persisted. The values were
            // already set in memory.
            return category.Configuration.PersistChanges();
        }

        #endregion

        #region ICloneable Members

        /// <summary>
        /// Clones the object.
        /// </summary>
        /// <returns>A new <see cref="FormulaCreatorSettings"/> object.</returns>
        public override object Clone()
        {
            return new FormulaCreatorSettings(this);
        }

        #endregion

        #region ISerializable Members

        /// <summary>
        /// Get the object data for serialization.
        /// </summary>
        /// <param name="info">Serialization information.</param>
        /// <param name="context">Serialization context.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Base data is written first, to match the base(info, context) call in the
            // deserializing constructor.
            base.GetObjectData(info, context);

            // Add serialization data:
            info.AddValue("Half", this.half);
            info.AddValue("Third", this.third);
            info.AddValue("TwoThird", this.twoThird);
            info.AddValue("Add", this.add);
            info.AddValue("Multiply", this.multiply);
            info.AddValue("Sin", this.sin);
            // The keys must match the names read in the serialization constructor.
            info.AddValue("VolumeThreshold", this.volumeThreshold);
        }

        #endregion

        #region Methods

        /// <summary>
        /// Copies the values from this object to another <see cref="FormulaCreatorSettings"/> object.
        /// </summary>
        /// <param name="destination">Object to copy the values to.</param>
        private void CopyValuesTo(FormulaCreatorSettings destination)
        {
            // Strings are immutable, so copying references gives fully independent settings.
            destination.half = this.half;
            destination.third = this.third;
            destination.twoThird = this.twoThird;
            destination.add = this.add;
            destination.multiply = this.multiply;
            destination.sin = this.sin;
            destination.volumeThreshold = this.volumeThreshold;
        }
        #endregion
    }
}
