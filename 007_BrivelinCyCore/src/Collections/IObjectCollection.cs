/*
 * Collection contract for untyped object items, mirroring the non-generic ICollection members but
 * returning its own IObjectEnumerator from GetEnumerator.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyMath;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IObjectCollection.
	/// </summary>
	public interface IObjectCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(object[] array, int arrayIndex);
		IObjectEnumerator GetEnumerator();
	}
}
