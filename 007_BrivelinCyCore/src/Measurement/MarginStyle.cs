namespace Brivelin.CyCore.Measurement
{
	public enum MarginStyle
	{
		/// <summary>
		/// Symbol drawn at the ends of a measure line.
		/// </summary>
		Slash,
		Circle,
		// names of another version 024 uses
		Ticks
	}
}
