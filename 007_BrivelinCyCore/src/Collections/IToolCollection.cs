/*
 * Collection contract for Tool items with Count, IsSynchronized, SyncRoot, copying into a Tool
 * array and an IToolEnumerator for iteration.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IToolCollection.
	/// </summary>
	public interface IToolCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(Tool[] array, int arrayIndex);
		IToolEnumerator GetEnumerator();
	}
}
