using System;
using Brivelin.PrilaZo.Collections;
using Brivelin.CyAEC.Elements.Energy.Enev;

namespace Brivelin.CyAEC.Elements.Energy.Enev
{
	#region eEnevSuperstructureType Enum
	/// <summary>
	/// Enum of eEnevSuperstructureType tpyes
	/// </summary>
	
	public enum eEnevSuperstructureType
	{
			/// <summary>
			/// nothing
			/// </summary>
		nothing,
			/// <summary>
			/// outerWall
			/// </summary>
		outerWall,									//Au√üenwand
			/// <summary>
			/// innerWall
			/// </summary>
		innerWall,									//interner Wandtyp
			/// <summary>
			/// wallToSill
			/// </summary>
		wallToSill,									//Wand zu Pfosten
			/// <summary>
			/// basementWall
			/// </summary>
		basementWall,								//Wand gegen Erdreich
			/// <summary>
			/// wallToUnheatedZone
			/// </summary>
		wallToUnheatedZone,							//Wand zu unbeheizter Zone
			/// <summary>
			/// basementCeiling
			/// </summary>
		basementCeiling,							//Decke zu unbeheiztem Keller
			/// <summary>
			/// soleToEarth
			/// </summary>
		soleToEarth,								//Sohle gegen Erdreich
			/// <summary>
			/// soleToSpace
			/// </summary>
		soleToSpace,								//Sohle zu unbeheiztem Raum
			/// <summary>
			/// ceiling
			/// </summary>
		ceiling,									//Decke unbeheizter Dachraum
			/// <summary>
			/// ceilingToOutsideAirTop
			/// </summary>
		ceilingToOutsideAirTop,						//Decke gegen Au√üenluft Dach (Oben) 
			/// <summary>
			/// ceilingToOutsideAirBottom
			/// </summary>
		ceilingToOutsideAirBottom,					//Decke gegen Au√üenluft Dach (Unten) 
			/// <summary>
			/// ceilingToUnheatedVolumeTop
			/// </summary>
		ceilingToUnheatedVolumeTop,					//Decke zu Dach unbeheiztem Raum (Oben)
			/// <summary>
			/// ceilingToUnheatedVolumeBottom
			/// </summary>
		ceilingToUnheatedVolumeBottom,				//Decke zu Dach unbeheiztem Raum (Unten)
			/// <summary>
			/// ceilingToUnheatedRoofVolume
			/// </summary>
		ceilingToUnheatedRoofVolume,				//Decke gegen unbeheizten Spitzboden Dach
			/// <summary>
			/// roof
			/// </summary>
		roof										//Dach (Angle: 30~40¬∞)
	}

	#endregion

	#region IEnevSuperstructure Interface

	/// <summary>
	/// Defines an interface for retrieving (not changing) properties of a <see cref="EnevSuperstructureProperties"/> object. <seealso cref="EnevSuperstructureProperties"/>
	/// </summary>
	public interface IEnevSuperstructure
	{
		#region Methods

		#endregion

		#region Properties

		/// <summary>
		/// Gets the name of the construction.
		/// <value>Name</value>
		/// </summary>

		string Name { get; }

		/// <summary>
		/// Gets the U value.
		/// <value>U value</value>
		/// </summary>

		double UWert { get; }

		/// <summary>
		/// Gets the value of the resistance.
		/// <value>Resistance</value>
		/// </summary>
		double RsiValue { get; }

		/// <summary>
		/// Gets the value of the resistance outside.
		/// <value>Resistance outside</value>
		/// </summary>
		double RseValue { get; }

		/// <summary>
		/// Gets a list of sections.
		/// <value>Section List </value>
		/// </summary>

		BaseList<EnevSuperLayerSection> SectionList { get; }

		/// <summary>
		/// Gets the type of anenevSuperstructure.
		/// <value>Enev Superstructure Type</value>
		/// </summary>
		
		eEnevSuperstructureType Type { get; }

		#endregion
	}

	#endregion
}
