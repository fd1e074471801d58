using System;
using System.ComponentModel;
using System.Runtime.Serialization;

using Brivelin.CyMath;
using Brivelin.CyGUI;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Settings;

namespace Brivelin.CyCore.Graphics2D
{
	/// <summary>
	///  Properties of <see cref="BSymbol"/>.
	/// </summary>
	[Serializable]
	public class SymbolProperties : BaseProperties, ICyDialogPageProvider
	{
		#region Constructors
		public SymbolProperties(Type baseObjectType, int subType,
			double width, double height) : base(baseObjectType, subType)
		{
			// New instances start at data version 1, the version that includes the aspect ratio
			// and keep-width flags.
			DataVersion = 1;

			this.width = width;
			this.height = height;
			this.angle = 0.0;
			this.keepAspectRatio = false;
			this.keepWidth = true;
		}

		public SymbolProperties(SymbolProperties source) : base(source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}

			source.CopyContent(this);
		}
		#endregion Constructors

		#region ISerializable Members
		protected SymbolProperties(SerializationInfo info, StreamingContext context) : 
			base(info, context)
		{
			width = info.GetDouble("width");
			height = info.GetDouble("height");
			angle = info.GetDouble("angle");

			// Data from version 0 has no flag entries; they then keep their field defaults instead
			// of causing a read error.
			if (DataVersion >= 1)
			{
				keepAspectRatio = info.GetBoolean("keepAspectRatio");
				keepWidth = info.GetBoolean("keepWidth");
			}
		}

		public event EventHandler DimensionsChanged = null;
		#endregion ISerializable Members

		#region Public Methods
		public override void CopyValuesTo(CyDialogData destination)
		{
			if(destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}

			if (destination == this)
			{
				return;
			}

			SymbolProperties typedDestination = destination as SymbolProperties;
			if (typedDestination == null)
			{
				throw new BaseArgumentException("destination");
			}

			CopyContent(typedDestination);
		}

		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);

			FireAddingDialogPages(eventArgs);

			FireAddedDialogPages(eventArgs);
			return  true;
		}
		#endregion  Public Methods

		#region ICloneable members
		public override object Clone()
		{
			return new SymbolProperties(this);
		}
		#endregion ICloneable members

		#region ISerializable Members
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Set before base.GetObjectData since we want to persist the new data version
			DataVersion = 1;

			base.GetObjectData (info, context);
			info.AddValue("width", width);
			info.AddValue("height", height);
			info.AddValue("angle", angle);
			info.AddValue("keepAspectRatio", keepAspectRatio);
			info.AddValue("keepWidth", keepWidth);
		}

		[AssignableProperty(typeof(ResourceHelper), "strWidth",
		AssignablePropertyType.ReadOnly)]
		public double Width  
		{ 
			get {
				return width;
			} 
			set {
				// Near-equal values change nothing and raise no event, which stops update loops
				// when values come back from the dialog.
				if (!Util.NearEqual(width, value))
				{
					width = value;
					FireDimensionsChanged();
				}
			} 
		} 

		[AssignableProperty(typeof(ResourceHelper), "strHeight",
		AssignablePropertyType.ReadOnly)]
		public double Height  
		{ 
			get {
				return height;
			} 
			set {
				if (!Util.NearEqual(height, value))
				{
					height = value;
					FireDimensionsChanged();
				}
			} 
		} 

		[AssignableProperty(typeof(ResourceHelper), "strAngle",
		AssignablePropertyType.ReadOnly)]
		public double Angle  
		{ 
			get {
				return angle;
			} 
			// Unlike Width and Height, changing the angle raises no DimensionsChanged event.
			set {
				angle = value;
			} 
		} 

		[AssignableProperty(typeof(ResourceHelper), "strKeepAspectRatio",
		AssignablePropertyType.ReadOnly)]
		public bool KeepAspectRatio  
		{ 
			get {
				return keepAspectRatio;
			} 
			set {
				keepAspectRatio = value;
			} 
		} 

		[AssignableProperty(typeof(ResourceHelper), "strKeepWidth",
		AssignablePropertyType.ReadOnly)]
		public bool KeepWidth  
		{ 
			get {
				return keepWidth;
			} 
			set {
				keepWidth = value;
			} 
		} 
		#endregion ISerializable Members

		#region Public Methods/Properties
		
		/// <summary>
		/// Controls whether the <see cref="Width"/> and <see cref="Height"/> properties
		/// should be scaled in the property sheet.
		/// </summary>
		public bool WithScaling
		{
			get {return withScaling;}
			set {withScaling = value;}
		}

		/// <summary>
		/// Calculates and returns the aspect ratio of the symbol [Width/Height].
		/// The return value defaults to 1.0.
		/// </summary>
		/// <returns>The symbol's aspect ratio, default=1.0.</returns>
		public double GetSymbolAspectRatio()
		{
			BSymbol symbol = Parent as BSymbol;	// Parent of "Properties"
			if (symbol != null)
			{
				if (symbol.V2DObjects != null)
				{
					V2DBoundingBox bb = symbol.V2DObjects.GetBoundingBox();
					if (!bb.IsEmpty && bb.Height != 0.0)
					{
						// A non-empty box with zero height falls back to the default.
						return (bb.Width / bb.Height);
					}
				}
			}
			return 1.0;
		}

		/// <summary>
		/// Scales this symbol's width and height by the specified amounts.
		/// The scaling amounts will be multiplied by the width and height of the
		/// symbol's bounding box to get the data. Will force <see cref="KeepAspectRatio"/>
		/// to false if the two scaling sizes do no match.
		/// </summary>
		/// <param name="scaleX">X axis proportional dimension to apply to this symbol.
		/// (Eg. for 10% width, enter a value of .10)
		/// </param>
		/// <param name="scaleY">Y axis proportional dimension to apply to this symbol.
		/// (Eg. for 10% length, enter a value of .10)
		/// </param>
		/// <remarks>This will fire the <see cref="DimensionsChanged"/> and
		/// <see cref="FireUpdateDialog"/> events if the width or height
		/// values are modified.</remarks>
		public void ApplyScaling(double scaleX, double scaleY)
		{
			BSymbol symbol = Parent as BSymbol;	// Parent of "Properties"
			if (symbol != null && symbol.V2DObjects != null)
			{
				V2DBoundingBox bb = symbol.V2DObjects.GetBoundingBox();
				if (!bb.IsEmpty)
				{
					// Width and height are set straight on the fields so one event follows both,
					// not one per setter.
					width = scaleX * bb.Width;
					height = scaleY * bb.Height;
					keepAspectRatio = Util.NearEqual(scaleX, scaleY);
					FireDimensionsChanged();
					FireUpdateDialog(null);
				}
			}
		}
		#endregion Public Methods/Properties

		#region Protected Methods
		protected void FireDimensionsChanged()
		{
			if (DimensionsChanged != null)
			{
				DimensionsChanged(this, EventArgs.Empty);
			}
		}
		#endregion Protected Methods

		#region Private Methods

		/// <summary>
		/// Performs the actual copying of the content of this instance (source) to
		/// the destination.
		/// </summary>
		/// <param name="destination">The destination instance where the content
		/// of this instance (source) is copied to.</param>
		private void CopyContent(SymbolProperties destination)
		{
			destination.width = width;
			destination.height = height;
			destination.angle = angle;
			destination.keepAspectRatio = keepAspectRatio;
			destination.keepWidth = keepWidth;
			// withScaling is copied but not serialized, so after loading it is back to true.
			destination.withScaling = withScaling;
		}
		#endregion Private Methods

		#region Data Members
		private double width;
		private double height;
		private double angle;
		private bool keepAspectRatio;
		private bool keepWidth;
		/// <summary>
		/// By default width and height are scaled in the property sheet.
		/// </summary>
		private bool withScaling = true;
		#endregion Data Members
	}
}
