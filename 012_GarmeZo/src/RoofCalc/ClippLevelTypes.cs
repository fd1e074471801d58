namespace RoofCalc
{
	/// <summary>
	/// How far a clipping description reaches into a roof level; Nothing means it clips nothing.
	/// </summary>
	internal enum ClippLevelTypes
	{
		Nothing = 0
	}
}
