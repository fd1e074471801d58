/*
 * Wraps a MarkerProperties instance holding the marker styling for points, and exposes it to
 * property dialogs and to configuration defaults. The marker object is readonly and is either
 * created in every constructor or read back from the stream, so copying never replaces it:
 * CopyContent copies values into the destination's existing markerProps. BasePoint clones these
 * properties when it is constructed, which goes through the copy constructor and gives each point
 * its own marker settings.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.V2D;

namespace Brivelin.CyCore.Graphics2D
{
	/// <summary>
	///  Properties of BasePoint.
	/// </summary>
	[Serializable]
	public class Point2DProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Constructor

		/// <summary>
		/// Never reassigned after construction; callers change marker settings through MarkerProps,
		/// not by swapping the instance.
		/// </summary>
		private readonly MarkerProperties markerProps;

		public Point2DProperties(Type baseObjectType, int subType)
			: base(baseObjectType, subType)
		{
			markerProps = new MarkerProperties();
		}
		
		public Point2DProperties(Type baseObjectType, int subType,
			MarkerProperties defaultMarkerProps)
			: this(baseObjectType, subType)
		{
			// The chained constructor has already created markerProps, so only a null
			// defaultMarkerProps skips the copy.
			if (markerProps != null && defaultMarkerProps != null)
			{
				markerProps.CopyValuesFrom(defaultMarkerProps);
			}
		}

		public Point2DProperties(Point2DProperties source)
			: base(source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source", GetType().ToString());
			}

			// Must be created before CopyContent runs, because CopyContent writes into
			// destination.MarkerProps.
			markerProps = new MarkerProperties();
			source.CopyContent(this);
		}

		#endregion Constructor

		#region ISerializable Members

		protected Point2DProperties(SerializationInfo info, StreamingContext context) : 
			base(info, context)
		{
			markerProps = (MarkerProperties) info.GetValue(
				"markerProps", typeof(MarkerProperties));
		}

		#endregion ISerializable Members

		#region Public Methods

		public override void CopyValuesTo(CyDialogData destination)
		{
			if(destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}

			// A self-copy returns early, and a destination of any other CyDialogData type throws.
			if (destination == this)
			{
				return;
			}

			Point2DProperties typedDestination = destination as Point2DProperties;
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

			//NOTE: adding of pages is currently not specialised since they are the same
			//		for both (point and spheres) thus we can just do nothing here

			FireAddedDialogPages(eventArgs);

			return true;
		}
		#endregion  Public Methods

		#region ICyDialogDefaultsProvider Members

		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// Without a config category nothing is read; otherwise success is reported without
			// checking what markerProps.ReadDefaults did.
			if (eventArgs.ConfigCategory == null) 
			{
				return false;
			}

			// Read the options from the configuration file
			markerProps.ReadDefaults(eventArgs);
			return true;
		}

		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			if (eventArgs.ConfigCategory == null) 
			{
				return false;
			}

			// Unlike ReadDefaults, the result here comes from the marker properties themselves.
			return markerProps.WriteDefaults(eventArgs);
		}

		#endregion ICyDialogDefaultsProvider Members

		#region ICloneable Members

		public override object Clone()
		{
			return new Point2DProperties(this);
		}

		#endregion

		#region ISerializable Members

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);
			// This key matches the one the serialization constructor reads.
			info.AddValue("markerProps", markerProps);
		}

		[AssignableProperty(typeof(ResourceHelper), "strMarkerProperties")]
		public MarkerProperties MarkerProps  
		{ 
			get {
				return markerProps;
			} 
		} 

		#endregion ISerializable Members
		
		#region Private Methods
		/// <summary>
		/// Performs the actual copying of the content of this instance (source) to
		/// the destination.
		/// </summary>
		/// <param name="destination">The destination instance where the content
		/// of this instance (source) is copied to.</param>
		private void CopyContent(Point2DProperties destination)
		{
			// Copies values only, so the destination keeps its own MarkerProperties instance.
			markerProps.CopyValuesTo(destination.MarkerProps);
		}
		#endregion Private Methods
	}
}
