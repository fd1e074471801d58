/*
 * Collection contract for ViewMan items: Count, IsSynchronized, SyncRoot, CopyTo into a ViewMan
 * array and an IViewManEnumerator.
 */
#region Using directives
using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex.Public;
#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IViewManCollection.
	/// </summary>
	public interface IViewManCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(ViewMan[] array, int arrayIndex);
		IViewManEnumerator GetEnumerator();
	}
}
