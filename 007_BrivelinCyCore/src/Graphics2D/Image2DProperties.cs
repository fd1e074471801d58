using System;
using System.Text;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.V2D;

using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

namespace Brivelin.CyCore.Graphics2D
{
    /// <summary>
    /// The <see cref="Image2DProperties"/> class encapsulates specific properties of 2D-Images.
    /// </summary>
    [Serializable]
    public class Image2DProperties : Filled2DProperties
    {
        #region Construction

        /// <summary>Creates the properties with the given type.</summary>
        ///<param name="baseObjectType">Type of the corresponding base object.</param>
        ///<param name="subType">Sub type of the base object.</param>
        public Image2DProperties(Type baseObjectType, int subType) : base(baseObjectType, subType)
        {
            // Data version 1 means the aspect-ratio fields are stored; the deserialization
            // constructor reads them only for version 1 or higher.
            this.DataVersion = 1;

            FillProperties fp = this.FillProps;
            if (fp != null)
            {
                // Images use the second color for fill, overriding the style set by the base
                // constructor.
                fp.FillStyle = FillStyle.SecondColor;
            }
            this.adjustment = BaseImage.Adjustment.ImageToRect;
            this.keepAspectRatio = false;
            this.keepWidth = true;
        }

        ///<summary>Creates the properties with the given type.</summary>
        ///<param name="baseObjectType">Type of the corresponding base object.</param>
        ///<param name="subType">Sub type of the base object.</param>
        ///<param name="fillType">Fill2D type to define own class type.</param>
        public Image2DProperties(Type baseObjectType, int subType, Filled2DType fillType)
            : base(baseObjectType, subType, fillType)
        {
            this.DataVersion = 1;

            FillProperties fp = this.FillProps;
            if (fp != null)
            {
                fp.FillStyle = FillStyle.SecondColor;
            }
            this.adjustment = BaseImage.Adjustment.ImageToRect;
            this.keepAspectRatio = false;
            this.keepWidth = true;
        }

        #endregion

        #region Copy-Construction

        ///<summary>Copy constructor. Copies the source values. The new created instance is independent of the old instance.</summary>
		///<param name="source">Source object.</param>
        public Image2DProperties(Image2DProperties source) : base(source)
		{
            this.adjustment = source.adjustment;
            this.keepAspectRatio = source.keepAspectRatio;
            this.keepWidth = source.keepWidth;
		}

        #endregion

        #region Deserialization...

        ///<summary>Constructor, used for instance creation on deserialization.</summary>
        protected Image2DProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // !!!! Important: Call base and keep order. Do not CheckFileVersion() here.

            this.adjustment = (BaseImage.Adjustment)info.GetValue("Adjustment", typeof(BaseImage.Adjustment));
            // Older data without version 1 keeps keepAspectRatio and keepWidth at false.
            if (this.DataVersion >= 1)
            {
                this.keepAspectRatio = info.GetBoolean("KeepAspectRatio");
                this.keepWidth = info.GetBoolean("KeepWidth");
            }
        }

        #endregion

        #region IValueCopy Members

        /// <summary>Copies this values to destination.</summary>
        /// <param name="destination">Copy destination. Must not be null.</param>
        /// <exception cref="BaseArgumentNullException">If destination is null.</exception>
        /// <exception cref="BaseArgumentException">If destination type is not of property or of a valid derived type.</exception>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            if (destination == this)
            {
                // Copy not needed, copy to self stated.
                return;
            }
            Image2DProperties destProps = destination as Image2DProperties;
            // Checked with is, so destProps is not null below.
            if (!(destination is Image2DProperties))
            {
                throw new BaseArgumentException(ResourceHelper.GetString("strIllegalArgument"));
            }

            // Copy members here.
            base.CopyValuesTo(destination);
            destProps.adjustment = this.adjustment;
            destProps.keepAspectRatio = this.keepAspectRatio;
            destProps.keepWidth = this.keepWidth;
        }
        #endregion

        #region ICyDialogDefaultsProvider Members

        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Get access to config category
            CyConfigCategory cfgCat = eventArgs.ConfigCategory;
            if (cfgCat == null)
            {
                return false;
            }

            // Call base first
            bool bRes = base.ReadDefaults(eventArgs);

            CyConfigOption option = cfgCat.Options["Adjustment"];
            if (option != null)
            {
                if (option.Value != null)
                {
                    // The stored value is cast straight to the adjustment enum; an option without
                    // a value keeps the current adjustment.
                    adjustment = (BaseImage.Adjustment)option.Value;
                }
            }

            // Returns true even if the base read failed; only a missing category gives false.
            return true;
        }

        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory cfgCat = eventArgs.ConfigCategory;
            if (cfgCat == null)
            {
                return false;
            }

            // Write the defaults here
            base.WriteDefaults(eventArgs);

            // The true argument makes the Adjustment option available even when it was not stored
            // before.
            CyConfigOption option = cfgCat.Options["Adjustment", true];
            if (option != null)
            {
                option.Value = adjustment;
            }

            // The base also persists, so the configuration is saved twice; the result here is from
            // the second save.
            return cfgCat.Configuration.PersistChanges();
        }

        #endregion

        #region IComparable Overrides

		///<summary>Creates a copy of the data.</summary>
		public override object Clone()
		{
            // Don't use CopyValuesTo() here!!!
            // Direct copy construction is much faster.
		    return new Image2DProperties(this);
		}

		///<summary>Fills the serialization info container with class members values for serialization.</summary>
		///<param name="info">Info.</param>
		///<param name="context">Context.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// !!!! Important: Call base and keep order.
            this.DataVersion = 1;
			// DataVersion is set to 1 before the base writes, so every saved image carries the
			// aspect-ratio keys.
			base.GetObjectData(info, context);

			info.AddValue("Adjustment", this.adjustment);
            info.AddValue("KeepAspectRatio", this.keepAspectRatio);
            info.AddValue("KeepWidth", this.keepWidth);
		}

		#endregion

        #region Properties

        /// <summary>
        /// Adjustment for the 2d image
        /// </summary>
        public BaseImage.Adjustment Adjustment
        {
            get
            {
                return this.adjustment;
            }
            set
            {
                this.adjustment = value;
            }
        }

        /// <summary>
        /// Boolean value that determines if the original aspect ratio of the image should be preserved.
        /// If yes the image is always adjusted with respect to its smaller side.
        /// This method also ensures that a user defined image stretch does no change the aspect ratio.
        /// </summary>
        public bool KeepAspectRatio
        {
            get
            {
                return this.keepAspectRatio;
            }
            set
            {
                this.keepAspectRatio = value;
            }
        }

        /// <summary>
        /// If set true the image is scaled to fit the height of the surrounding rectangle
        /// and scaling in x-direction is done with respect to keep the aspect ratio.
        /// </summary>
        public bool KeepWidth
        {
            get
            {
                return this.keepWidth;
            }
            set
            {
                this.keepWidth = value;
            }
        }

        #endregion

        #region Data

        /// <summary>
        /// Adjustment.
        /// </summary>
        private BaseImage.Adjustment adjustment;

        /// <summary>
        /// Boolean value to record if aspect ratio of image should be preserved.
        /// </summary>
        private bool keepAspectRatio;

        /// <summary>
        /// Boolean value that show if scaling occurs in direction of the
        /// image's x- or y-direction.
        /// Only relevant if keepAspectRatio is set to <c>true</c>.
        /// </summary>
        private bool keepWidth;

        #endregion
    }
}
