using System.IO;
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyCore.Serialization
{
	/// <summary>
	/// Summary description for IDocumentWriter.
	/// </summary>
	public interface IDocumentWriter : IBrivelinWriter
	{  
		/// <summary>
		/// Schreibt ein Dokument in die Datei fileName.
		/// </summary>
		/// <param name="doc">Dokument</param>
		/// <param name="fileName">			Pfad des zu speichernden Dokuments.</param>
		/// <param name="showProgress">		Show progress bar.</param>
		bool Write(Document doc, string fileName, bool showProgress);

		/// <summary>
		/// Schreibt ein Dokument in einen Stream.
		/// </summary>
    bool Write(Document doc, Stream outStream, bool showProgress);

		/// <summary>
		/// Collects the exceptions raised during writing.
		/// </summary>
		ExceptionStack BugStack { get; }
	}
}
