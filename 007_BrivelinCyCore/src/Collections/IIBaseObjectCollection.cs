/*
 * Typed counterpart of a non-generic collection for IBaseObject items: Count, synchronization
 * members, CopyTo into an IBaseObject array and a typed enumerator.
 */
#region Using directives
using Brivelin.CyMath;
using Brivelin.CyCore.Collections;

#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IIBaseObjectCollection.
	/// </summary>
	public interface IIBaseObjectCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(IBaseObject[] array, int arrayIndex);
		IIBaseObjectEnumerator GetEnumerator();
	}
}
