/*
 * Holds the layout values of a boundary legend as eight doubles, each with a built-in default: a
 * column header size, a text size, five column widths and a height. These values move through
 * several paths that list the same fields. The serialization constructor and GetObjectData match
 * them by string key, and CopyTo backs the copy constructor, Clone and CopyValuesTo. ReadDefaults
 * and WriteDefaults exchange all of them except height with a configuration category through
 * PsiThermUtils. AddDialogPages only fires the adding and added events, and errors in
 * deserialization, reconstruction and defaults handling are logged rather than rethrown.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Elements;
using Brivelin.PlugIns.PsiTherm.Utils;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend
{
    /// <summary>
    /// The Serializable attribute together with the ISerializable constructor and GetObjectData
    /// makes every field travel under an explicit key instead of by field layout.
    /// </summary>
    [Serializable]
    public class BoundaryLegendProperties : AECProperties, ICloneable, ISerializable, Brivelin.CyGUI.Base.ICyDialogPageProvider, Brivelin.CyGUI.Base.ICyDialogDefaultsProvider
    {
        #region Constructors

        /// <summary>
        /// Only the base is set up here, so all eight values keep their field initializer defaults,
        /// for example textSize 0.05 and boundaryColumnWidth 0.7.
        /// </summary>
        public BoundaryLegendProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
        }

        /// <summary>
        /// The base copy runs first, then CopyTo overwrites the eight legend values. All of them
        /// are doubles, so the new object shares no state with source.
        /// </summary>
        public BoundaryLegendProperties(BoundaryLegendProperties source)
            : base(source)
        {
            source.CopyTo(this);
        }
        #endregion

        #region Serialization
        /// <summary>
        /// Field initializers run before this body, so each value starts at its default before the
        /// stored value is read.
        /// </summary>
        protected BoundaryLegendProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // The reads run in order, so if one key is missing GetValue throws there. Values read
            // before it are kept, the rest stay at their defaults, and the error is only logged.
            try
            {
                this.textSize = (double)info.GetValue("textSize", typeof(double));
                this.columnHeaderSize = (double)info.GetValue("columnHeaderSize", typeof(double));
                this.boundaryColumnWidth = (double)info.GetValue("boundaryColumnWidth", typeof(double));
                this.heatFlowWidth = (double)info.GetValue("heatFlowWidth", typeof(double));
                this.heatResistanceWidth = (double)info.GetValue("heatResistanceWidth", typeof(double));
                this.numberWidth = (double)info.GetValue("numberWidth", typeof(double));
                this.temperatureWidth = (double)info.GetValue("temperatureWidth", typeof(double));
                this.height = (double)info.GetValue("height", typeof(double));
            }
            catch (Exception eX)
            {
                Logging.Log(this, eX.StackTrace, Brivelin.PrilaZo.LoggingType.ERROR);
            }
        }
        #endregion

        /// <summary>
        /// This and the other backing fields are passed by ref in ReadDefaults, so they have to
        /// stay fields and cannot become auto-properties.
        /// </summary>
        private double columnHeaderSize = 0.06;
        public double ColumnHeaderSize
        {
            get
            {
                return this.columnHeaderSize;
            }
            set
            {
                this.columnHeaderSize = value;
            }
        }


        private double textSize = 0.05;
        public double TextSize
        {
            get
            {
                return this.textSize;
            }
            set
            {
                this.textSize = value;
            }
        }


        private double numberWidth = 0.1;
        public double NumberWidth
        {
            get
            {
                return this.numberWidth;
            }
            set
            {
                this.numberWidth = value;
            }
        }


        private double heatFlowWidth = 0.2;
        public double HeatFlowWidth
        {
            get
            {
                return this.heatFlowWidth;
            }
            set
            {
                this.heatFlowWidth = value;
            }
        }


        private double temperatureWidth = 0.18;
        public double TemperatureWidth
        {
            get
            {
                return this.temperatureWidth;
            }
            set
            {
                this.temperatureWidth = value;
            }
        }


        private double heatResistanceWidth = 0.4;
        public double HeatResistanceWidth
        {
            get
            {
                return this.heatResistanceWidth;
            }
            set
            {
                this.heatResistanceWidth = value;
            }
        }


        private double boundaryColumnWidth = 0.7;
        public double BoundaryColumnWidth
        {
            get
            {
                return this.boundaryColumnWidth;
            }
            set
            {
                this.boundaryColumnWidth = value;
            }
        }


        /// <summary>
        /// Height is serialized and copied like the other values, but ReadDefaults and
        /// WriteDefaults leave it out, so stored defaults never change it.
        /// </summary>
        private double height = 0.08;
        public double Height
        {
            get
            {
                return this.height;
            }
            set
            {
                this.height = value;
            }
        }


        #region Serialization
        /// <summary>
        /// Each key written here must match a key read in the deserialization constructor; a
        /// renamed key makes later loading fall back to defaults from that field onward.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            info.AddValue("textSize", this.textSize);
            info.AddValue("columnHeaderSize", this.columnHeaderSize);

            info.AddValue("boundaryColumnWidth", this.boundaryColumnWidth);
            info.AddValue("heatFlowWidth", this.heatFlowWidth);
            info.AddValue("heatResistanceWidth", this.heatResistanceWidth);
            info.AddValue("numberWidth", this.numberWidth);
            info.AddValue("temperatureWidth", this.temperatureWidth);
            info.AddValue("height", this.height);
        }
        #endregion

        #region ICloneable Member
        /// <summary>
        /// Clone builds its copy through the copy constructor, so it picks up whatever that
        /// constructor and CopyTo copy.
        /// </summary>
        public override Object Clone()
        {
            return new BoundaryLegendProperties(this);
        }

        /// <summary>
        /// Every one of the eight fields is assigned directly, so this method must be extended
        /// whenever a field is added.
        /// </summary>
        private void CopyTo(BoundaryLegendProperties target)
        {
            target.height = this.height;
            target.textSize = this.textSize;
            target.columnHeaderSize = this.columnHeaderSize;

            target.boundaryColumnWidth = this.boundaryColumnWidth;
            target.numberWidth = this.numberWidth;
            target.heatFlowWidth = this.heatFlowWidth;
            target.heatResistanceWidth = this.heatResistanceWidth;
            target.temperatureWidth = this.temperatureWidth;
        }
        #endregion        

        #region CyDialogData Members
        /// <summary> Copies all values (which are returned by <c>GetPropertyNames()</c>) from <c>this</c> <see cref="CyDialogData"/> instance to 
        /// <c>destination</c> <see cref="CyDialogData"/> instance.<br></br>
        /// Throws a <see cref="BaseArgumentNullException"/> if <c>destination</c> is <c>null</c><br></br>
        /// Throws a <see cref="BaseArgumentException"/> if <c>destination</c> is not of the expected type.<br></br></summary>        
        /// <param name='destination'>Destination data</param> 

        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null) throw new BaseArgumentNullException("destination");
            // Copying onto itself is a no-op and returns before the base copy runs.
            if (destination == this) return;
            
            BoundaryLegendProperties d = destination as BoundaryLegendProperties;
            // A destination of any other CyDialogData type is rejected before anything is changed
            // on it.
            if (d == null) throw new BaseArgumentException("This element type.", "destination");

            // Base values are copied first and then the legend values, so a failure in the base
            // copy leaves the legend fields of the destination untouched.
            base.CopyValuesTo(destination);
            
            this.CopyTo(d);
        }
        #endregion

        #region CyPropertiesData Members
        /// <summary>
        /// An exception from the base reconstruction is logged and swallowed, so callers never see
        /// it fail.
        /// </summary>
        public override void OnReconstructReferences()
        {
            try
            {
                base.OnReconstructReferences();
            }
            catch (Exception eX)
            {
                Logging.Log(this, eX.StackTrace, Brivelin.PrilaZo.LoggingType.ERROR);
            }
        }
        #endregion

        #region ICyDialogPageProvider Members

        /// <summary>
        /// This method creates no page itself; any pages come from handlers of the two events,
        /// which receive the same args object. It returns true whatever the handlers do.
        /// </summary>
        public bool AddDialogPages(Brivelin.CyGUI.Base.CyDialogPageArgs args)
        {
            Brivelin.CyGUI.Base.AddDialogPagesEventArgs eventArgs = new Brivelin.CyGUI.Base.AddDialogPagesEventArgs(args);
            this.FireAddingDialogPages(eventArgs);
            this.FireAddedDialogPages(eventArgs);
            return true;
        }

        #endregion
        
        #region ICyDialogDefaultsProvider Members
        /// <summary>
        /// A non-null category returns true even when individual keys are absent, because success
        /// does not depend on what each GetConfigValueDouble call finds. If a call throws partway,
        /// fields already read keep their new values and false is returned.
        /// </summary>
        public bool ReadDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                Boolean defaultsRead = false;
                CyConfigCategory tempConfigCategory = eventArgs.ConfigCategory;
                if (tempConfigCategory != null)
                {
                    // Each field is passed by ref, so the helper can write the configured value
                    // into the field in place.
                    PsiThermUtils.GetConfigValueDouble(tempConfigCategory, "columnHeaderSize", ref this.columnHeaderSize);
                    PsiThermUtils.GetConfigValueDouble(tempConfigCategory, "textSize", ref this.textSize);

                    PsiThermUtils.GetConfigValueDouble(tempConfigCategory, "boundaryColumnWidth", ref this.boundaryColumnWidth);
                    PsiThermUtils.GetConfigValueDouble(tempConfigCategory, "heatFlowWidth", ref this.heatFlowWidth);
                    PsiThermUtils.GetConfigValueDouble(tempConfigCategory, "heatResistanceWidth", ref this.heatResistanceWidth);
                    PsiThermUtils.GetConfigValueDouble(tempConfigCategory, "numberWidth", ref this.numberWidth);
                    PsiThermUtils.GetConfigValueDouble(tempConfigCategory, "temperatureWidth", ref this.temperatureWidth);
                    defaultsRead = true;
                }
                return defaultsRead;
            }
            catch (Exception eX)
            {
                Logging.Log(this, eX.StackTrace, LoggingType.ERROR);
                return false;
            }
        }

        /// <summary>
        /// Returns true only when a category exists and all seven writes finish; a null category
        /// writes nothing and returns false.
        /// </summary>
        public bool WriteDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory tempConfigCategory = eventArgs.ConfigCategory;
                if (tempConfigCategory != null)
                {
                    PsiThermUtils.SetConfigValueDouble(tempConfigCategory, "columnHeaderSize", this.columnHeaderSize);
                    PsiThermUtils.SetConfigValueDouble(tempConfigCategory, "textSize", this.textSize);

                    PsiThermUtils.SetConfigValueDouble(tempConfigCategory, "boundaryColumnWidth", this.boundaryColumnWidth);
                    PsiThermUtils.SetConfigValueDouble(tempConfigCategory, "heatFlowWidth", this.heatFlowWidth);
                    PsiThermUtils.SetConfigValueDouble(tempConfigCategory, "heatResistanceWidth", this.heatResistanceWidth);
                    PsiThermUtils.SetConfigValueDouble(tempConfigCategory, "numberWidth", this.numberWidth);
                    PsiThermUtils.SetConfigValueDouble(tempConfigCategory, "temperatureWidth", this.temperatureWidth);
                    return true;
                }
                return false;
            }
            catch (Exception eX)
            {
                Logging.Log(this, eX.StackTrace, LoggingType.ERROR);
                return false;
            }
        }
        #endregion
    }
}
