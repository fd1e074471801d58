using System;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyCatalog;
namespace Brivelin.CyAEC.Elements.Openings
{
	// ------------------------------------------------------------
	/// <summary>
	/// Properties class of BaseHole.
	/// </summary>
	[Serializable]
	public class BaseHoleProperties : BaseProperties,
		ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		// ------------------------------------------------------------
		#region Static Fields and Enumerations

		public enum ContourType
		{
			/// <summary>
			/// These values are saved to the defaults as ints, so they must stay stable.
			/// </summary>
			Rect		= 0,
			Circle		= 1,
			Polygon		= 2
		}

		#endregion // Static Fields and Enumerations

		// ------------------------------------------------------------
		#region Member Variables
		// ------------------------------------------------------------

		private HoleType holeType;
		private ContourType contourType;
		private double width						= 1.0;
		private double height						= 1.0;
		private double parapetHeight				= 1.0;

		#endregion	// Member Variables

		// ------------------------------------------------------------
		#region Constructor / Destructor
		// ------------------------------------------------------------

		public BaseHoleProperties(HoleType holeType)
			: base(typeof(BaseHole), (int)holeType)
		{
			// The same value is also passed to the base constructor as the subtype. Changing
			// HoleType later through the setter does not update that subtype.
			this.holeType		= holeType;
			this.contourType	= ContourType.Rect;
		}

		public BaseHoleProperties(BaseHoleProperties source)
			: base(source)
		{
			if (source == null) throw new BaseArgumentNullException(
				"source", "BaseHoleProperties.BaseHoleProperties");

			// Copies only the fields declared here. Base state comes from base(source).
			source.CopyValuesTo(this);
		}

		protected BaseHoleProperties(SerializationInfo info,
			StreamingContext context)
			: base(info, context)
		{
			// The enum values are stored by name and type through the serializer. A stream that
			// lacks a key makes GetValue throw.
			this.holeType    = (HoleType) info.GetValue("holeType", typeof(HoleType));
			this.contourType = (ContourType) info.GetValue("contourType", typeof(ContourType));
			this.width       = (double) info.GetValue("width", typeof(double));
			this.height      = (double) info.GetValue("height", typeof(double));
			this.parapetHeight = (double) info.GetValue("parapetHeight", typeof(double));
		}

		#endregion	// Constructor / Destructor

		// ------------------------------------------------------------
		#region Properties (public)
		// ------------------------------------------------------------

		public HoleType HoleType
		{
			get { return this.holeType; }
			set { this.holeType = value; }
		}

		/// <summary> Shape of base [rect, circle, polygon] </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strContourShapeType",
			AssignablePropertyType.All)]
		public ContourType ContourShape
		{
			get { return this.contourType; }
			set { this.contourType = value; }
		}

		/// <summary> Width [m] of the opening </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strWidth",
			AssignablePropertyType.All)]
		public double Width
		{
			get { return this.width; }
			set { this.width = value; }
		}

		/// <summary> Height [m] of the opening </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strHeight",
			AssignablePropertyType.All)]
		public double Height
		{
			get { return this.height; }
			set { this.height = value; }
		}

		/// <summary> ParapetHeight [m] of the opening </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strParapetHeight",
			AssignablePropertyType.All)]
		public double ParapetHeight
		{
			get { return this.parapetHeight; }
			set { this.parapetHeight = value; }
		}

		#endregion // Properties (public)

		// ------------------------------------------------------------
		#region BaseProperties overrides
		// ------------------------------------------------------------

		/// <summary>
		/// Reimplemented from BaseProperties (from CyCore.CyDialogData).
		/// Copies all property values from this BaseHoleProperties instance
		/// to the specified BaseHoleProperties instance.
		/// </summary>
		/// <param name="destination">
		/// The BaseHoleProperties instance to which the data are copied.
		/// </param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null) throw new
				CyUtil.BaseArgumentNullException("destination");

			if (destination == this) return;
			BaseHoleProperties destProp = destination as BaseHoleProperties;
			// Unlike the sibling classes, this throws the plain System.ArgumentException. Callers
			// that catch BaseArgumentException will not catch it.
			if (destProp == null) throw new System.ArgumentException(
				Resources.BaseProperties_CopyTypeException);
			// Base-class values are not copied here, only the hole fields.
			this.CopyValuesTo(destProp);
		}

		#endregion // BaseProperties overrides

		// ------------------------------------------------------------
		#region ICyDialogPageProvider Members
		// ------------------------------------------------------------

		/// <summary>
		/// Implements ICyDialogPageProvider.AddDialogPages()
		/// </summary>
		/// <param name="args">
		/// The CyDialogPageArgs instance "populated" with CyDialogPage
		/// instances by CyDialog and to which new CyDialogPage instances
		/// may be added by the implementation of AddDialogPages().
		/// </param>
		/// <returns>
		/// True if the operation was implemented successfully,
		/// false otherwise.
		/// </returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			base.FireAddingDialogPages(eventArgs);
			base.FireAddedDialogPages(eventArgs);
			return true;
		}

		#endregion // ICyDialogPageProvider Members

		// ------------------------------------------------------------
		#region ICyDialogDefaultsProvider Members
		// ------------------------------------------------------------

		/// <summary>
		/// Implements ICyDialogDefaultsProvider.ReadDefaults()
		/// </summary>
		/// <param name="eventArgs">
		/// The eventArgs containing the provider's ConfigCategory from
		/// which to read the defaults.
		/// </param>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// category is a regular group category (not user managed)
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null) return false;

			// A missing option or a null value keeps the current value. The stored value is cast
			// straight to the enum.
			CyConfigOption option = category.Options["holeType"];
			if (option != null)
				if (option.Value != null)
					this.holeType = (HoleType) option.Value;

			option = category.Options["contourType"];
			if (option != null)
				if (option.Value != null)
					this.contourType = (BaseHoleProperties.ContourType) option.Value;

			option = category.Options["width"];
			if (option != null)
				if (option.Value != null)
					this.width = (double) option.Value;

			option = category.Options["height"];
			if (option != null)
				if (option.Value != null)
					this.height = (double) option.Value;

			option = category.Options["parapetHeight"];
			if (option != null)
				if (option.Value != null)
					this.parapetHeight = (double) option.Value;

			return true;
		}

		/// <summary>
		/// Implements ICyDialogDefaultsProvider.WriteDefaults()
		/// </summary>
		/// <param name="eventArgs">
		/// The eventArgs containing the provider's ConfigCategory to
		/// which to save the defaults.
		/// </param>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// category is a regular group category (not user managed)
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null) return false;

			CyConfigOption option = category.Options["holeType", true];
			// The enums are saved as int, and ReadDefaults casts the stored value straight back to
			// the enum type.
			if (option != null) option.Value = (int) this.holeType;

			option = category.Options["contourType", true];
			if (option != null) option.Value = (int) this.contourType;

			option = category.Options["width", true];
			if (option != null) option.Value = this.width;

			option = category.Options["height", true];
			if (option != null) option.Value = this.height;

			option = category.Options["parapetHeight", true];
			if (option != null) option.Value = this.parapetHeight;

			// Persisting the configuration saves the staged options. A failure to save is returned
			// as false.
			return category.Configuration.PersistChanges();
		}

		#endregion // ICyDialogDefaultsProvider Members

		// ------------------------------------------------------------
		#region ICloneable Members
		// ------------------------------------------------------------

		/// <summary>
		/// Implements ICloneable
		/// </summary>
		/// <returns>A clone of this BaseHoleProperties instance.</returns>
		public override object Clone()
		{
			return new BaseHoleProperties(this);
		}

		#endregion // ICloneable Members

		// ------------------------------------------------------------
		#region ISerializable Members
		// ------------------------------------------------------------

		/// <summary>
		/// Implements ISerializable.
		/// </summary>
		/// <param name="info">
		/// Context specific serialization information
		/// </param>
		/// <param name="context">
		/// Serialization target destination
		/// </param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The key names must match the deserialization constructor.
			base.GetObjectData(info, context);
			info.AddValue("holeType", this.holeType);
			info.AddValue("contourType", this.contourType);
			info.AddValue("width", this.width);
			info.AddValue("height", this.height);
			info.AddValue("parapetHeight", this.parapetHeight);
		}

		#endregion	// ISerializable Members

		// ------------------------------------------------------------
		#region Private Functions
		// ------------------------------------------------------------

		/// <summary>
		/// Copies all data members to the specified destination.
		/// </summary>
		/// <param name="destination">
		/// Destination to which data members are copied.
		/// </param>
		private void CopyValuesTo(BaseHoleProperties destination)
		{
			destination.holeType	= this.holeType;
			destination.contourType	= this.contourType;
			destination.width		= this.width;
			destination.height		= this.height;
			destination.parapetHeight = this.parapetHeight;
		}

		#endregion	// Private Functions
	}
}
