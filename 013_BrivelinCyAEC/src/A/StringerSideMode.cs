namespace A
{
	/// <summary>
	/// What a side polygon of a curved stringer is built as: the involute outline alone (E) or the
	/// outline joined with its profile (M).
	/// </summary>
	internal enum StringerSideMode
	{
		E,
		M
	}
}
