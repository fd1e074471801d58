using Brivelin.PrilaZo.Collections;


namespace Brivelin.CyAEC.Elements.Energy.Enev
{
	#region IEnevSuperLayerSection Interface

	/// <summary>
	/// Defines an interface for retrieving (not changing) properties of a <see cref="EnevSuperLayerSection"/> object. <seealso cref="EnevSuperLayerSection"/>
	/// </summary>
	public interface IEnevSuperLayerSection
	{
		#region Methods

		#endregion

		#region Properties

		/// <summary>
		/// Gets the List of Layer in section.
		/// <value>Layer List</value>
		/// </summary>

		BaseList<EnevSuperLayer> LayerList { get; }

		/// <summary>
		/// Gets percentage of layer in section.
		/// <value>Percentage</value>
		/// </summary>

		double Percentage { get; }

		#endregion
	}

	#endregion
}
