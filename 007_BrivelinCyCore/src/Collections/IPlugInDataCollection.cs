/*
 * Collection contract for PlugInData items with a count, synchronization members, array copy and a
 * typed IPlugInDataEnumerator.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.PlugIn;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IPlugInDataCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(PlugInData[] array, int arrayIndex);
		IPlugInDataEnumerator GetEnumerator();
	}
}
