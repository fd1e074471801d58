/*
 * Collection-level contract for V2DObject items that, despite its name, has no list members: a
 * count, synchronization members, array copy and an IV2DObjectEnumerator.
 */
#region Using directives
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IV2DObjectCollList.
	/// </summary>
	public interface IV2DObjectCollList
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(V2DObject[] array, int arrayIndex);
		IV2DObjectEnumerator GetEnumerator();
	}
}
