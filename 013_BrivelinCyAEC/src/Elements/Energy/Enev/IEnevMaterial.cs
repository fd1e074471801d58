using Brivelin.PrilaZo.Collections;

namespace Brivelin.CyAEC.Elements.Energy.Enev
{
	#region IEnevMaterial Interface

	/// <summary>
	/// Defines an interface for retrieving (not changing) properties of a <see cref="EnevMaterialProperties"/> object. <seealso cref="EnevMaterialProperties"/>
	/// </summary>
	public interface IEnevMaterial
	{
		#region Methods

		#endregion

		#region Properties

		/// <summary>
		/// Gets the materials name.
		/// <value>Name of Material</value>
		/// </summary>

		string MatName { get; }

		/// <summary>
		/// Gets the specific gravity of the material.
		/// <value>Specific Gravity</value>
		/// </summary>

		double SpecificGravity { get; }

		/// <summary>
		/// Gets the lamda value.
		/// <value>Lamda</value>
		/// </summary>

		double Lambda { get; }

		/// <summary>
		/// Gets the c value.
		/// <value>C</value>
		/// </summary>

		double C { get; }

		/// <summary>
		/// Gets the my min. value (compacity limits).
		/// <value>My Min.</value>
		/// </summary>

		double MyMin { get; }

		/// <summary>
		/// Gets the my max. value (compacity limits).
		/// <value>My Max.</value>
		/// </summary>

		double MyMax { get; }

		#endregion
	}

	#endregion
}
