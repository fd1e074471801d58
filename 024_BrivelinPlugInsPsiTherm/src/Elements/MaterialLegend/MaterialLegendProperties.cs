/*
 * Holds the layout sizes of a material legend: column header size, text size, material column
 * width, lambda column width and overall height, each with a default. Values pass between
 * instances through the cloning constructor and CopyValuesTo, and both end in CopyPropertiesTo.
 * They persist through GetObjectData and the serialization constructor under matching key names.
 * ReadDefaults and WriteDefaults exchange four of the values with a configuration category and
 * leave height out.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PlugIns.PsiTherm.Utils;


namespace Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend
{
    [Serializable]
    public class MaterialLegendProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        #region Fields
        /// <summary>
        /// These defaults apply until deserialization, configuration defaults or a copy overwrite
        /// them.
        /// </summary>
        private double columnHeaderSize = 0.08;
        private double textSize = 0.05;
        private double materialColumnWidth = 1.2;
        private double lambdaColWidth = 0.4;
        /// <summary>
        /// Height is the one field the configuration defaults neither read nor write, so it changes
        /// only through its setter, serialization or copying.
        /// </summary>
        private double height = 0.08;
        #endregion

        #region (Con-, De-)Structors

        public MaterialLegendProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
      }
        /// <summary>
        /// Constructor for cloning.
        /// </summary>
        /// <param name="source">The Materiallegend from whom we're taking the properties.</param>
        public MaterialLegendProperties(MaterialLegendProperties source)
            : base(source)
        {
            // The base constructor copies the inherited state first, and this line then adds the
            // five legend fields from source.
            source.CopyPropertiesTo(this);
        }

        /// <summary>
        /// Constructor for serialization.
        /// </summary>
        /// <param name="info">The SerializationInfo.</param>
        /// <param name="context">The StreamingContext.</param>
        protected MaterialLegendProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Keys are read in a fixed order, and a missing key throws at the first gap. The
            // exception is logged and swallowed, so fields read before it keep their stored values
            // and the rest keep their defaults. For example, data without "height" restores the
            // first four fields and leaves height at 0.08.
            try
            {
                this.textSize = (double)info.GetValue("textSize", typeof(double));
                this.columnHeaderSize = (double)info.GetValue("columnHeaderSize", typeof(double));
                this.materialColumnWidth = (double)info.GetValue("materialColumnWidth", typeof(double));
                this.lambdaColWidth = (double)info.GetValue("lambdaColWidth", typeof(double));
                this.height = (double)info.GetValue("height", typeof(double));
}
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Output);
            }
        }
        #endregion

        #region Properties

        public double ColumnHeaderSize
        {
            get { return this.columnHeaderSize; }
            set { this.columnHeaderSize = value; }
        }

        public double TextSize
        {
            get { return this.textSize; }
            set { this.textSize = value; }
        }

        public double MaterialColumnWidth
        {
            get { return this.materialColumnWidth; }
            set { this.materialColumnWidth = value; }
        }
        public double LambdaColWidth
        {
            get { return this.lambdaColWidth; }
            set { this.lambdaColWidth = value; }
        }
        public double Height
        {
            get { return this.height; }
            set { this.height = value; }
        }
        #endregion

        #region ISerializable members

        /// <summary>
        /// Base data is written first, then the five fields under the same keys the serialization
        /// constructor reads. Renaming a key on one side only loses that value on load.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            info.AddValue("textSize", this.textSize);
            info.AddValue("columnHeaderSize", this.columnHeaderSize);
            info.AddValue("materialColumnWidth", this.materialColumnWidth);
            info.AddValue("lambdaColWidth", this.lambdaColWidth);
            info.AddValue("height", this.height);
        }
        #endregion
        #region ICloneable members

        /// <summary>
        /// The new instance comes from the copy constructor, so it carries the base state plus all
        /// five legend fields.
        /// </summary>
        public override object Clone()
        {
            return new MaterialLegendProperties(this);
        }
        #endregion
        /// <summary>
        /// Copies all five fields, height included; cloning and CopyValuesTo both depend on it for
        /// complete copies.
        /// </summary>
        private void CopyPropertiesTo(MaterialLegendProperties destination)
        {
            destination.height = this.height;
            destination.textSize = this.textSize;
            destination.columnHeaderSize = this.columnHeaderSize;
            destination.materialColumnWidth = this.materialColumnWidth;
            destination.lambdaColWidth = this.lambdaColWidth;
        }

        /// <summary>
        /// Copies the values of this instance to the destination.
        /// </summary>
        /// <param name="destination">The destination for the values storage.</param>
        public override void CopyValuesTo(Brivelin.CyGUI.Base.CyDialogData destination)
        {
            // Checks run in this order: null throws, the same instance returns with nothing to do,
            // and a destination of another type throws. A rejected call therefore leaves the
            // destination unchanged.
            if (destination == null)
            {
                throw new BaseArgumentNullException(GUIMessages.MESSAGE_SINGLE_VALUE_DESTINATION);
            }

            if (destination == this)
            {
                return; //has been already copied.
            }

            // A destination of a different type yields null and is rejected by the null check.
            MaterialLegendProperties destSp = destination as MaterialLegendProperties;
            if (destSp == null)
            {
                throw new BaseArgumentException(GUIMessages.MESSAGE_CANT_CAST_TO, GUIMessages.MESSAGE_SINGLE_VALUE_DESTINATION);
            }

            base.CopyValuesTo(destination);

            this.CopyPropertiesTo(destSp);
        }
        /// <summary>
        /// Called after deserialisation, dynamic objects don't get reconstructed in serialisation.
        /// Rebuilds dynamic objects and references.
        /// </summary>
        public override void OnReconstructReferences()
        {
            // Only the base class's reconstruction runs; any exception from it is logged and not
            // passed on.
            try
            {
                base.OnReconstructReferences();


            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Output);
            }
        }
        #region ICyDialogPageProvider Members

        /// <summary>
        /// Both events receive the same argument object, adding before added; the method adds
        /// nothing itself and always returns true.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);
            base.FireAddingDialogPages(e);

            base.FireAddedDialogPages(e);
            return true;
        }

        #endregion

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// Reads text size, column header size, material column width and lambda column width from
        /// the category into the fields by reference. Returns false when the category is null or
        /// when anything throws, including a null eventArgs, and logs the exception.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                bool result = false;
                CyConfigCategory cat = eventArgs.ConfigCategory;
                if (cat != null)
                {
                    PsiThermUtils.GetConfigValueDouble(cat, "textSize", ref this.textSize);
                    PsiThermUtils.GetConfigValueDouble(cat, "columnHeaderSize", ref this.columnHeaderSize);
                    PsiThermUtils.GetConfigValueDouble(cat, "materialColumnWidth", ref this.materialColumnWidth);
                    PsiThermUtils.GetConfigValueDouble(cat, "lambdaColWidth", ref this.lambdaColWidth);
                    result = true;
                }
                return result;
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Output);
                return false;
            }
       }

        /// <summary>
        /// Writes the same four values under the keys that ReadDefaults uses, so values written
        /// here come back on the next read. Returns false for a null category or any exception.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory cat = eventArgs.ConfigCategory;
                if (cat != null)
                {
                    PsiThermUtils.SetConfigValueDouble(cat, "textSize", this.textSize);
                    PsiThermUtils.SetConfigValueDouble(cat, "columnHeaderSize", this.columnHeaderSize);
                    PsiThermUtils.SetConfigValueDouble(cat, "materialColumnWidth", this.materialColumnWidth);
                    PsiThermUtils.SetConfigValueDouble(cat, "lambdaColWidth", this.lambdaColWidth);
                    return true;
                }
                return false;
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Output);
                return false;
            }
        }

        /// <summary>
        /// Assigns newVal only when the option is found and already holds a non-null value;
        /// otherwise nothing changes.
        /// </summary>
        private static void SetConfigValueDouble(CyConfigCategory cat, string option, double newVal)
        {
            CyConfigOption configOption = cat.Options[option, true];

            if (configOption != null)
            {
                if (configOption.Value != null)
                {
                    configOption.Value = newVal;
                }
            }
        }

        /// <summary>
        /// Leaves refVal as it was when the option is missing or its value is null. The cast throws
        /// if the stored value is not a boxed double.
        /// </summary>
        private static void GetConfigValueDouble(CyConfigCategory cat, string option, ref double refVal)
        {
            CyConfigOption configOption = cat.Options[option, false];
            if (configOption != null)
            {
                if (configOption.Value != null)
                {
                    refVal = (double)configOption.Value;
                }
            }
        }
        #endregion

        #region Methods
        #endregion
    }
}
