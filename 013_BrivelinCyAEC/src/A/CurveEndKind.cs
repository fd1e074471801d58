namespace A
{
	/// <summary>
	/// The kind of a staircase's curve end: the spiral kind (M) builds its last element up to the end.
	/// </summary>
	internal enum CurveEndKind
	{
		E,
		M
	}
}
