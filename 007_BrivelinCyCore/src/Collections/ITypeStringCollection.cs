/*
 * Collection contract for TypeStringPair entries: a count, synchronization members, CopyTo into a
 * TypeStringPair array and an ITypeStringEnumerator for iteration.
 */
#region Using directives
using Brivelin.CyCore.Collections;
#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for ITypeStringCollection.
	/// </summary>
	public interface ITypeStringCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(TypeStringPair[] array, int arrayIndex);
		ITypeStringEnumerator GetEnumerator();
	}
}
