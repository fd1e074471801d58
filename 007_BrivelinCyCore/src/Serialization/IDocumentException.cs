using Brivelin.PrilaZo.IO;

namespace Brivelin.CyCore.Serialization
{
	/// <summary>
	/// Summary description for IDocumentException.
	/// </summary>
	public interface IDocumentException : IChunkedFileException
	{
		/// <summary>
		/// Foil linked to the failed document chunk.
		/// </summary>
		BFoil Foil{ get; set; }
	}
}
