/*
 * Collection contract for System.Type items with a count, synchronization members, copying into a
 * Type array and an ITypeEnumerator.
 */
#region Using directives

using System;

#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for ITypeCollection.
	/// </summary>
	public interface ITypeCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(Type[] array, int arrayIndex);
		ITypeEnumerator GetEnumerator();
	}
}
