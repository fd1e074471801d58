namespace Brivelin.CyCore.Export
{
	/// <summary>
	/// Summary description for ExportMode.
	/// </summary>
	public enum ExportMode { Printer, Designer }
}
