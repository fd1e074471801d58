/*
 * Holds one building material's name, token, thermal, moisture, mechanical and kind-of-use values,
 * and moves them between several stores. These are binary serialization (GetObjectData and the
 * SerializationInfo constructor), a per-item configuration category (ReadFromConfig and
 * WriteToConfig) and a defaults category (ReadDefaults and WriteDefaults). Every path handles the
 * same 18 fields under matching key names; only the config path keeps the name in the category's
 * ItemName. A field added in one path must also be added to the others, and to CopyValuesTo,
 * Equals and GetHashCode. Each loader treats missing data differently: deserialization derives Y
 * and Z from the main conductivity, config reading keeps prior values and reports false, and
 * defaults reading resets fields to zero. AddDialogPages attaches an editing page whose data
 * reference is this instance itself.
 */
using System;
using System.Reflection;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC.Materials
{
	/// <summary>
	/// Summary description for AECMaterialData.
	/// </summary>
	[Serializable]
	[Obfuscation(Exclude = true, ApplyToMembers = true)]

	public class AECMaterialData : CyDialogData, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Fields

		/// <summary>
		/// Name
		/// </summary>
		private string name;

		/// <summary>
		/// Schluesselzahl
		/// </summary>
		private string token;

		/// <summary>
		/// ref_density
		/// </summary>
		private double rawDensity;

		/// <summary>
		/// res_density
		/// </summary>
		private double weightDensity;

		/// <summary>
		/// ref_lambda
		/// </summary>
		private double thermalConductivity;

		/// <summary>
		/// ref_lambda
		/// </summary>
		private double thermalConductivityY;

		/// <summary>
		/// ref_lambda
		/// </summary>
		private double thermalConductivityZ;

		/// <summary>
		/// ref_c_p
		/// </summary>
		private double specificThermalCapacity;

		/// <summary>
		/// res_diff
		/// </summary>
		private double diffusionResistanceMin;

		/// <summary>
		/// res_diff_1
		/// </summary>
		private double diffusionResistanceMax;

		/// <summary>
		/// Druckfestigkeit in N/mm²
		/// </summary>
		private double compressiveStrength;

		/// <summary>
		/// Zugfestigkeit in N/mm²
		/// </summary>
		private double tensileStrength;

		/// <summary>
		/// Fliessgrenze in N/mm²
		/// </summary>
		private double yieldPoint;

		/// <summary>
		/// e-Modul N/mm²
		/// </summary>
		private double elasticModulus;

		/// <summary>
		/// G-Modul N/mm²
		/// </summary>
		private double shearModulus;

		/// <summary>
		/// nü
		/// </summary>
		private double poissonRatio;

		/// <summary>
		/// alpha_T
		/// </summary>
		private double temperatureStrainRatio;

		/// <summary>
		/// Material vs insulaion
		/// </summary>
		private eAECMaterialKindOfuse materialkindofuse;

		/// <summary>
		/// Empty token
		/// </summary>
		public const string EmptyToken = "-";

		#endregion

		#region Constructor
		/// <summary>
		/// Constructor
		/// </summary>
		public AECMaterialData(string name)
			: this(name, AECMaterialData.EmptyToken)
		{
			// Chains to the two-argument constructor with EmptyToken, so a material created from a
			// name alone carries the "-" token. Its numeric values stay 0, and its kind stays at
			// the enum's zero value until set.
			DataVersion = 3;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public AECMaterialData(string name, string token)
		{
			// Version 3 marks data that carries separate Y and Z conductivities; the
			// deserialization constructor compares the stored version against 2 to decide whether
			// to look for them.
			base.DataVersion = 3;
			// Name and token are stored as given; keep both non-null, because GetHashCode calls
			// GetHashCode on them directly.
			this.name = name;
			this.token = token;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="source"></param>
		public AECMaterialData(AECMaterialData source)
			: base(source)
		{
			// Clone builds its copy through this constructor: the base copy runs first, then the
			// material values are taken from source through CopyValuesFrom.
			this.CopyValuesFrom(source);
		}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public AECMaterialData(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Keys read here must match the ones GetObjectData writes. For these unguarded reads,
			// a key missing from the stream makes GetValue throw a SerializationException, so
			// deserialization fails.
			name = (string)info.GetValue("Name", typeof(string));
			token = (string)info.GetValue("Token", typeof(string));
			rawDensity = (double)info.GetValue("RawDensity", typeof(double));
			weightDensity = (double)info.GetValue("WeightDensity", typeof(double));
			thermalConductivity = (double)info.GetValue("ThermalConductivity", typeof(double));
			// DataVersion has been restored from the stream by the base constructor, so this branch
			// follows the stored version; streams with version 3 or higher that lack the Y and Z
			// entries fall back to the main conductivity through the catch below.
			if (DataVersion > 2)
			{
				try
				{
					// Example: a version 3 stream with ThermalConductivity 0.035 but no Y entry
					// throws on the first read and lands in the catch. Y and Z both become 0.035,
					// even if a Z value was stored.
					thermalConductivityY = (double)info.GetValue("ThermalConductivityY", typeof(double));
					thermalConductivityZ = (double)info.GetValue("ThermalConductivityZ", typeof(double));
				}
				catch
				{
					thermalConductivityY = thermalConductivity;
					thermalConductivityZ = thermalConductivity;
				}
			}
			else
			{
				// For version 2 or lower the Y and Z keys are not looked up at all, and the
				// material is treated as isotropic: a stored conductivity of 0.8 gives 0.8 in all
				// three directions.
				thermalConductivityY = thermalConductivity;
				thermalConductivityZ = thermalConductivity;
			}

			// These reads are unguarded for every version, so even a version 1 stream must contain
			// all of them.
			specificThermalCapacity = (double)info.GetValue("SpecificThermalCapacity", typeof(double));
			diffusionResistanceMin = (double)info.GetValue("DiffusionResistanceMin", typeof(double));
			diffusionResistanceMax = (double)info.GetValue("DiffusionResistanceMax", typeof(double));
			compressiveStrength = (double)info.GetValue("CompressiveStrength", typeof(double));
			tensileStrength = (double)info.GetValue("TensileStrength", typeof(double));
			yieldPoint = (double)info.GetValue("YieldPoint", typeof(double));
			elasticModulus = (double)info.GetValue("ElasticModulus", typeof(double));
			shearModulus = (double)info.GetValue("ShearModulus", typeof(double));
			poissonRatio = (double)info.GetValue("PoissonRatio", typeof(double));
			temperatureStrainRatio = (double)info.GetValue("TemperatureStrainRatio", typeof(double));
            // Kind of use is only read from version 2 on. So a version 2 stream reads its kind but
            // copies conductivity into Y and Z, while a version 3 stream reads both.
            if (DataVersion < 2)
			{
				materialkindofuse = eAECMaterialKindOfuse.material;
			}
			else
			{
				try
				{
					materialkindofuse = (eAECMaterialKindOfuse)info.GetValue("MaterialKindOfUse", typeof(eAECMaterialKindOfuse));
				}
				catch
				{
					// A key that is missing, or present but not convertible to the enum, ends here
					// and falls back to material instead of failing the whole load.
					materialkindofuse = eAECMaterialKindOfuse.material;
				}
			}
		}
		#endregion

		#region Properties
		/// <summary>
		/// Name
		/// </summary>
		public string Name
		{
			get
			{
				return name;
			}
			// Setters store the value exactly as given, with no validation. The config category's
			// ItemName only follows a new name on the next WriteToConfig.
			set
			{
				name = value;
			}
		}

		/// <summary>
		/// Kennzeichnung
		/// </summary>
		public string Token
		{
			get
			{
				return token;
			}
			set
			{
				token = value;
			}
		}

		/// <summary>
		/// Rohdichte in kg/m³
		/// </summary>
		public double RawDensity
		{
			get
			{
				return rawDensity;
			}
			set
			{
				rawDensity = value;
			}
		}

		/// <summary>
		/// rechnerische Rohdichte in kg/m³
		/// </summary>
		public double WeightDensity
		{
			get
			{
				return weightDensity;
			}
			set
			{
				weightDensity = value;
			}
		}

		/// <summary>
		/// Wärmeleitfähigkeit in (W/(m·K)
		/// </summary>
		public double ThermalConductivity
		{
			get
			{
				return thermalConductivity;
			}
			// Setting the main conductivity leaves Y and Z unchanged; only deserialization of
			// version 2 or older streams copies it into them.
			set
			{
				thermalConductivity = value;
			}
		}

		/// <summary>
		/// Wärmeleitfähigkeit in (W/(m·K)
		/// </summary>
		public double ThermalConductivityY
		{
			get
			{
				return thermalConductivityY;
			}
			set
			{
				thermalConductivityY = value;
			}
		}

		/// <summary>
		/// Wärmeleitfähigkeit in (W/(m·K)
		/// </summary>
		public double ThermalConductivityZ
		{
			get
			{
				return thermalConductivityZ;
			}
			set
			{
				thermalConductivityZ = value;
			}
		}

		/// <summary>
		/// spezifische Wärmespeicherkapazität in J/(kg·K)
		/// </summary>
		public double SpecificThermalCapacity
		{
			get
			{
				return specificThermalCapacity;
			}
			set
			{
				specificThermalCapacity = value;
			}
		}

		/// <summary>
		/// Wasserdampfdiffusionswiderstandszahl
		/// </summary>
		public double DiffusionResistanceMin
		{
			get
			{
				return diffusionResistanceMin;
			}
			// Nothing keeps Min at or below Max; each setter stores its value independently of the
			// other.
			set
			{
				diffusionResistanceMin = value;
			}
		}

		/// <summary>
		/// Wasserdampfdiffusionswiderstandszahl, 2. Wert - falls der Baustoff zwei Werte besitzt
		/// </summary>
		public double DiffusionResistanceMax
		{
			get
			{
				return diffusionResistanceMax;
			}
			set
			{
				diffusionResistanceMax = value;
			}
		}

		/// <summary>
		/// Druckfestigkeit in N/mm²
		/// </summary>
		public double CompressiveStrength
		{
			get
			{
				return compressiveStrength;
			}
			set
			{
				compressiveStrength = value;
			}
		}

		/// <summary>
		/// Zugfestigkeit in N/mm²
		/// </summary>
		public double TensileStrength
		{
			get
			{
				return tensileStrength;
			}
			set
			{
				tensileStrength = value;
			}
		}

		/// <summary>
		/// Fliessgrenze in N/mm²
		/// </summary>
		public double YieldPoint
		{
			get
			{
				return yieldPoint;
			}
			set
			{
				yieldPoint = value;
			}
		}

		/// <summary>
		/// e-Modul N/mm²
		/// </summary>
		public double ElasticModulus
		{
			get
			{
				return elasticModulus;
			}
			set
			{
				elasticModulus = value;
			}
		}

		/// <summary>
		/// G-Modul N/mm²
		/// </summary>
		public double ShearModulus
		{
			get
			{
				return shearModulus;
			}
			set
			{
				shearModulus = value;
			}
		}

		/// <summary>
		/// nü
		/// </summary>
		public double PoissonRatio
		{
			get
			{
				return poissonRatio;
			}
			set
			{
				poissonRatio = value;
			}
		}

		/// <summary>
		/// alpha_T
		/// </summary>
		public double TemperatureStrainRatio
		{
			get
			{
				return temperatureStrainRatio;
			}
			set
			{
				temperatureStrainRatio = value;
			}
		}

		/// <summary>
		/// Material vs insulaion
		/// </summary>
		public eAECMaterialKindOfuse MaterialKindOfUse
		{
			get
			{
				return materialkindofuse;
			}
			// Any value of the enum type is accepted, including numeric values cast to it that
			// match no named member.
			set
			{
				materialkindofuse = value;
			}
		}

		#endregion

		#region Methods

		#region IDataConfigurable			Methods

		/// <summary>
		/// Read the data for this CyDialogDataImplementation from CyConfigCategory.
		/// </summary>
		/// <param name="configCategory">
		/// CyConfigCategory where the data is stored.
		/// </param>
		/// <returns>
		/// True if all data could be read.
		/// </returns>
		public bool ReadFromConfig(CyConfigCategory configCategory)
		{
			try
			{
				// A null or empty category counts as failure before any field is touched, so the
				// object keeps all of its current values.
				if (configCategory == null || configCategory.Options.Count < 1)
				{
					return false;
				}

				CyConfigOption option = null;
				bool success = true;

				// The name comes from the category's item name rather than from an option,
				// matching WriteToConfig, which writes it back there.
				this.name = configCategory.ItemName;

				// Each option below follows one rule: if present and non-null it sets its field,
				// otherwise the field keeps its previous value and the result turns false. Reading
				// still goes on, so one gap does not block the rest.
				option = configCategory.Options["Token"];
				if (option != null && option.Value != null)
				{
					token = (string)option.Value;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["RawDensity"];
				if (option != null && option.Value != null)
				{
					// The unboxing cast needs a stored double. A value boxed as another type, such
					// as an int, throws InvalidCastException, which the catch logs and turns into
					// false, with earlier fields already overwritten.
					rawDensity = (double)option.Value;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["WeightDensity"];
				if (option != null && option.Value != null)
				{
					weightDensity = (double)option.Value;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["ThermalConductivity"];
				if (option != null && option.Value != null)
				{
					thermalConductivity = (double)option.Value;
				}
				else
				{
					success = false;
				}

				// Unlike deserialization, a missing Y or Z here is not filled from the main
				// conductivity; the field keeps whatever it held before.
				option = configCategory.Options["ThermalConductivityY"];
				if (option != null && option.Value != null)
				{
					thermalConductivityY = (double)option.Value;
				}
				else
				{
					success = false;
				}
				option = configCategory.Options["ThermalConductivityZ"];
				if (option != null && option.Value != null)
				{
					thermalConductivityZ = (double)option.Value;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["SpecificThermalCapacity"];
				if (option != null && option.Value != null)
				{
					specificThermalCapacity = (double)option.Value;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["DiffusionResistanceMin"];
				if (option != null && option.Value != null)
				{
					diffusionResistanceMin = (double)option.Value;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["DiffusionResistanceMax"];
				if (option != null && option.Value != null)
				{
					diffusionResistanceMax = (double)option.Value;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["CompressiveStrength"];
				if (option != null && option.Value != null)
				{
					compressiveStrength = (double)option.Value;
				}
				else
				{
					success = false;
				}
				option = configCategory.Options["TensileStrength"];
				if (option != null && option.Value != null)
				{
					tensileStrength = (double)option.Value;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["YieldPoint"];
				if (option != null && option.Value != null)
				{
					yieldPoint = (double)option.Value;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["ElasticModulus"];
				if (option != null && option.Value != null)
				{
					elasticModulus = (double)option.Value;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["ShearModulus"];
				if (option != null && option.Value != null)
				{
					shearModulus = (double)option.Value;
				}
				else
				{
					success = false;
				}
				option = configCategory.Options["PoissonRatio"];
				if (option != null && option.Value != null)
				{
					poissonRatio = (double)option.Value;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["TemperatureStrainRatio"];
				if (option != null && option.Value != null)
				{
					temperatureStrainRatio = (double)option.Value;
				}
				else
				{
					success = false;
				}

				// Kind of use is optional here and is looked up with the same two-argument form
				// the writers use. A missing, null or blank value falls back to material, and
				// neither case changes the result.
				option = configCategory.Options["MaterialKindOfUse", true];
				if (option != null && option.Value != null && option.Value.ToString() != string.Empty)
				{
					materialkindofuse = (eAECMaterialKindOfuse)option.Value;
				}
				else
				{
					materialkindofuse = eAECMaterialKindOfuse.material;
				}

				// Example: a category holding every option except ShearModulus leaves all other
				// fields updated and shearModulus unchanged, and returns false.
				return success;
			}
			catch (Exception ex)
			{
				// Only the stack trace is logged, not the exception message; the caller sees only
				// false.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Write the data of this CyDialogDataImplementation to a CyConfigCategory.
		/// </summary>
		/// <param name="configCategory">
		/// CyConfigCategory where the data is stored.
		/// </param>
		/// <returns>
		/// True if all data could be written.
		/// </returns>
		public bool WriteToConfig(CyConfigCategory configCategory)
		{
			try
			{
				// Unlike ReadFromConfig, a category with no options is not rejected here.
				if (configCategory == null)
				{
					return false;
				}

				CyConfigOption option = null;
				bool success = true;

				configCategory.ItemName = name;

				// The result turns false for any option the indexer does not return, but the
				// remaining options are still written.
				option = configCategory.Options["Token", true];
				if (option != null)
				{
					option.Value = token;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["RawDensity", true];
				if (option != null)
				{
					option.Value = rawDensity;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["WeightDensity", true];
				if (option != null)
				{
					option.Value = weightDensity;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["ThermalConductivity", true];
				if (option != null)
				{
					option.Value = thermalConductivity;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["ThermalConductivityY", true];
				if (option != null)
				{
					option.Value = thermalConductivityY;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["ThermalConductivityZ", true];
				if (option != null)
				{
					option.Value = thermalConductivityZ;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["SpecificThermalCapacity", true];
				if (option != null)
				{
					option.Value = specificThermalCapacity;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["DiffusionResistanceMin", true];
				if (option != null)
				{
					option.Value = diffusionResistanceMin;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["DiffusionResistanceMax", true];
				if (option != null)
				{
					option.Value = diffusionResistanceMax;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["CompressiveStrength", true];
				if (option != null)
				{
					option.Value = compressiveStrength;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["TensileStrength", true];
				if (option != null)
				{
					option.Value = tensileStrength;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["YieldPoint", true];
				if (option != null)
				{
					option.Value = yieldPoint;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["ElasticModulus", true];
				if (option != null)
				{
					option.Value = elasticModulus;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["ShearModulus", true];
				if (option != null)
				{
					option.Value = shearModulus;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["PoissonRatio", true];
				if (option != null)
				{
					option.Value = poissonRatio;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["TemperatureStrainRatio", true];
				if (option != null)
				{
					option.Value = temperatureStrainRatio;
				}
				else
				{
					success = false;
				}

				option = configCategory.Options["MaterialKindOfUse", true];			 
				if (option != null)
				{
					// Stores the enum value itself, which ReadFromConfig and ReadDefaults cast
					// straight back to the enum type.
					option.Value = materialkindofuse;
				}
				else
				{
					success = false;
				}

				// No PersistChanges call is made here, unlike WriteDefaults, which returns the
				// result of persisting.
				return success;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}
		}

		#endregion

		/// <summary>
		/// Copy the values of this object to the destination object.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			// A null destination throws and a self-copy does nothing. A destination of any other
			// CyDialogData type is returned from silently, so callers cannot tell a skipped copy
			// from a completed one.
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}

			if (destination == this)
			{
				return;
			}

			AECMaterialData destCast = destination as AECMaterialData;
			if (destCast == null)
			{
				return;
			}

			// All 18 material fields are copied by plain assignment; the two strings end up
			// shared, which is harmless because strings are immutable.
			destCast.name = name;
			destCast.token = token;
			destCast.rawDensity = rawDensity;
			destCast.weightDensity = weightDensity;
			destCast.thermalConductivity = thermalConductivity;
			destCast.thermalConductivityY = thermalConductivityY;
			destCast.thermalConductivityZ = thermalConductivityZ;
			destCast.specificThermalCapacity = specificThermalCapacity;
			destCast.diffusionResistanceMin = diffusionResistanceMin;
			destCast.diffusionResistanceMax = diffusionResistanceMax;
			destCast.compressiveStrength = compressiveStrength;
			destCast.tensileStrength = tensileStrength;
			destCast.yieldPoint = yieldPoint;
			destCast.elasticModulus = elasticModulus;
			destCast.shearModulus = shearModulus;
			destCast.poissonRatio = poissonRatio;
			destCast.temperatureStrainRatio = temperatureStrainRatio;
			destCast.materialkindofuse = materialkindofuse;
		}

		#region ICyDialogPageProvider		Methods

		/// <summary>
		/// Create and add dialog pages to the given container.
		/// </summary>
		/// <param name="args">
		/// An CyDialogPageArgs object containing all information about the calling context.
		/// </param>
		/// <returns>
		/// Whether the dialog pages were successfully added or not.
		/// </returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
			{
				return false;
			}

			// The page gets this instance as its data reference, not a copy.
			AECMaterialDataPage page = new AECMaterialDataPage(true);
			page.SetDataReference(this);

			// Only the list image is loaded; the tree image is left empty.
			page.ListImage = (System.Drawing.Image)ResourceHelper.LoadBitmap("Page.bmp");
            page.TreeImage = null;

			// When the caller supplies a parent node the page is nested under it; otherwise it
			// goes at the container's top level.
			if (args.ParentPageNode != null)
			{
				args.ParentPageNode.PageNodes.Add(page);
			}
			else
			{
				args.PageContainer.PageNodes.Add(page);
			}

			return true;
		}

		#endregion	// ICyDialogPageProvider
		#region ICyDialogDefaultsProvider	Methods

		/// <summary>
		/// Read the defaults from the configuration.
		/// </summary>
		/// <param name="eventArgs">
		/// A CyDialogDefaultsEventArgs object specifying the configuration to read from.
		/// </param>
		/// <returns>
		/// Whether the defaults could be read or not.
		/// </returns>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				// A null eventArgs throws at this access; the catch logs it and the method returns
				// false.
				CyConfigCategory category = eventArgs.ConfigCategory;
				if (category == null)
				{
					return false;
				}

				// Each option below resets its field when absent: strings to empty, numbers to 0,
				// kind to material. So reading from an empty category clears the object instead of
				// keeping prior values as ReadFromConfig does.
				CyConfigOption option = category.Options["Name"];
				if (option != null && option.Value != null)
				{
					name = (string)option.Value;
				}
				else
				{
					name = string.Empty;
				}

				option = category.Options["Token"];
				if (option != null && option.Value != null)
				{
					token = (string)option.Value;
				}
				else
				{
					// The fallback token here is empty, not the EmptyToken that the name-only
					// constructor uses.
					token = string.Empty;
				}

				option = category.Options["RawDensity"];
				if (option != null && option.Value != null)
				{
					rawDensity = (double)option.Value;
				}
				else
				{
					rawDensity = 0;
				}

				option = category.Options["WeightDensity"];
				if (option != null && option.Value != null)
				{
					weightDensity = (double)option.Value;
				}
				else
				{
					weightDensity = 0;
				}

				option = category.Options["ThermalConductivity"];
				if (option != null && option.Value != null)
				{
					thermalConductivity = (double)option.Value;
				}
				else
				{
					thermalConductivity = 0;
				}

				option = category.Options["ThermalConductivityY"];
				if (option != null && option.Value != null)
				{
					thermalConductivityY = (double)option.Value;
				}
				else
				{
					thermalConductivityY = 0;
				}

				option = category.Options["ThermalConductivityZ"];
				if (option != null && option.Value != null)
				{
					thermalConductivityZ = (double)option.Value;
				}
				else
				{
					thermalConductivityZ = 0;
				}

				option = category.Options["SpecificThermalCapacity"];
				if (option != null && option.Value != null)
				{
					specificThermalCapacity = (double)option.Value;
				}
				else
				{
					specificThermalCapacity = 0;
				}

				option = category.Options["DiffusionResistanceMin"];
				if (option != null && option.Value != null)
				{
					diffusionResistanceMin = (double)option.Value;
				}
				else
				{
					diffusionResistanceMin = 0;
				}

				option = category.Options["DiffusionResistanceMax"];
				if (option != null && option.Value != null)
				{
					diffusionResistanceMax = (double)option.Value;
				}
				else
				{
					diffusionResistanceMax = 0;
				}

				option = category.Options["CompressiveStrength"];
				if (option != null && option.Value != null)
				{
					compressiveStrength = (double)option.Value;
				}
				else
				{
					compressiveStrength = 0;
				}

				option = category.Options["TensileStrength"];
				if (option != null && option.Value != null)
				{
					tensileStrength = (double)option.Value;
				}
				else
				{
					tensileStrength = 0;
				}

				option = category.Options["YieldPoint"];
				if (option != null && option.Value != null)
				{
					yieldPoint = (double)option.Value;
				}
				else
				{
					yieldPoint = 0;
				}

				option = category.Options["ElasticModulus"];
				if (option != null && option.Value != null)
				{
					elasticModulus = (double)option.Value;
				}
				else
				{
					elasticModulus = 0;
				}

				option = category.Options["ShearModulus"];
				if (option != null && option.Value != null)
				{
					shearModulus = (double)option.Value;
				}
				else
				{
					shearModulus = 0;
				}

				option = category.Options["PoissonRatio"];
				if (option != null && option.Value != null)
				{
					poissonRatio = (double)option.Value;
				}
				else
				{
					poissonRatio = 0;
				}

				option = category.Options["TemperatureStrainRatio"];
				if (option != null && option.Value != null)
				{
					temperatureStrainRatio = (double)option.Value;
				}
				else
				{
					temperatureStrainRatio = 0;
				}

				option = category.Options["MaterialKindOfUse"];
				if (option != null && option.Value != null)
				{
					materialkindofuse = (eAECMaterialKindOfuse)option.Value;
				}
				else
				{
					materialkindofuse = eAECMaterialKindOfuse.material;
				}

				// Returns true whenever the category exists and no cast throws, however many
				// options were missing.
				return true;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Write the defaults to the configuration.
		/// </summary>
		/// <param name="eventArgs">
		/// A CyDialogDefaultsEventArgs object specifying the configuration to write to.
		/// </param>
		/// <returns>
		/// Whether the defaults could be written or not.
		/// </returns>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				CyConfigCategory category = eventArgs.ConfigCategory;
				if (category == null)
				{
					return false;
				}

				// Options the indexer does not return are skipped without any effect on the
				// result; only PersistChanges decides it.
				CyConfigOption option = category.Options["Name", true];
				if (option != null)
				{
					option.Value = name;
				}

				option = category.Options["Token", true];
				if (option != null)
				{
					option.Value = token;
				}

				option = category.Options["RawDensity", true];
				if (option != null)
				{
					option.Value = rawDensity;
				}

				option = category.Options["WeightDensity", true];
				if (option != null)
				{
					option.Value = weightDensity;
				}

				option = category.Options["ThermalConductivity", true];
				if (option != null)
				{
					option.Value = thermalConductivity;
				}

				option = category.Options["ThermalConductivityY", true];
				if (option != null)
				{
					option.Value = thermalConductivityY;
				}

				option = category.Options["ThermalConductivityZ", true];
				if (option != null)
				{
					option.Value = thermalConductivityZ;
				}

				option = category.Options["SpecificThermalCapacity", true];
				if (option != null)
				{
					option.Value = specificThermalCapacity;
				}

				option = category.Options["DiffusionResistanceMin", true];
				if (option != null)
				{
					option.Value = diffusionResistanceMin;
				}

				option = category.Options["DiffusionResistanceMax", true];
				if (option != null)
				{
					option.Value = diffusionResistanceMax;
				}

				option = category.Options["CompressiveStrength", true];
				if (option != null)
				{
					option.Value = compressiveStrength;
				}

				option = category.Options["TensileStrength", true];
				if (option != null)
				{
					option.Value = tensileStrength;
				}

				option = category.Options["YieldPoint", true];
				if (option != null)
				{
					option.Value = yieldPoint;
				}

				option = category.Options["ElasticModulus", true];
				if (option != null)
				{
					option.Value = elasticModulus;
				}

				option = category.Options["ShearModulus", true];
				if (option != null)
				{
					option.Value = shearModulus;
				}

				option = category.Options["PoissonRatio", true];
				if (option != null)
				{
					option.Value = poissonRatio;
				}

				option = category.Options["TemperatureStrainRatio", true];
				if (option != null)
				{
					option.Value = temperatureStrainRatio;
				}

				option = category.Options["MaterialKindOfUse", true];
				if (option != null)
				{
					option.Value = materialkindofuse;
				}

				// The return value of PersistChanges becomes the method's result, so a failed save
				// reports false even when every option was set.
				return category.Configuration.PersistChanges();
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}
		}
		#endregion	// ICyDialogDefaultsProvider

		/// <summary>
		/// Called by the system when the object is serialized.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The base writes its own entries first, including the version the deserialization
			// constructor later branches on.
			base.GetObjectData(info, context);
			
			info.AddValue("Name", name);
			info.AddValue("Token", token);
			info.AddValue("RawDensity", rawDensity);
			info.AddValue("WeightDensity", weightDensity);
			info.AddValue("ThermalConductivity", thermalConductivity);
			// Y, Z and the kind are always written, so a stream produced here has every key that
			// the version 3 branch reads.
			info.AddValue("ThermalConductivityY", thermalConductivityY);
			info.AddValue("ThermalConductivityZ", thermalConductivityZ);
			info.AddValue("SpecificThermalCapacity", specificThermalCapacity);
			info.AddValue("DiffusionResistanceMin", diffusionResistanceMin);
			info.AddValue("DiffusionResistanceMax", diffusionResistanceMax);
			info.AddValue("CompressiveStrength", compressiveStrength);
			info.AddValue("TensileStrength", tensileStrength);
			info.AddValue("YieldPoint", yieldPoint);
			info.AddValue("ElasticModulus", elasticModulus);
			info.AddValue("ShearModulus", shearModulus);
			info.AddValue("PoissonRatio", poissonRatio);
			info.AddValue("TemperatureStrainRatio", temperatureStrainRatio);
			info.AddValue("MaterialKindOfUse", materialkindofuse);
		}

		/// <summary>
		/// Clone the material data.
		/// </summary>
		/// <returns>
		/// ICloneable for the new material data.
		/// </returns>
		public override object Clone()
		{
			// The copy is always of type AECMaterialData, even when Clone is called on an instance
			// of a derived type.
			return new AECMaterialData(this);
		}
		#endregion

		#region Equals	and	GetHashcode
		/// <summary>
		/// Tests if the to objects are equal 
		/// </summary>
		public static bool operator ==(AECMaterialData mat1, AECMaterialData mat2)
		{
			// Reference equality covers both the same instance and both null. The casts to object
			// in the next test keep the null checks from recursing into this operator.
			if (object.ReferenceEquals(mat1, mat2))
				return true;

			if ((object)mat1 == null ||
				(object)mat2 == null)
				return false;

			// Example: two distinct instances with matching fields compare equal through Equals,
			// while an instance compared with null compares unequal.
			return mat1.Equals(mat2);
		}
		/// <summary>
		/// Tests if the to objects are not equal 
		/// </summary>
		public static bool operator !=(AECMaterialData mat1, AECMaterialData mat2)
		{
			// Defined as the negation of ==, so both operators agree in every case, including
			// nulls.
			return !(mat1 == mat2);
		}

		/// <summary>
		/// Tests if the current object and the given one are equal.
		/// </summary>
		/// <remarks>
		/// This methods checks for the type of the given object.
		/// If it is not a <see cref="AECMaterialData" /> the test fails.
		/// In this case the method returns <b>false</b> independingly from the state of the current object.
		/// </remarks>
		public override bool Equals(object obj)
		{
			try
			{
				if (obj == null)
				{
					return false;
				}

				// The as cast yields null for any other type, including other CyDialogData types,
				// which then fall through to the final false.
				AECMaterialData theOther = obj as AECMaterialData;
				if (theOther != null)
				{
					// Name and token use String.Compare's default culture-sensitive,
					// case-sensitive comparison. Numbers go through CyMath.Util.NearEqual rather
					// than exact ==, and the && chain stops at the first field that differs.
					return
						String.Compare(theOther.name, name) == 0 &&
						String.Compare(theOther.token, token) == 0 &&
						CyMath.Util.NearEqual(theOther.rawDensity, rawDensity) &&
						CyMath.Util.NearEqual(theOther.weightDensity, weightDensity) &&
						CyMath.Util.NearEqual(theOther.thermalConductivity, thermalConductivity) &&
						CyMath.Util.NearEqual(theOther.thermalConductivityY, thermalConductivityY) &&
						CyMath.Util.NearEqual(theOther.thermalConductivityZ, thermalConductivityZ) &&
						CyMath.Util.NearEqual(theOther.specificThermalCapacity, specificThermalCapacity) &&
						CyMath.Util.NearEqual(theOther.diffusionResistanceMin, diffusionResistanceMin) &&
						CyMath.Util.NearEqual(theOther.diffusionResistanceMax, diffusionResistanceMax) &&
						CyMath.Util.NearEqual(theOther.compressiveStrength, compressiveStrength) &&
						CyMath.Util.NearEqual(theOther.tensileStrength, tensileStrength) &&
						CyMath.Util.NearEqual(theOther.yieldPoint, yieldPoint) &&
						CyMath.Util.NearEqual(theOther.elasticModulus, elasticModulus) &&
						CyMath.Util.NearEqual(theOther.shearModulus, shearModulus) &&
						CyMath.Util.NearEqual(theOther.poissonRatio, poissonRatio) &&
						CyMath.Util.NearEqual(theOther.temperatureStrainRatio, temperatureStrainRatio) &&
						 object.Equals(theOther.materialkindofuse, materialkindofuse);
				}

				return false;
			}
			catch (Exception ex)
			{
				// Any exception raised during comparison is logged and reported as inequality
				// rather than passed to the caller.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Hash function which uses XOR to combine all values.
		/// </summary>
		public override int GetHashCode()
		{
			// XORs the hashes of all 18 fields. A null name or token throws NullReferenceException
			// here, so both must be set before the object is placed in a hashed collection.
			return	this.name.GetHashCode()
				^	this.token.GetHashCode()
				^	this.rawDensity.GetHashCode()
				^	this.weightDensity.GetHashCode()
				^	this.thermalConductivity.GetHashCode()
				^	this.thermalConductivityY.GetHashCode()
				^	this.thermalConductivityZ.GetHashCode()
				^	this.specificThermalCapacity.GetHashCode()
				^	this.diffusionResistanceMin.GetHashCode()
				^	this.diffusionResistanceMax.GetHashCode()
				^	this.compressiveStrength.GetHashCode()
				^	this.tensileStrength.GetHashCode()
				^	this.yieldPoint.GetHashCode()
				^	this.elasticModulus.GetHashCode()
				^	this.shearModulus.GetHashCode()
				^	this.poissonRatio.GetHashCode()
				^	this.temperatureStrainRatio.GetHashCode()
				^	this.materialkindofuse.GetHashCode();
		}
	   #endregion
	}
}
