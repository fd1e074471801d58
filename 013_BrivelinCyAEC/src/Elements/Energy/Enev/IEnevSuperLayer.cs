using Brivelin.PrilaZo.Collections;


namespace Brivelin.CyAEC.Elements.Energy.Enev
{
	#region IEnevSuperLayer Interface

	/// <summary>
	/// Defines an interface for retrieving (not changing) properties of a <see cref="EnevSuperLayerProperties"/> object. <seealso cref="EnevSuperLayerProperties"/>
	/// </summary>
	public interface IEnevSuperLayer
	{
		#region Methods

		#endregion

		#region Properties

		/// <summary>
		/// Gets the material.
		/// </summary>
		/// <value>Material</value>

		EnevMaterial Material { get; }

		/// <summary>
		/// Gets the thickness.
		/// </summary>
		/// <value>Thickness</value>

		double Thickness { get; }

		#endregion
	}

	#endregion
}
