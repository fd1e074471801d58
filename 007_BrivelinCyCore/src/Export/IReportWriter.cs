using Brivelin.PrilaZo.IO;

namespace Brivelin.CyCore.Export
{
	/// <summary>
	/// Summary description for IReportWriter.
	/// </summary>
	public interface IReportWriter : IWriter
	{
		/// <summary>
		/// Returns ExportError.None on success, otherwise the reason the report was not written.
		/// </summary>
		ExportError Write();
	}
}
