using System;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;

using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;


namespace Brivelin.CyCore.Graphics2D
{
	/// <summary>
	/// Contains properties for 2D objects (our of 2DRepository) that can be filled   (polygon, ellipsis, and rectangle).
	/// There are different 2D object types. The property type is assigned according to this type.
	/// The properties are assigned and edited with the property dialog.
	/// </summary>
	[Serializable]
	public class Filled2DProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Construction

		/// <summary>Creates the properties with the given type.</summary>
		///<param name="baseObjectType">Type of the corresponding base object.</param>
		///<param name="subType">Sub type of the base object.</param>
		public Filled2DProperties(Type baseObjectType, int subType) : base(baseObjectType, subType)
		{
			// Create
			this.filled2DType = Filled2DType.None;
			// The first constructor sets no fill style or hatch style, so the FillProperties
			// defaults apply.
			this.lineProps = new LineProperties();
			this.fillProps = new FillProperties();
		}

		///<summary>Creates the properties with the given type.</summary>
		///<param name="baseObjectType">Type of the corresponding base object.</param>
		///<param name="subType">Sub type of the base object.</param>
		///<param name="filled2DType">Filled2Dtype to define own class type.</param>
		public Filled2DProperties(Type baseObjectType, int subType, Filled2DType filled2DType) : base (baseObjectType, subType)
		{
			// Use
			this.filled2DType = filled2DType;

			// Create
			this.lineProps = new LineProperties();
			this.fillProps = new FillProperties();

			// Misc
			if (filled2DType == Filled2DType.Arc)
			{
				// Arc types start hatched and all other types start filled with the main color;
				// both get a backward diagonal hatch.
				this.fillProps.FillStyle = FillStyle.Hatch;
			}
			else
			{
				this.fillProps.FillStyle = FillStyle.Solid;
			}
			this.fillProps.HatchStyle = HatchStyle.BackwardDiagonal;
		}

        ///<summary>Creates the properties with the given type and default values.</summary>
        ///<param name="baseObjectType">Type of the corresponding base object.</param>
        ///<param name="subType">Sub type of the base object.</param>
        ///<param name="filled2DType">Filled2Dtype to define own class type.</param>
        ///<param name="defaultLineProps">Default values for line properties.</param>
        ///<param name="defaultFillProps">Default values for fill properties.</param>
        public Filled2DProperties(
            Type baseObjectType, 
            int subType, 
            Filled2DType filled2DType, 
            LineProperties defaultLineProps, 
            FillProperties defaultFillProps) 
            : this(baseObjectType, subType, filled2DType)
        {
            // Given defaults replace the per-type styles set by the chained constructor; a null
            // default keeps those styles.
            if (this.lineProps != null)
            {
                if (defaultLineProps != null)
                {
                    this.lineProps.CopyValuesFrom(defaultLineProps);
                }
            }
            if (this.fillProps != null)
            {
                if (defaultFillProps != null)
                {
                    this.fillProps.CopyValuesFrom(defaultFillProps);
                }
            }
        }

		#endregion
		
		#region Copy-Construction

		///<summary>Copy constructor. Copies the source values. The new created instance is independent of the old instance.</summary>
		///<param name="source">Source object.</param>
		public Filled2DProperties(Filled2DProperties source) : base(source)
		{
			// !!! Dont forget to add the derived data fields copy code to the other known Filled2DProperties related
			//     CopyTo() method in this class. !!!

			// Check param
			if(source == null)
			{
                // The base copy constructor has already run with source before this check.
                throw new BaseArgumentNullException("source", "Filled2DProperties.Filled2DProperties(Filled2DProperties source)");
			}

			// These must be new created because shallow copy is not allowed
			this.lineProps = new LineProperties();
			// New instances are created here so the copy never shares line or fill properties with
			// source; CopyTo then fills them value by value.
			this.fillProps = new FillProperties();

			// We have to call former created CopyTo() routine here to avoid code duplication. Note: Must be a private
			// method to avoid virtual method call within the constructor. Furthermore, there is no other way
			// to avoid the new statements above.
			source.CopyTo(this);
		}
		#endregion

		#region Deserialization...

		///<summary>Constructor, used for instance creation on deserialization.</summary>
		protected Filled2DProperties( SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// !!!! Important: Call base and keep order. Do not CheckFileVersion() here.

			this.filled2DType = (Filled2DType) info.GetValue("Filled2DType", typeof(Filled2DType));
			// Key names and their order must match GetObjectData.
			this.lineProps = (LineProperties) info.GetValue("LineProps", typeof(LineProperties));
			this.fillProps = (FillProperties) info.GetValue("FillProps", typeof(FillProperties));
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

            // Copying to itself returns at once, so nothing is read from an object being written.
            if (destination == this)
            {
                // Copy not needed, copy to self stated.
                return;
            }
            Filled2DProperties destProps = destination as Filled2DProperties;
            if (destProps == null)
            {
                // The target must be a Filled2DProperties or a subclass; any other dialog data is
                // rejected.
                throw new BaseArgumentException(ResourceHelper.GetString("strIllegalArgument"));
            }

            // Copy members here.
            this.CopyTo(destProps);
        }

        #endregion

        #region ICyDialogPageProvider Implementation

        /// <summary>
        /// Add dialog pages to the dialog this provider is connected to.
        /// </summary>
        /// <param name="args">Additional arguemnts if necessary.
        /// Here get CyDialogPageCollection to add pages to.</param>
        /// <returns><c>true</c> if pages were added.</returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // We need to fire the corresponding events
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
            this.FireAddingDialogPages(eventArgs);
            this.FireAddedDialogPages(eventArgs);

            return true;
        }

        #endregion

        #region ICyDialogDefaultsProvider Members

        public virtual bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Without a config category nothing is read and false is returned; the caller's
            // eventArgs must not be null.
            if (eventArgs.ConfigCategory == null)
            {
                return false;
            }

            // Get the defaults from members
            lineProps.ReadDefaults(eventArgs);

            // Line defaults are read before fill defaults, each from the same event args.
            fillProps.ReadDefaults(eventArgs);

            return true;
        }

        public virtual bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory cfgCat = eventArgs.ConfigCategory;
            if (cfgCat == null)
            {
                return false;
            }

            // Write the defaults here
            lineProps.WriteDefaults(eventArgs);

            fillProps.WriteDefaults(eventArgs);

            // The result tells whether the configuration was saved, not whether the values were
            // written.
            return  cfgCat.Configuration.PersistChanges();
        }

        #endregion

        #region Specific methods

        /// <summary>
        /// Copy values helper method of CopyValuesTo() method added here to allow CopyValuesTo()
        /// implementation of inherited classes which recall this method at start of method.
        /// </summary>
        /// <param name="destination">Copy destination. Must not be null.</param>
        private void CopyTo(Filled2DProperties destination)
        {
            // Line and fill values are copied into the target's existing instances, so the target
            // never shares them with this object.
            destination.filled2DType = this.filled2DType;
            this.lineProps.CopyValuesTo(destination.lineProps);
            this.fillProps.CopyValuesTo(destination.fillProps);

            // Width, height, angle and withScaling are copied here but not written by
            // GetObjectData, so they survive Clone and CopyValuesTo but not serialization.
            destination.height = this.height;
            destination.width = this.width;
            destination.angle = this.angle;
            destination.withScaling = this.withScaling;
        }

        #endregion

		#region IComparable Overrides

		///<summary>Creates a copy of the data.</summary>
		public override object Clone()
		{
            // Don't use CopyValuesTo() here!!!
            // Direct copy construction is much faster.
		    return new Filled2DProperties(this);
		}

		///<summary>Fills the serialization info container with class members values for serialization.</summary>
		///<param name="info">Info.</param>
		///<param name="context">Context.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// !!!! Important: Call base and keep order.

			base.GetObjectData(info, context);

			// Key names and order must match the deserialization constructor.
			info.AddValue("Filled2DType", this.filled2DType);
			info.AddValue("LineProps", this.lineProps);
			info.AddValue("FillProps", this.fillProps);
		}
		#endregion

		#region Properties...

		///<summary>Gets/sets the filled2D type.</summary>
		public Filled2DType Filled2DType
		{
			get
			{
				return this.filled2DType;
			}
			set
			{
				this.filled2DType = value;
			}
		}

		///<summary>Gets/sets the line properties.
		/// Use getter to access existing line properties, use setter to change line properties.</summary>
        [AssignableProperty(typeof(ResourceHelper), "strLineProperties", AssignablePropertyType.LookAndFeel)]
		public LineProperties LineProps
		{
			get
			{
				return this.lineProps;
			}
			set
			{
				// The setter stores the reference given, so the instance is shared with the
				// caller; a null here breaks CopyTo and the defaults methods.
				this.lineProps = value;
			}
		}

		///<summary>Gets/sets the fill properties.
		/// Use getter to access existing fill properties, use setter to change fill properties.</summary>
        [AssignableProperty(typeof(ResourceHelper), "strFillProperties", AssignablePropertyType.LookAndFeel)]
		public FillProperties FillProps
		{
			get
			{
				return this.fillProps;
			}
			set
			{
				this.fillProps = value;
			}
		}

		///<summary>Gets/sets width of the symbol.</summary>
        [AssignableProperty(typeof(ResourceHelper), "strWidth", AssignablePropertyType.Normal)]
		public double Width
		{
			get
			{
				return this.width;
			}
			set
			{
				this.width = value;
			}
		}

		///<summary>Gets/sets height of the symbol.</summary>
        [AssignableProperty(typeof(ResourceHelper), "strHeight", AssignablePropertyType.Normal)]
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

		///<summary>Gets/sets the angle of the symbol.</summary>
        [AssignableProperty(typeof(ResourceHelper), "strAngle", AssignablePropertyType.Normal)]
		public double Angle
		{
			get
			{
				return this.angle;
			}
			set
			{
				this.angle = value;
			}
		}

		///<summary>Gets/sets whether the image keep's it's aspect ratio.</summary>
		public bool WithScaling
		{
			get
			{
				return this.withScaling;
			}
			set
			{
				this.withScaling = value;
			}
		}
		#endregion Properties...

		#region Data
		private Filled2DType filled2DType;			// Type of the filled 2D element

		// Shared fill and line specific properties
		private LineProperties lineProps;
		private FillProperties fillProps;

		// Specific members for symbols
		private double width;
		private double height;
		private double angle;
		/// <summary>
		/// This is the only field with a start value; width, height and angle start at 0.
		/// </summary>
		private bool withScaling = true;
		#endregion Data...
	}
}
