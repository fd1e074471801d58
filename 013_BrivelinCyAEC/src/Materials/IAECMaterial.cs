using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.CyCore;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;


namespace Brivelin.CyAEC.Materials
{
	#region Interface IAECMaterial

	/// <summary>
	///	A property object for all AEC-Materials.
	/// </summary>
	public interface IAECMaterial: ICloneable, IDisposable, Brivelin.CyCore.IMaterialInfo
	{
		#region Methods

    /// <summary>
    /// Clones the visu material.
    /// </summary>
    void CloneVisuMaterial();

    /// <summary>
    /// Releases the clone of the visu material.
    /// </summary>
    void DisposeVisuMaterial();

		/// <summary>
		/// Updates all visu materials with the properties this IAECMaterial object contains.
		/// </summary>
		/// <param name="visuMaterials">The visu materials.</param>
		void UpdateVisuMaterials(MaterialList visuMaterials);

    /// <summary>
    /// Resets the visu material index.
    /// </summary>
    void ResetVisuMaterialIndex();

		#endregion

		#region Properties

    /// <summary>
    /// Gets the material GUID.
    /// </summary>
    System.Guid MaterialGuid { get; }
                               
		/// <summary>
		/// Gets or sets the name.
		/// </summary>
		/// <value>The name.</value>
    string Name { get; set; }

		/// <summary>
		/// Gets the token.
		/// </summary>
		/// <value>The token.</value>
    string Token { get; }

    /// <summary>
    /// Gets the visu material of this object.
    /// </summary>
    /// <value>The visu material.</value>
    IMaterial VisuMaterial { get; }

    /// <summary>
    /// Gets the visu material index.
    /// </summary>
    int VisuMaterialIndex { get; }

		/// <summary>
		/// Provides raw density.
		/// <value>Raw density</value>
		/// </summary>
		double RawDensity { get; }

		/// <summary>
		/// Provides weigth density.
		/// <value>Weigth Density</value>
		/// </summary>
		double WeightDensity { get; }

		/// <summary>
		/// Provides Thermal conductivity.
		/// <value>Thermal conductivity</value>
		/// </summary>
		double ThermalConductivity { get; }

    /// <summary>
    /// Provides Thermal conductivity in y-direction.
    /// <value>Thermal conductivity in y-direction</value>
    /// </summary>
    double ThermalConductivityY { get; }

    /// <summary>
    /// Provides Thermal conductivity in z-direction.
    /// <value>Thermal conductivity in z-direction</value>
    /// </summary>
    double ThermalConductivityZ { get; }

		/// <summary>
		/// Provides Specific Thermal capacity.
		/// <value> Specific thermal capacity</value>
		/// </summary>
		double SpecificThermalCapacity { get; }

		/// <summary>
		/// Provides diffusion resistance min.
		/// <value> Diffusion resistance min</value>
		/// </summary>
		double DiffusionResistanceMin { get; }
		
		/// <summary>
		/// Provides diffusion resistance max.
		/// <value> Diffusion resistance max</value>
		/// </summary>
		double DiffusionResistanceMax { get; }

		/// <summary>
		/// Provides compressive strength.
		/// <value> Compressive Strength </value>
		/// </summary>
		double CompressiveStrength { get; }
		
		/// <summary>
		/// Provides tensile strength.
		/// <value> Tensile Strength </value>
		/// </summary>
		double TensileStrength { get;}

		/// <summary>
		/// Provides yield point.
		/// <value>Yield Point </value>
		/// </summary>
		double YieldPoint { get;}

		/// <summary>
		/// Provides elastic modulus.
		/// <value> Elastic Modulus</value>
		/// </summary>
		double ElasticModulus { get;}

		/// <summary>
		/// Provides shear modulus.
		/// <value> Shear Modulus</value>
		/// </summary>
		double ShearModulus { get;}

		/// <summary>
		/// Provides poisson ratio.
		/// <value>Poisson Ratio</value>
		/// </summary>
		double PoissonRatio { get;}

		/// <summary>
		/// Provides temperature strain ratio.
		/// <value>Temperature Strain Ratio </value>
		/// </summary>
		double TemperatureStrainRatio { get;}

    /// <summary>
    /// Provides custom parameters (Ausnahmeregelungen).
    /// </summary>
    System.Collections.Hashtable CustomParameters { get; }

		#endregion
	}

	#endregion
}
