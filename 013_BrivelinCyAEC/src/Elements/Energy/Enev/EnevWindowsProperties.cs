using System;
using System.Drawing.Printing;
using System.Windows.Forms;

using Brivelin.CyAEC;
using Brivelin.CyCatalog;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.MeltaBex;


namespace Brivelin.CyAEC.Elements.Energy.Enev
{
	/// <summary>
	/// The energy assessment according to norm „Verordnung über einen energiesparenden Wärmeschutz und energiesparende Anlagentechnik bei Gebäuden (Enev)". 
	/// Energieaustauschflächen Eigenschaften
	/// </summary>
	[Serializable]
	public class EnevWindowsProperties : AECProperties, ICloneable, System.Runtime.Serialization.ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		/// <summary>
		/// Enumeration used to define how compute a window, according to DIN_EN_ISO_10077 or free
		/// </summary>
		public enum eEnevWindowCompute
		{
			/// <summary>
			/// Window compute according to DIN_EN_ISO_10077 Expl.
			/// </summary>
			DIN_EN_ISO_10077=0,
			/// <summary>
			/// Window compute according to User input 
			/// </summary>
			free
		}

		// properties --
		double				glazingG;
		/// <summary>
		/// Stays 0 unless read from a stream or defaults, since it has no initializer unlike the
		/// other coefficients.
		/// </summary>
		double				obstacle;
		/// <summary>
		/// Defaults to user input, so the glazing and frame values below apply until the norm
		/// method is chosen.
		/// </summary>
		eEnevWindowCompute	windowsIsoNorm=eEnevWindowCompute.free;
		double				uw=1.4;
		double				g=(double)0.65;
		double				glazingUg=(double)1.1;
		double				frameUf=1.6;

		/// <summary>
		/// construct a new element with given default data
		/// </summary>
		/// <param name="baseObjectType">Type of the parent container</param>
		/// <param name="subType">Type identifier for the properties dependent on type of the parent container</param>
		public EnevWindowsProperties(Type baseObjectType, int subType)
			: base (baseObjectType, subType)
		{
		}

		/// <summary>
		/// Construct a new EnevWindowsProperties with given source
		/// </summary>
		/// <param name="source">Source EnevWindowsProperties</param>
		public EnevWindowsProperties(EnevWindowsProperties	source)
			: base(source)
		{
			// Copies only this class's fields; the base constructor has already taken the base
			// values from the source.
			CopyValuesFrom(source);
		}

		/// <summary>
		/// Construct a new EnevWindowsProperties with given source
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamingContext</param>
		protected EnevWindowsProperties(System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context) : base (info, context)
		{
			// All keys are read in one block, so a missing key in an older stream leaves that
			// field and every later one at its initializer (for example uw stays 1.4); the failure
			// is logged, not thrown.
			try
			{
				uw					=info.GetDouble("strUw");
				g					=info.GetDouble("strG");
				// The enum is boxed by AddValue, so it must be read back with GetValue and the
				// enum type, not with a GetDouble-style accessor.
				windowsIsoNorm		=(eEnevWindowCompute)info.GetValue("strWindowsIsoNorm", typeof(EnevWindowsProperties.eEnevWindowCompute));
				frameUf				=info.GetDouble("strFrameUf");
				glazingG			=info.GetDouble("strGlazingGg");
				glazingUg			=info.GetDouble("strGlazingUvalue");
				// Goes through the property setter, unlike the other fields; the setter only
				// assigns, so the result is the same.
				Obstacle			=info.GetDouble("strObstacle");
			}
			catch(Exception ex)
			{
				// Deserialization never fails here; the object is kept with partly restored
				// values.
				Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
			}
		}

		/// <summary>
		/// Get data for serialization
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamingContext</param>
		public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context)
		{
			// Base values go first so base and derived keys share one SerializationInfo; the keys
			// here must match those read in the deserialization constructor.
			base.GetObjectData(info, context);
			info.AddValue("strUw",				uw);
			info.AddValue("strG",				g);
			info.AddValue("strWindowsIsoNorm",	this.windowsIsoNorm);
			info.AddValue("strFrameUf",			this.frameUf);
			info.AddValue("strGlazingGg",		glazingG);
			info.AddValue("strGlazingUvalue",	glazingUg);
			info.AddValue("strObstacle",		obstacle);
		}

		/// <summary>
		/// Creates a deep copy of this EnevWindowsProperties
		/// </summary>
		/// <returns>A copy of this EnevWindowsProperties</returns>
		public override object Clone()
		{
			// Clone goes through the copy constructor, so every field copied in CopyInternal is
			// carried over.
			return new EnevWindowsProperties(this);
		}

		/// <summary>
		/// 静的コピー内部関数
		/// </summary>
		/// <param name="dest">先</param>
		/// <param name="src">もと</param>
		private static void CopyInternal(EnevWindowsProperties dest, EnevWindowsProperties src)
		{
			// Plain value assignments of doubles and an enum; both arguments are assumed non-null
			// by the callers.
			try
			{
				dest.uw					=src.uw;
				dest.g					=src.g;
				dest.windowsIsoNorm		=src.windowsIsoNorm;
				dest.frameUf			=src.frameUf;
				dest.glazingG			=src.glazingG;
				dest.glazingUg			=src.glazingUg;
				dest.obstacle			=src.obstacle;
			}
			catch(Exception ex)
			{
				Logging.Log(null, ex.StackTrace, LoggingType.Fatal);
			}
		}

		/// <summary>
		/// Copy values of this EnevWindows to given destination EnevWindows [Interface: ICopyable&lt;EnevWindows&gt;]
		/// </summary>
		/// <param name="destination">Destination EnevWindows</param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			// check for arguments
			if (destination == null)
				throw new BaseArgumentNullException("destination");

			// do nothing if destination is same instance as this
			if (object.ReferenceEquals(destination, this))
				return;

			// get cast to destination
			EnevWindowsProperties dest = destination as EnevWindowsProperties;
			// Only an EnevWindowsProperties (or subclass) is accepted; any other CyDialogData is
			// rejected before any value is changed.
			if (dest == null)
				throw new BaseArgumentException("strCastFailed", "destination");

			// call base
			base.CopyValuesTo(destination);

			// call internal static (fastest and safer so)
			CopyInternal(dest, this);
		}


		/// <summary>
		/// Add dialog pages for this instance to given args by firing also
		/// AddingDialogPages and AddedDialogPages event.
		/// </summary>
		/// <param name="args">Drawn args for adding pages</param>
		/// <returns>True if at least one page was added successfully</returns>
		/// <remarks>
		/// This method shall be called by the dialog manager only.
		/// </remarks>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			// init event
			AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);

			// fire special event - it suggests we only adding new info
			FireAddingDialogPages(e);

			// fire adding event
			FireAddedDialogPages(e);

			// return success
			return true;
		}

		/// <summary>
		/// Read defaults of current class instance
		/// </summary>
		/// <param name="eventArgs">Prepared CyDialogData eventArgs</param>
		/// <returns>True if succeeded</returns>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				// With no category nothing is read and false is returned, so the field
				// initializers stay in effect.
				CyConfigCategory cat = eventArgs.ConfigCategory;
				if (cat != null)
				{
					// The false argument looks the option up without creating it, so absent
					// defaults leave the current value unchanged.
					CyConfigOption opt = cat.Options["strUw", false];
					if (opt != null)
					{
						if (opt.Value != null)
							uw =(double)opt.Value;
					}
					opt = cat.Options["strG", false];
					if (opt != null)
					{
						if (opt.Value != null)
							g = (double)opt.Value;
					}
					opt = cat.Options["strWindowsIsoNorm", false];
					if (opt != null)
					{
						if (opt.Value != null)
							windowsIsoNorm = (EnevWindowsProperties.eEnevWindowCompute)opt.Value;
					}
					opt = cat.Options["strFrameUf", false];
					if (opt != null)
					{
						if (opt.Value != null)
							frameUf = (double)opt.Value;
					}

					opt = cat.Options["strGlazingGg", false];
					if (opt != null && opt.Value != null)
						glazingG =(double)opt.Value;
					
					opt = cat.Options["strGlazingUvalue", false];
					if (opt != null && opt.Value != null)
						glazingUg =(double)opt.Value;

					opt = cat.Options["strObstacle", false];
					if (opt != null && opt.Value != null)
						obstacle =(double)opt.Value;
				
					// True means the category existed, not that any option was found.
					return true;
				}
				return false;
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
				return false;
			}
		}

		/// <summary>
		/// Write Defaults for current dialog
		/// </summary>
		/// <param name="eventArgs">config category with options</param>
		/// <returns>True if succeeded</returns>
		/// <remarks>
		/// This method shall be called by the dialog manager only.
		/// </remarks>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				CyConfigCategory cat = eventArgs.ConfigCategory;
				if (cat != null)
				{
					// The true argument asks for the option to be created if absent.
					CyConfigOption opt = cat.Options["strUw", true];
					if (opt != null)
					{
						// The value is written only when the option already holds a value, so a
						// newly created option with a null value stays empty and is not saved.
						if (opt.Value != null)
							opt.Value =uw; 
					}
					opt = cat.Options["strG", true];
					if (opt != null)
					{
						if (opt.Value != null)
							opt.Value = g;
					}
					opt = cat.Options["strWindowsIsoNorm", true];
					if (opt != null && opt.Value != null)
						opt.Value =windowsIsoNorm;

					opt = cat.Options["strFrameUf", true];
					if (opt != null && opt.Value != null)
						opt.Value =frameUf;

					opt = cat.Options["strGlazingGg", true];
					if (opt != null)
					{
						if (opt.Value != null)
							opt.Value = glazingG;
					}
					opt = cat.Options["strGlazingUvalue", true];
					if (opt != null && opt.Value != null)
						opt.Value =glazingUg;

					opt = cat.Options["strObstacle", true];
					if (opt != null)
					{
						if (opt.Value != null)
							opt.Value = obstacle;
					}
					// Returns true even when some options were skipped because their value was
					// null.
					return true;
				}
				return false;
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
				return false;
			}
		}

		/// <summary>
		/// Specify which norm or standard is used to compute
		/// the coefficient U for the window. To ensure compatibility with the
		/// norm Din Iso 10077/2 your need to supply proper values for other Properties.
		/// If you want to use your own Values specify User input free.
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strEnevWindowsIsoNorm", AssignablePropertyType.Standard)]
		public eEnevWindowCompute WindowsIsoNorm
		{
			get { return windowsIsoNorm; }
			set { windowsIsoNorm = value; }
		}

		/// <summary>
		/// Coefficient u for the window take from the Catalog
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strEnevUw", AssignablePropertyType.Standard)]
		public double Uw
		{
			get { return uw; }
			set { uw = value; }
		}

		/// <summary>
		/// Coefficient g for the window take from the Catalog
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strEnevGw", AssignablePropertyType.Standard)]
		public double G
		{
			get { return g; }
			set { g = value; }
		}

		/// <summary>
		/// Coefficient u for the Glazing part of the window, this entry is only used if the specified method is not DIN_EN_ISO_10077
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strEnevUg", AssignablePropertyType.Standard)]
		public double GlazingUg
		{
			get { return glazingUg; }
			set { glazingUg = value; }
		}

		/// <summary>
		/// Coefficient g for the Glazing part of the window, this entry is only used if the specified method is not DIN_EN_ISO_10077
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strEnevGg", AssignablePropertyType.Standard)]
		public double GlazingG
		{
			get { return glazingG; }
			set { glazingG = value; }
		}

		/// <summary>
		/// Coefficient u for the frame part of the window, this entry is only used if the specified method is not DIN_EN_ISO_10077
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strEnevUf", AssignablePropertyType.Standard)]
		public double FrameUf
		{
			get { return frameUf; }
			set { frameUf = value; }
		}


		
		/// <summary>
		/// You may specify an obstacle for the external facing windows by supplying a F = 0,95
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strEnevObstacle", AssignablePropertyType.Standard)]
		public double Obstacle
		{
			get { return obstacle; }
			set { obstacle = value; }
		}
	}
}
