/*
 * Collection contract for IViewMap items exposing Count, IsSynchronized, SyncRoot, copying into an
 * IViewMap array and an IIViewMapEnumerator for iteration.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;

#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IIViewMapCollection.
	/// </summary>
	public interface IIViewMapCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(IViewMap[] array, int arrayIndex);
		IIViewMapEnumerator GetEnumerator();
	}
}
