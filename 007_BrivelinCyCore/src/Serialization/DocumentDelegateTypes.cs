namespace Brivelin.CyCore.Serialization
{
	/// <summary>
	/// The keys under which the document manager hands its load handlers to a document loader
	/// (the names DocumentManager.OpenDocument registers them under).
	/// </summary>
	internal static class DocumentDelegateTypes
	{
		/// <summary>The cancellable "document loading" handler.</summary>
		internal const string CancelLoadDocumentDelegate = "FireDocLoading";
		/// <summary>The "document deserialized" handler.</summary>
		internal const string LoadDocumentDelegate = "FireDocDeserialized";
	}
}
