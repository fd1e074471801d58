/*
 * Collection contract whose items are V2DObjectList values, with a count, synchronization members,
 * CopyTo into a V2DObjectList array and an IV2DObjectListEnumerator.
 */
#region Using directives
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IV2DObjectListCollection.
	/// </summary>
	public interface IV2DObjectListCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(V2DObjectList[] array, int arrayIndex);
		IV2DObjectListEnumerator GetEnumerator();
	}
}
