// stand-in: the hidden ids of the core's settings field names; returns each name as text (read through L1cr).
namespace Brivelin.CyCore
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class FieldNames
	{
		internal const string PlotterXPosition = "PlotterXPosition";
		internal const string PlotterYPosition = "PlotterYPosition";
		internal const string Rotation = "Rotation";
	}
}
