/*
 * Read-only view of a collection of Guid values: a count, synchronization members, copying out to
 * an array and a typed enumerator.
 */
#region Using directives
using System;
using Brivelin.CyCore.Collections;
#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IGuidCollection.
	/// </summary>
	public interface IGuidCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(System.Guid[] array, int arrayIndex);
		IGuidEnumerator GetEnumerator();
	}
}
