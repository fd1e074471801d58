/*
 * Base collection contract for IView items: a count, synchronization members, copying into an
 * IView array and an IIViewEnumerator for walking the items.
 */
#region Using directives
using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex.Public;
#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IIViewCollection.
	/// </summary>
	public interface IIViewCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(IView[] array, int arrayIndex);
		IIViewEnumerator GetEnumerator();
	}
}
