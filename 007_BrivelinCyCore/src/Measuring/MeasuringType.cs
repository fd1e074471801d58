namespace Brivelin.CyCore.Measuring
{
	/// <summary>
	/// Summary description for MeasuringType.
	/// </summary>
	public enum MeasuringType { Distance, LinePoint }
}
