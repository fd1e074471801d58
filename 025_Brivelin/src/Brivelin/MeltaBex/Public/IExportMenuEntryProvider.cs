namespace Brivelin.MeltaBex.Public
{
	// A menu entry provider should implement this interface
    public interface IExportMenuEntryProvider
	{
		/// <summary>
		/// Reports whether the entries have been inserted.
		/// </summary>
		bool InsertDone();
	}
}
