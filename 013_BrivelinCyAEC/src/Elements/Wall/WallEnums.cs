namespace Brivelin.CyAEC.Elements.Wall
{

	#region WallType
	/// <summary>
	/// enum eGebaeudeWandTyp
	/// </summary>
	public enum BuildingWallType 
	{
		/// <summary>
		/// Inner is 0, so an unset building wall type reads as an inner wall.
		/// </summary>
		Inner = 0,//Innereswand,
		CompleteOuter = 1,//Aussenwand,
		PartialOuter = 2//Aussenwand unvollstaendig
	}
	#endregion

	#region WallSideType
	/// <summary> eWallSideTyp </summary>
	public enum WallSideType
	{
		/// <summary> Right </summary>
		Right,//wand0_eRechts, 
		/// <summary> Rear </summary>
		Rear,//wand1_eRueck, 
		/// <summary> Left </summary>
		Left,//wand2_eLinks, 
		/// <summary> Front </summary>
		Front//wand3_eFrontSeite,
	}
	#endregion

	#region eStandartVerbindung
	/// <summary>
	/// enum eStandartVerbindung
	/// </summary>
	public enum IntersectionLocation//StandardConnection
	{
		/// <summary> None </summary>
		None,//huepfen_nichts, 
		/// <summary> Beginning </summary>
		Beginning,//huepfen_anfang, 
		/// <summary> End </summary>
		End,//huepfen_ende, 
		/// <summary> Between </summary>
		Between,//huepfen_mittel 
		NoIntersection = None
	}
	#endregion
}
