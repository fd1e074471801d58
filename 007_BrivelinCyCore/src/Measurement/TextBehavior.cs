/*
 * Four placement choices; Top is zero and so the default.
 */
namespace Brivelin.CyCore.Measurement
{
	public enum TextBehavior
	{
		Top,
		Bottom,
		Middle,
		Left,
	}
}
