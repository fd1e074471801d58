/*
 * Collection contract for ToolsData items with a count, synchronization members, array copy and a
 * typed enumerator.
 */
#region Using directives


#endregion //Using directives


namespace Brivelin.CyCore.PlugIn
{
	public interface IToolsDataCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(ToolsData[] array, int arrayIndex);
		IToolsDataEnumerator GetEnumerator();
	}
}
