using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Elements;
using Brivelin.PlugIns.PsiTherm.Properties;
using Brivelin.PlugIns.PsiTherm.Utils;

namespace Brivelin.PlugIns.PsiTherm.Elements.ColorBar
{
	/// <summary>
	///  This class contains all settings of the new color bar for the new PsiTherm version
	/// </summary>
	[Serializable()]
	public class ColorBarProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		// Values to store
		private double width = .05;

		private double height = 1.0;

		private double textHeight = 0.05;

		/// <summary>
		/// Temperature step between legend labels, in kelvin.
		/// </summary>
		private double textStepKelvin = 2.5;

		/// <summary>
		/// Number of labels on the bar; the page editor limits it to 0 through 20.
		/// </summary>
		private int textCntStepFlow = 8;

		/// <summary>
		/// Constructor for new, unspecific color bar, with defaults
		/// </summary>
		public ColorBarProperties (Type baseObjectType, int subType) : base (baseObjectType, subType)
		{
		}

		/// <summary>
		/// Copy constructor, which duplicates the original object
		/// </summary>
		public ColorBarProperties (ColorBarProperties source) : base (source)
		{
			// Copies only the five fields of this class; the base copy constructor handles the
			// inherited state.
			source.CopyFieldsTo(this);
		}

		/// <summary>
		/// De-serialization constructor
		/// </summary>
		protected ColorBarProperties (SerializationInfo info, StreamingContext context) : base (info, context)
		{
			// Width and height are read as a pair; if either key is absent the exception leaves
			// both at their field defaults, even if width was already read.
			try 
			{
				// Height and Width may be missing in older files
				width = (double) info.GetValue("width", typeof(double));
				height = (double) info.GetValue("height", typeof(double));
			} 
			catch
			{
				// ignored, this is no problem
			}

			// Same pattern for the three text fields: a missing key stops the block, and the
			// remaining fields keep their defaults.
			try 
			{
				// TextX may be missing in older files
				textHeight			= (double) info.GetValue("textHeight", typeof(double));
				textStepKelvin		= (double) info.GetValue("textStepKelvin", typeof(double));
				textCntStepFlow		= (int) info.GetValue("textCntStepFlow", typeof(int));
			} 
			catch
			{
				// ignored, this is no problem
			}

		}

		public double Width 
		{
			get { return width; } 
			set { width = value; }
		}

		public double Height 
		{
			get { return height; } 
			set { height = value; }
		}

		public double TextHeight 
		{
			get { return textHeight; } 
			set { textHeight = value; }
		}

		public double TextStepKelvin 
		{
			get { return textStepKelvin; } 
			set { textStepKelvin = value; }
		}

		public int TextCntStepFlow 
		{
			get { return textCntStepFlow; } 
			set { textCntStepFlow = value; }
		}

		/// <summary>
		/// The key names here must match those read by the deserialization constructor, or saved
		/// drawings load with default values.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);
			info.AddValue("width", width);
			info.AddValue("height", height);
			info.AddValue("textHeight", textHeight);
			info.AddValue("textStepKelvin", textStepKelvin);
			info.AddValue("textCntStepFlow", textCntStepFlow);
		}

		public override object Clone()
		{
			return new ColorBarProperties(this);
		}

		/// <summary>
		/// Shared by the copy constructor and CopyValuesTo, so adding a field here covers both.
		/// </summary>
		private void CopyFieldsTo(ColorBarProperties target)
		{
			target.height = height;
			target.width = width;
			target.textHeight = textHeight;
			target.textStepKelvin = textStepKelvin;
			target.textCntStepFlow = textCntStepFlow;
		}

		public override void CopyValuesTo (CyDialogData destination)
		{
			if (destination == null) 
				throw new BaseArgumentNullException ("destination");
			// Copying onto itself is a no-op.
			if (destination == this) return;
			ColorBarProperties colBarProperties = destination as ColorBarProperties;
			if (colBarProperties == null) 
			{
				throw new BaseArgumentException(Resources.WrongDataType, "destination");
			} 

			// Base values are copied first, then the fields of this class.
			base.CopyValuesTo (destination);
			CopyFieldsTo (colBarProperties);
		}

		public override void OnReconstructReferences ()
		{
			try 
			{
				base.OnReconstructReferences ();
			} 
			catch (Exception e) 
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Interface for object dialogs, provided by the class       
		/// </summary>
		/// <param name="args"></param>
		/// <returns></returns>
		public bool AddDialogPages (CyDialogPageArgs args) 
		{
			// Pages are added by the handlers of these events, not by this method; it always
			// reports true.
			AddDialogPagesEventArgs e;

			e = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(e);
			FireAddedDialogPages(e);
			return true;
            
		}

		/// <summary>
		/// Interface to equip application with predefined values for certain objects.
		/// Read Default Values
		/// </summary>
		/// <param name="eventArgs">Contains the configuration category</param>
		/// <returns>Success (true) or not</returns>
		public bool ReadDefaults (CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				bool result = false;
				// Without a category nothing is read and false is returned; the current values
				// stay in place.
				CyConfigCategory cat = eventArgs.ConfigCategory;
				if(cat != null)
				{
					// The helpers take the field by ref, so a key missing from the configuration
					// presumably keeps the current value.
					PsiThermUtils.GetConfigValueDouble		(cat, "width", ref width);
					PsiThermUtils.GetConfigValueDouble		(cat, "height", ref height);
					PsiThermUtils.GetConfigValueDouble		(cat, "textHeight", ref textHeight);
					PsiThermUtils.GetConfigValueDouble		(cat, "textStepKelvin", ref textStepKelvin);
					PsiThermUtils.GetConfigValueInt			(cat, "textCntStepFlow", ref textCntStepFlow);
					
					result = true;
				}

				return result;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error); return false;
			}
		}

		/// <summary>
		/// Interface to equip application with predefined values for certain objects.
		/// Write Default Values.
		/// </summary>
		/// <param name="eventArgs">Contains the configuration category</param>
		/// <returns>Success (true) or not</returns>
		public bool WriteDefaults (CyDialogDefaultsEventArgs eventArgs)
		{
			// The keys written here match those read in ReadDefaults.
			try
			{
				CyConfigCategory cat = eventArgs.ConfigCategory;
				if(cat != null)
				{
					PsiThermUtils.SetConfigValueDouble		(cat, "width", width);
					PsiThermUtils.SetConfigValueDouble		(cat, "height", height);
					PsiThermUtils.SetConfigValueDouble		(cat, "textHeight", textHeight);
					PsiThermUtils.SetConfigValueDouble		(cat, "textStepKelvin", textStepKelvin);
					PsiThermUtils.SetConfigValueInt			(cat, "textCntStepFlow", textCntStepFlow);
					return true;
				}
				return false;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error); return false;
			}
		}
	}
}
