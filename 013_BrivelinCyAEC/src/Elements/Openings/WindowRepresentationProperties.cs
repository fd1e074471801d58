/*
 * Representation settings for windows: a default representation type, line distance, jamb width
 * and a rabbet-depth flag, added to the opening settings of the base class. Values move between
 * instances through CopyValues and between files through the serialization pair. They move to and
 * from the configuration store through ReadDefaults and WriteDefaults, which first let the base
 * class handle its own options. Dialog pages are not added here; AddDialogPages only raises the
 * adding and added events for handlers to fill.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyAEC.Elements.OpeningConstruction;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC.Elements.Openings
{
	[Serializable()]
	public class WindowRepresentationProperties : OpeningRepresentationProperties, ICyDialogPageProvider
	{
		public enum WindowRepresentationType
		{
			None				= 0,
			SingleLine			= 1,
			DoubleLine			= 2,
            DoubleLineWithJambs = 3,
			// names of other versions the 013 files use: same-meaning values, the rest added at the end.
			ObjectsRepresentation
		}
		/// <summary>
		/// Defaults for new instances; the deserializing constructor overwrites all four, with
		/// useRabbetDepth falling back to false.
		/// </summary>
		WindowRepresentationType defaultRepresentationType = WindowRepresentationType.DoubleLineWithJambs;
		double lineDistance = 0.08;
		double jambWidth = 0.12;

		bool useRabbetDepth = true;


		/// <summary>
		/// Sill text and its dimension are shown by default for new instances.
		/// </summary>
		public WindowRepresentationProperties(Type baseObjectType, int subType) : base(baseObjectType, subType)
		{
			this.ShowSillText = true;
			this.ShowSillTextDimension = true;
		}
		public WindowRepresentationProperties(WindowRepresentationProperties source) : base((OpeningRepresentationProperties)source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}
			source.CopyValues(this);
		}
		
		protected WindowRepresentationProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			defaultRepresentationType	= (WindowRepresentationType)info.GetValue("defaultRepresentationType", typeof(WindowRepresentationType));
			lineDistance				= (double)info.GetValue("lineDistance", typeof(double));
			jambWidth					= (double)info.GetValue("jambWidth", typeof(double));

			// Data written before version 10 has no rabbet flag and reads as false; a missing
			// entry in newer data is logged at debug level and also gives false.
			useRabbetDepth = false;
			if (this.DataVersion >= 10)
			{
				try
				{
					useRabbetDepth = info.GetBoolean("useRabbetDepth");
				}
				catch (SerializationException e)
				{
					Logging.Log(this, "WindowRepresentationProperties.ctor(info, context)", e.Message, LoggingType.Debug);
				}
			}
			else
			{
				//Alte Dateiformate
				this.ShowSillText = true;
				this.ShowSillTextDimension = true;
			}
		}

		public WindowRepresentationType DefaultRepresentationType
		{
			get
			{
				return defaultRepresentationType;
			}
			set
			{
				defaultRepresentationType = value;
			}
		}
		public double LineDistance
		{
			get
			{
				return lineDistance;
			}
			set
			{
				lineDistance = value;
			}
		}
		public double JambWidth
		{
			get
			{
				return jambWidth;
			}
			set
			{
				jambWidth = value;
			}
		}
		public bool UseRabbetDepth
		{
			get
			{
				return useRabbetDepth;
			}
			set
			{
				useRabbetDepth = value;
			}
		}

		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}
			if (destination == this)
			{
				return;
			}
			// The destination must be a WindowRepresentationProperties; the base values are copied
			// before the window-specific ones.
			WindowRepresentationProperties src = destination as WindowRepresentationProperties;
			if (src == null)
			{
				throw new BaseArgumentException("destination", "destination");
			}

			base.CopyValuesTo(destination);

			CopyValues(src);
		}

        private void CopyValues(WindowRepresentationProperties dst)
        {
            dst.defaultRepresentationType = this.defaultRepresentationType;
            dst.lineDistance = this.lineDistance;
            dst.jambWidth = this.jambWidth;
            dst.useRabbetDepth = this.useRabbetDepth;
        }

        //Page
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			// Both events get the same arguments, and the method reports success whether or not a
			// handler added pages.
			FireAddingDialogPages(eventArgs);
			FireAddedDialogPages(eventArgs);
			return true;
		}

		public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			base.ReadDefaults(eventArgs);

			CyConfigCategory configCat = eventArgs.ConfigCategory;

			// A missing category returns false after the base defaults have already been read.
			if (configCat == null)
			{
				return false;
			}
			CyConfigOption option;

			option = configCat.Options["DefaultRepresentationType"];
			if (option != null)
			{
				// Each option is applied only when it is present and has a value, so absent
				// options keep the current setting.
				if (option.Value != null)
				{
					this.DefaultRepresentationType = (WindowRepresentationType)option.Value;
				}
			}

			option	= configCat.Options["LineDistance"];
			if (option != null)
			{
				if(option.Value != null)
				{
					this.LineDistance = (double)option.Value;
				}
			}
			
			option = configCat.Options["JambWidth"];
			if (option != null)
			{
				if(option.Value != null)
				{
					this.JambWidth = (double)option.Value;
				}
			}
			
			option = configCat.Options["UseRabbetDepth"];
			if (option != null)
			{
				if(option.Value != null)
				{
					this.UseRabbetDepth = (bool)option.Value;
				}
			}

			return true;
		}

		public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			base.WriteDefaults(eventArgs);

			CyConfigCategory configCat = eventArgs.ConfigCategory;

			if (configCat == null)
			{
				return false;
			}

			CyConfigOption option;
			option = configCat.Options["DefaultRepresentationType", true];
			if (option != null)
			{
				option.Value = this.DefaultRepresentationType;
			}

			option	= configCat.Options["LineDistance", true];
			if (option != null)
			{
				option.Value = this.LineDistance;
			}

			option = configCat.Options["JambWidth", true];
			if (option != null)
			{
				option.Value = this.JambWidth;
			}

			option = configCat.Options["UseRabbetDepth", true];
			if (option != null)
			{
				option.Value = this.UseRabbetDepth;
			}

			// All four options are written before the configuration is persisted, and the result
			// of persisting becomes the return value.
			return configCat.Configuration.PersistChanges();
		}

		public override object Clone()
		{
			return new WindowRepresentationProperties(this);
		}
		
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			// Keys match the deserializing constructor; useRabbetDepth is always written, though
			// data below version 10 lacks it.
			info.AddValue("defaultRepresentationType",	defaultRepresentationType);
			info.AddValue("lineDistance",				lineDistance);
			info.AddValue("jambWidth",					jambWidth);
			info.AddValue("useRabbetDepth",				useRabbetDepth);
		}
	}
}
