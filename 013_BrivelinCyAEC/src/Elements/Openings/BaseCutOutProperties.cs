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
	/// Properties class of BaseCutOut.
	/// </summary>
	[Serializable]
	public class BaseCutOutProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		// ------------------------------------------------------------
		#region Member Variables
		// ------------------------------------------------------------

		private double width						= 0.2;
		private double depth						= 0.1;
		private bool autoHeight						= true;
		private double height						= 1.0;
		private double parapetHeight				= 1.0;

		#endregion	// Member Variables

		// ------------------------------------------------------------
		#region Constructor / Destructor
		// ------------------------------------------------------------

		public BaseCutOutProperties()
			: base(typeof(BaseCutOut), (int)0)
		{
		}

		/// <summary>
		/// Copy constructor. The base constructor runs before the null check, so a null source may
		/// already fail inside the base before this check is reached.
		/// </summary>
		public BaseCutOutProperties(BaseCutOutProperties source)
			: base(source)
		{
			if (source == null) throw new BaseArgumentNullException(
				"source", "BaseCutOutProperties.BaseCutOutProperties");
			// Copies only the five fields declared here. Base-class state is left to the base copy
			// constructor.
			source.CopyValuesTo(this);
		}

		/// <summary>
		/// Deserialization constructor. The keys it reads must match the names written in
		/// GetObjectData. A stream that lacks any of the keys makes GetValue throw.
		/// </summary>
		protected BaseCutOutProperties(SerializationInfo info,
			StreamingContext context) : base(info, context)
		{
			this.width	= (double) info.GetValue("width", typeof(double));
			this.depth	= (double) info.GetValue("depth", typeof(double));
			this.autoHeight	= (bool) info.GetValue("autoHeight", typeof(bool));
			this.height	= (double) info.GetValue("height", typeof(double));
			this.parapetHeight = (double) info.GetValue("parapetHeight", typeof(double));
		}

		#endregion	// Constructor / Destructor

		// ------------------------------------------------------------
		#region Properties (public)
		// ------------------------------------------------------------

		/// <summary> Width [m] of the cutout </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strWidth",
			AssignablePropertyType.All)]
		public double Width
		{
			get { return this.width; }
			set { this.width = value; }
		}
		/// <summary> Depth [m] of the cutout </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strDepth",
			AssignablePropertyType.All)]
		public double Depth
		{
			get { return this.depth; }
			set { this.depth = value; }
		}
		/// <summary> height is determine by parent or setting</summary>
		[AssignableProperty(typeof(ResourceHelper), "strAutoHeight", AssignablePropertyType.All)]
		public bool AutoHeight
		{
			get { return this.autoHeight; }
			set { this.autoHeight = value; }
		}

		/// <summary> Height [m] of the cutout</summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strHeight",
			AssignablePropertyType.All)]
		public double Height
		{
			get { return this.height; }
			set { this.height = value; }
		}
		/// <summary> ParapetHeight [m] of the cutout</summary>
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
		/// Copies all property values from this BaseCutOutProperties instance
		/// to the specified BaseCutOutProperties instance.
		/// </summary>
		/// <param name="destination">
		/// The BaseCutOutProperties instance to which the data are copied.
		/// </param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null) throw new
				CyUtil.BaseArgumentNullException("destination");

			// Copying onto itself does nothing and does not throw.
			if (destination == this) return;
			BaseCutOutProperties destProp = destination as BaseCutOutProperties;
			if (destProp == null) throw new BaseArgumentException(
				Resources.BaseProperties_CopyTypeException);
			// Resolves to the private overload. Unlike the door class, this never calls
			// base.CopyValuesTo, so base-class values are not copied through this path.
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
			// With no category, no defaults are read and the current field values stay as they
			// are.
			if (category == null) return false;

			// The indexer without a second argument looks the option up without creating it. A
			// missing option or a null value leaves the field at its current value. A non-null
			// value of another type makes the unboxing cast throw.
			CyConfigOption option = category.Options["width"];
			if (option != null)
				if (option.Value != null)
					this.width = (double) option.Value;

			option = category.Options["depth"];
			if (option != null)
				if (option.Value != null)
					this.depth = (double) option.Value;

			option = category.Options["autoHeight"];
			if (option != null)
				if (option.Value != null)
					this.autoHeight = (bool) option.Value;

			option = category.Options["height"];
			if (option != null)
			{
				if (option.Value != null)
					this.height = (double) option.Value;
			}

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
			// With no category nothing is written and nothing is persisted.
			if (category == null) return false;

			// Passing true lets the option be created when it is missing, so the first save also
			// sets up the keys that ReadDefaults looks for.
			CyConfigOption option = category.Options["width", true];
			if (option != null) option.Value = this.width;

			option = category.Options["depth", true];
			if (option != null) option.Value = this.depth;

			option = category.Options["autoHeight", true];
			if (option != null) option.Value = this.autoHeight;

			option = category.Options["height", true];
			if (option != null) option.Value = this.height;

			option = category.Options["parapetHeight", true];
			if (option != null) option.Value = this.parapetHeight;

			// The options set above are only staged. This call writes them out, and its result is
			// what the method returns.
			return category.Configuration.PersistChanges();
		}

		#endregion // ICyDialogDefaultsProvider Members

		// ------------------------------------------------------------
		#region ICloneable Members
		// ------------------------------------------------------------

		/// <summary>
		/// Implements ICloneable
		/// </summary>
		/// <returns>A clone of this BaseCutOutProperties instance.</returns>
		public override object Clone()
		{
			// Goes through the copy constructor, so the clone gets base state from base(source)
			// and its own fields from the private CopyValuesTo.
			return new BaseCutOutProperties(this);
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
			// The base data is written first. The key names below must stay in step with the
			// deserialization constructor.
			base.GetObjectData(info, context);
			info.AddValue("width", this.width);
			info.AddValue("depth", this.depth);
			info.AddValue("autoHeight", this.autoHeight);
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
		private void CopyValuesTo(BaseCutOutProperties destination)
		{
			destination.width	= this.width;
			destination.depth	= this.depth;
			destination.autoHeight = this.autoHeight;
			destination.height	= this.height;
			destination.parapetHeight = this.parapetHeight;
		}

		#endregion	// Private Functions
	}
}
