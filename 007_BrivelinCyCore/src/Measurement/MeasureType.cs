namespace Brivelin.CyCore.Measurement
{
	public enum MeasureType
	{
		/// <summary>
		/// Order of the values sets their numbers, so new values go at the end to keep saved
		/// numbers stable.
		/// </summary>
		Single,
		MultiAuto, 
		MultiNPoints,
		Height1,
		Height2,
    CumulativeAuto,
    CumulativeNPoints,
		// names of another version 024 uses
		Distance = Single,
		Length = Single,
		// names of another version 024 uses
		Chain = CumulativeNPoints
    }
}
