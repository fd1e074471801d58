/*
 * Holds line style settings plus a deviation height and a length for line objects, and feeds them
 * to the property dialogs and to configuration defaults. Subtype 1 is treated as a dimension line:
 * it starts with arrow styling and gets its own dialog title. Every copy, whether through the copy
 * constructor, Clone or CopyValuesTo, goes through CopyContent, which copies line settings into
 * the destination's own LineProperties rather than sharing the instance. Serialization writes
 * lineProps and deviationHeight, and reading accepts streams that lack the deviation height.
 */
using System;
using System.ComponentModel;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.V2D;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyCore.Graphics2D
{
	/// <summary>
	///  Properties of BaseLine.
	/// </summary>
	[Serializable]
	public class Line2DProperties : BaseProperties, ICyDialogPageProvider,
		ICyDialogDefaultsProvider
	{
		public Line2DProperties(Type baseObjectType, int subType)
			:base(baseObjectType, subType)
		{
			lineProps = new LineProperties();

			// Subtype 1 gets an end arrow and a matching pen style, and any other subtype keeps
			// the LineProperties defaults.
			if (subType == 1)
			{
				// If subtype is dim-line add arrows by setting
				// line style and pen style. The user may have changed
				// this afterwards!
				lineProps.LineStyle = LineStyle.EndArrow1;
				lineProps.PenStyle = PenStyle.Solid05ArrowType37;
			}
		}

		public Line2DProperties(Type baseObjectType, int subType, 
			LineProperties defaultLineProps)
			: this(baseObjectType, subType)
		{
			// This runs after the chained constructor, so the values copied from defaultLineProps
			// are applied after the subtype 1 arrow styling.
			if (lineProps != null && defaultLineProps != null)
			{
				lineProps.CopyValuesFrom(defaultLineProps);
			}
		}

		public Line2DProperties(Line2DProperties source) : base(source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source", GetType().ToString());
			}

			// A new LineProperties must exist before CopyContent runs, because CopyContent copies
			// into destination.LineProps instead of assigning the source's instance.
			lineProps = new LineProperties();
			source.CopyContent(this);
		}

		#region ISerializable Members

		protected Line2DProperties(SerializationInfo info, StreamingContext context) : 
			base(info, context)
		{
			lineProps = (LineProperties) info.GetValue(
				"lineProps", typeof(LineProperties));

			try
			{
				// GetDouble throws when the entry is absent, so a stream without it falls back to
				// 0.15.
				deviationHeight = info.GetDouble("linear.deviationHeight");
			}
			catch
			{
				deviationHeight = .15;
			}
		}

		#endregion ISerializable Members

		#region Public Methods

		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}

			// Copying onto itself does nothing, and a destination of any other CyDialogData type
			// is rejected with an exception.
			if (destination == this)
			{
				return;
			}

			Line2DProperties typedDestination = destination as Line2DProperties;
			if (typedDestination == null)
			{
				throw new BaseArgumentException("destination");
			}

			CopyContent(typedDestination);
		}

		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);

			// Only raises the adding and added events around an empty step, which lets handlers
			// contribute pages, and always reports success.
			FireAddingDialogPages(eventArgs);

			//NOTE: adding of pages is currently not specialised since they are the same
			//		for both (lines and cylinders) thus we can just do nothing here

			FireAddedDialogPages(eventArgs);

			return  true;
		}


		#endregion  Public Methods

		#region ICyDialogDefaultsProvider Members

		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory subnode = eventArgs.ConfigCategory;
			if (subnode == null) 
			{
				return false;
			}

			lineProps.ReadDefaults(eventArgs);
			CyConfigOption option = subnode.Options["linear.deviationHeight"];
			// The stored option value is unboxed directly, so it must be a double. A missing
			// option or a null value keeps the current deviation height.
			if (option != null && option.Value != null)
				this.deviationHeight = (double) option.Value;
			return  true;
		}

		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
                CyConfigCategory subnode = eventArgs.ConfigCategory;
			    if (subnode == null) 
			    {
				    return false;
			    }

			    lineProps.WriteDefaults(eventArgs);
                CyConfigOption option = subnode.Options["linear.deviationHeight", true]; 
			    if (option != null) 
				    option.Value = deviationHeight;
			    return  true;
            }
            catch (Exception e)
            {
                // Any failure while writing is logged with its stack trace and reported as false
                // instead of propagating.
                Brivelin.PrilaZo.Logging.Log(this, e.StackTrace, LoggingType.Error); 
                return false;
            }
		}

		#endregion ICyDialogDefaultsProvider Members

		#region ICloneable Members

		public override object Clone()
		{
			return new Line2DProperties(this);
		}

		#endregion

		#region ISerializable Members

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("lineProps", lineProps);
			// Length is not written here, so a deserialized instance starts with length 0.
			info.AddValue("linear.deviationHeight", this.deviationHeight);
		}

		[AssignableProperty(typeof(ResourceHelper), "strLineProperties")]
		public LineProperties LineProps  
		{ 
			get {
				return lineProps;
			} 
			set {
				lineProps = value;
			} 
		} 

		[AssignableProperty(typeof(ResourceHelper), "strLength",
		AssignablePropertyType.ReadOnly)]
		public double Length
		{
			get {return length;}
			set {length = value;}
		}

		[AssignableProperty(typeof(ResourceHelper), "strDeviationHeight",
		AssignablePropertyType.ReadOnly)]
		public double DeviationHeight
		{
			get {return deviationHeight;}
			set {deviationHeight = value;}
		}
		#endregion ISerializable Members

		#region Private Methods

		/// <summary>
		/// Performs the actual copying of the content of this instance (source) to
		/// the destination.
		/// </summary>
		/// <param name="destination">The destination instance where the content
		/// of this instance (source) is copied to.</param>
		private void CopyContent(Line2DProperties destination)
		{			
			lineProps.CopyValuesTo(destination.LineProps);
			destination.length = length;
            destination.deviationHeight = deviationHeight;
		}

		#endregion Private Methods

		#region Virtual Properties

		/// <summary>
		/// Get the type name of the objects these properties are applied to.
		/// </summary>
		public override string DialogTitle
		{
			get 
			{
				//special case: provide a generic title
				if (BaseObjectSubType == 1)
				{
					// For dimension lines the title is the linear-defaults format string filled
					// with the dimension label, rather than the base type name.
					return string.Format(ResourceHelper.GetString("frmLinearDefaults"), 
						ResourceHelper.GetString("lblDimension"));
				}
				else
				{
					return base.DialogTitle;
				}
			}
		}

		#endregion	

		#region Data Members
		LineProperties lineProps;
        private double deviationHeight;
        private double length;
		#endregion Data Members
	}
}
