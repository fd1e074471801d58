/*
 * Collection contract whose items are StringObjectPair entries, with a count, synchronization
 * members, CopyTo into a StringObjectPair array and an IStringObjectEnumerator.
 */
#region Using directives

using Brivelin.CyCore.Collections;

#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IStringObjectCollection.
	/// </summary>
	public interface IStringObjectCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(StringObjectPair[] array, int arrayIndex);
		IStringObjectEnumerator GetEnumerator();
	}
}
