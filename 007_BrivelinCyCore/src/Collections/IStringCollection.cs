/*
 * Collection contract for String items: a count, synchronization members, copying into a String
 * array and an IStringEnumerator.
 */
#region Using directives

using System;
using Brivelin.CyCore.Collections;

#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	public interface IStringCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(String[] array, int arrayIndex);
		IStringEnumerator GetEnumerator();
	}
}
